Imports FarPoint.Win.Spread

''' <summary>
''' 汎用の一覧選択画面 (7 列)。ShowSansyo: 0 = 行を選択 (PO_SelIdx)、-255 = キャンセル。
''' </summary>
Public Module FK05

    Public Structure gtypFK05ColStyle
        Dim Title As String                     '見出し
        Dim HAlign As CellHorizontalAlignment   '横位置
        Dim Width As Integer                    '幅
        Dim Visible As Boolean                  '表示
    End Structure

    Public Structure gtypFK05ColStyles
        Dim FrozenColCnt As Integer             '固定列数
        Dim Col_0, Col_1, Col_2, Col_3, Col_4, Col_5, Col_6 As gtypFK05ColStyle

        Public Sub Initialize()
            FrozenColCnt = 0
            Dim c As New gtypFK05ColStyle With {.Title = "", .HAlign = CellHorizontalAlignment.Left, .Width = 80, .Visible = False}
            Col_0 = c : Col_1 = c : Col_2 = c : Col_3 = c : Col_4 = c : Col_5 = c : Col_6 = c
        End Sub

        Friend Function Cols() As gtypFK05ColStyle()
            Return {Col_0, Col_1, Col_2, Col_3, Col_4, Col_5, Col_6}
        End Function
    End Structure

    Public Structure gtypFK05Data
        Dim Fld_0, Fld_1, Fld_2, Fld_3, Fld_4, Fld_5, Fld_6 As String

        Public Sub Initialize()
            Fld_0 = "" : Fld_1 = "" : Fld_2 = "" : Fld_3 = "" : Fld_4 = "" : Fld_5 = "" : Fld_6 = ""
        End Sub
    End Structure

    Public Function ShowSansyo(ByVal PI_Owner As Form, ByVal PI_Title As String, ByVal PI_ColStyles As gtypFK05ColStyles,
                               ByVal PI_DataLst As List(Of gtypFK05Data), ByRef PO_SelIdx As Integer) As Integer
        Using frm As New FRM_FK05_Sansyo(PI_Title, PI_ColStyles, PI_DataLst)
            If frm.ShowDialog(PI_Owner) <> DialogResult.OK Then Return -255
            PO_SelIdx = frm.SelIdx
            Return 0
        End Using
    End Function

End Module

''' <summary>FK05 の一覧選択画面。Enter・ダブルクリック・選択ボタンで決定、Esc で取消。</summary>
Public Class FRM_FK05_Sansyo
    Inherits Form

    Friend WithEvents spdList As New FpSpread
    Friend WithEvents btnOk As New Button With {.Text = "選択", .Size = New Size(80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Friend WithEvents btnCancel As New Button With {.Text = "取消(Esc)", .Size = New Size(80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Friend SelIdx As Integer = -1

    Public Sub New(ByVal PI_Title As String, ByVal PI_ColStyles As gtypFK05ColStyles, ByVal PI_DataLst As List(Of gtypFK05Data))
        Me.Text = PI_Title & " 選択"
        Me.ClientSize = New Size(760, 360)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.CancelButton = btnCancel
        Me.DialogResult = DialogResult.None
        spdList.SetBounds(8, 8, 744, 306)
        spdList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnOk.Location = New Point(584, 324)
        btnCancel.Location = New Point(672, 324)
        Controls.AddRange(New Control() {spdList, btnOk, btnCancel})

        Dim sht As New SheetView With {.ColumnCount = 7, .RowCount = PI_DataLst.Count, .FrozenColumnCount = PI_ColStyles.FrozenColCnt, .Protect = True}
        sht.DefaultStyle.Locked = True
        Dim cols As gtypFK05ColStyle() = PI_ColStyles.Cols()
        For c As Integer = 0 To 6
            With sht.Columns(c)
                .Label = cols(c).Title
                .Width = cols(c).Width
                .HorizontalAlignment = cols(c).HAlign
                .Visible = cols(c).Visible
            End With
        Next
        For r As Integer = 0 To PI_DataLst.Count - 1
            With PI_DataLst(r)
                Dim vals As String() = {.Fld_0, .Fld_1, .Fld_2, .Fld_3, .Fld_4, .Fld_5, .Fld_6}
                For c As Integer = 0 To 6
                    sht.Cells(r, c).Value = vals(c)
                Next
            End With
        Next
        spdList.ActiveSheet = sht
    End Sub

    Private Sub Decide()
        If spdList.ActiveSheet.RowCount = 0 Then Exit Sub
        SelIdx = spdList.ActiveSheet.ActiveRowIndex
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub spdList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles spdList.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            Decide()
        End If
    End Sub

    Private Sub spdList_CellDoubleClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles spdList.CellDoubleClick
        If Not e.ColumnHeader Then Decide()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        Decide()
    End Sub

End Class
