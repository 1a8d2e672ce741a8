Imports FarPoint.Win.Spread

''' <summary>
''' 検収更新履歴照会－整備詳細: 呼出元 (FRM_DR53_001) が m_SeibiInfo に渡した品と整備明細の一覧を表示する。閉じる (Esc) のみ。
''' </summary>
Public Class FRM_DR53_004
    Inherits Form

    ''' <summary>
    ''' Carries the header values and detail rows this form shows. A default instance has Nothing in
    ''' every field, including the list.
    ''' </summary>
    Public Structure typSeibiInfo
        Dim HinCd As String         '品コード
        Dim HinNm As String         '品名
        Dim Kikaku As String        '規格
        Dim SeibiBnrCd As String    '整備分類コード
        Dim SeibiBnrNm As String    '整備分類名
        Dim lstSeibi As List(Of FRM_DR53_001.typBd_Seibi)  '整備明細

        ''' <summary>
        ''' Resets the strings to empty and gives lstSeibi a new empty list. Without this call
        ''' lstSeibi stays Nothing, which Load tolerates by substituting an empty list.
        ''' </summary>
        Public Sub Initialize()
            HinCd = "" : HinNm = "" : Kikaku = "" : SeibiBnrCd = "" : SeibiBnrNm = ""
            lstSeibi = New List(Of FRM_DR53_001.typBd_Seibi)
        End Sub
    End Structure

    ''' <summary>
    ''' The caller fills this before showing the form. It is read only once, in Load, so later
    ''' changes are not displayed.
    ''' </summary>
    Public m_SeibiInfo As typSeibiInfo

    Friend WithEvents lblHin As New Label With {.Name = "lblHin", .AutoSize = False, .Dock = DockStyle.Top, .Height = 44, .Padding = New Padding(8, 6, 8, 0)}
    Friend WithEvents spdSeibi As New FpSpread With {.Name = "spdSeibi", .Dock = DockStyle.Fill}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "閉じる(Esc)", .Size = New Size(100, 26)}

    Public Sub New()
        Me.Text = "検収更新履歴照会－整備詳細"
        Me.ClientSize = New Size(760, 320)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        ' Pressing Esc raises btnCancel's Click, so the keyboard and the button follow the same
        ' close path.
        Me.CancelButton = btnCancel
        Dim pnlFoot As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
        pnlFoot.Controls.Add(btnCancel)
        ' Docking runs from the last control in the collection backwards. lblHin and pnlFoot
        ' therefore take their top and bottom strips first, and the Fill grid gets the space left
        ' between them.
        Controls.AddRange(New Control() {spdSeibi, pnlFoot, lblHin})
    End Sub

    Private Sub FRM_DR53_004_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        With m_SeibiInfo
            ' Builds a two-line heading: the item code and name, then the spec under the caption
            ' FK01.gstrKIKAKU_TITLE, plus the maintenance class code and name.
            lblHin.Text = "品コード " & .HinCd & "  " & .HinNm & vbCrLf & FK01.gstrKIKAKU_TITLE & " " & .Kikaku & "    整備分類 " & .SeibiBnrCd & " " & .SeibiBnrNm
        End With
        ' The titles and widths are parallel arrays indexed by the same column number, so both
        ' must keep the same length and order as vals below.
        Dim strTitle As String() = {"行", "品コード", "品名", "数量", "単位", "単価", "原単価", "仕入先", "備考"}
        Dim intWidth As Integer() = {30, 90, 160, 60, 40, 80, 80, 100, 100}
        Dim lst As List(Of FRM_DR53_001.typBd_Seibi) = If(m_SeibiInfo.lstSeibi, New List(Of FRM_DR53_001.typBd_Seibi))
        ' Protect together with the locked default style makes every cell read-only. An empty list
        ' gives a sheet with headers and zero rows.
        Dim sht As New SheetView With {.ColumnCount = strTitle.Length, .RowCount = lst.Count, .Protect = True}
        sht.DefaultStyle.Locked = True
        For c As Integer = 0 To strTitle.Length - 1
            sht.Columns(c).Label = strTitle(c)
            sht.Columns(c).Width = intWidth(c)
            ' Right-aligns the numeric columns, which are row number, quantity, unit price and
            ' original unit price (indices 0, 3, 5, 6).
            If c = 0 OrElse c = 3 OrElse c = 5 OrElse c = 6 Then sht.Columns(c).HorizontalAlignment = CellHorizontalAlignment.Right
        Next
        For r As Integer = 0 To lst.Count - 1
            With lst(r)
                ' Each value is turned into text before it is placed in a cell. Numbers use the
                ' FK01 display formats, and both price columns share the unit-price format.
                Dim vals As String() = {CStr(.KENSYU_LINE_NO), .HIN_CD, .HIN_NM, Format(.SUR, FK01.gstrFmtSurSyosuDisp), .TANI_NM,
                                        Format(.TANKA, FK01.gstrFmtTankaSyosuDisp), Format(.GENTANKA, FK01.gstrFmtTankaSyosuDisp), .SIRSK_RM, .BIKOU}
                For c As Integer = 0 To vals.Length - 1
                    sht.Cells(r, c).Value = vals(c)
                Next
            End With
        Next
        ' Replaces the control's default sheet with the one just built.
        spdSeibi.ActiveSheet = sht
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Returns Cancel to a caller that opened the form with ShowDialog, since this view only
        ' offers closing.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
