Imports System.Text
Imports FarPoint.Win.Spread

''' <summary>
''' 検収伝票の検索 (検索画面 ShowSansyo と伝票No からの一覧 GetDenpyoLstWithLog)。
''' 履歴 (DR53_KENSYU_HD_LOG) を含めるときは、削除された伝票 (LOG_FL = 削除前) も一覧に出す。
''' 検索画面は閉じても条件と一覧を保ち、EndSansyo で破棄する。
''' </summary>
Public Module FK03Ken

    ' 検索画面の初期条件 (ログデータ＝削除伝票を含むか)
    Public Enum genmFK03KenInitialCond_LogData
        Exclude
        Include
    End Enum

    Public Structure gtypFK03Ken
        Dim KENSYU_DATA_NO As Integer   '検収データNo
        Dim KENSYU_NO As String         '検収No
        Dim HENK_YMD As String          '返却日
        Dim TOKSK_CD As String          '得意先コード
        Dim TOKSK_NM1 As String         '得意先名1
        Dim TOKSK_NM2 As String         '得意先名2
        Dim SIME_TYPE As FKDef.genmSimeType '締種別
        Dim GENBA_CD As String          '現場コード
        Dim GENBA_NM1 As String         '現場名1
        Dim GENBA_NM2 As String         '現場名2
        Dim TAN_RM As String            '担当者略名
        Dim LOG_FL As FKDef.genmLogKbn  '0:現在 削除前:削除された伝票
    End Structure

    Private m_frmSansyo As FRM_FK03Ken_Sansyo

    ''' <summary>
    ''' 検索画面を開き、選んだ伝票を PO_Lst に入れる。0 = 選択、-255 = 取消。
    ''' PI_Opt1/2/4/5 は呼出元の指定 (呼出元はいずれも False)。
    ''' </summary>
    Public Function ShowSansyo(ByVal PI_Owner As Form, ByRef PO_Lst As List(Of gtypFK03Ken), ByVal PI_Opt1 As Boolean, ByVal PI_Opt2 As Boolean,
                               ByVal PI_LogData As genmFK03KenInitialCond_LogData, ByVal PI_Opt4 As Boolean, ByVal PI_Opt5 As Boolean) As Integer
        If m_frmSansyo Is Nothing OrElse m_frmSansyo.IsDisposed Then
            m_frmSansyo = New FRM_FK03Ken_Sansyo
            m_frmSansyo.chkLog.Checked = (PI_LogData = genmFK03KenInitialCond_LogData.Include)
        End If
        If m_frmSansyo.ShowDialog(PI_Owner) <> DialogResult.OK Then Return -255
        PO_Lst.Clear()
        PO_Lst.Add(m_frmSansyo.Selected)
        Return 0
    End Function

    ' 検索画面を閉じる
    Public Sub EndSansyo()
        If m_frmSansyo IsNot Nothing Then m_frmSansyo.Dispose()
        m_frmSansyo = Nothing
    End Sub

    ' 伝票No の伝票 (削除された伝票を含む)。0 = 有り、15 = 無し、-255 = エラー
    Public Function GetDenpyoLstWithLog(ByVal PI_DenNo As String, ByRef PO_Lst As List(Of gtypFK03Ken), ByRef PO_ErrMsg As String) As Integer
        Return ReadDenpyoLst(PI_DenNo, "", "", "", True, PO_Lst, PO_ErrMsg)
    End Function

    ' 条件 (空は指定なし) に合う伝票の一覧。0 = 有り、15 = 無し、-255 = エラー
    Friend Function ReadDenpyoLst(ByVal PI_DenNo As String, ByVal PI_YmdFrom As String, ByVal PI_YmdTo As String, ByVal PI_TokskCd As String,
                                  ByVal PI_WithLog As Boolean, ByRef PO_Lst As List(Of gtypFK03Ken), ByRef PO_ErrMsg As String) As Integer
        Dim strSQL As New StringBuilder
        Dim dsData As New DataSet
        PO_ErrMsg = ""
        PO_Lst.Clear()
        For Each strTbl As String In If(PI_WithLog, {"D53_KENSYU_HD", "DR53_KENSYU_HD_LOG"}, {"D53_KENSYU_HD"})
            Dim blnLog As Boolean = strTbl.EndsWith("_LOG")
            If blnLog Then strSQL.AppendLine("UNION ALL")
            strSQL.AppendLine("SELECT KH.KENSYU_DATA_NO, KH.KENSYU_NO, KH.HENK_YMD, KH.TOKSK_CD, KH.TOKSK_NM1, KH.TOKSK_NM2, KH.SIME_TYPE, KH.GENBA_CD,")
            strSQL.AppendLine(" ISNULL(M33.GENBA_NM1, '') AS GENBA_NM1, ISNULL(M33.GENBA_NM2, '') AS GENBA_NM2, ISNULL(TN.TAN_RM, '') AS TAN_RM, " & If(blnLog, "KH.LOG_FL", "0") & " AS LOG_FL")
            strSQL.AppendLine("FROM " & strTbl & " AS KH")
            strSQL.AppendLine(" LEFT JOIN M33_GENBA AS M33 ON M33.KAISYA_CD = KH.KAISYA_CD AND M33.TOKSK_CD = KH.TOKSK_CD AND M33.GENBA_CD = KH.GENBA_CD")
            strSQL.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.KAISYA_CD = KH.KAISYA_CD AND TN.TAN_CD = KH.TAN_CD")
            strSQL.AppendLine("WHERE KH.KAISYA_CD = @p0 AND (@p1 = '' OR KH.KENSYU_NO = @p1) AND (@p2 = '' OR KH.HENK_YMD >= @p2)")
            strSQL.AppendLine(" AND (@p3 = '' OR KH.HENK_YMD <= @p3) AND (@p4 = '' OR KH.TOKSK_CD = @p4)")
            If blnLog Then strSQL.AppendLine(" AND KH.LOG_FL = @p5 AND NOT EXISTS (SELECT 1 FROM D53_KENSYU_HD AS D53 WHERE D53.KAISYA_CD = KH.KAISYA_CD AND D53.KENSYU_DATA_NO = KH.KENSYU_DATA_NO)")
        Next
        strSQL.AppendLine("ORDER BY KENSYU_NO, KENSYU_DATA_NO")

        Select Case FK01.gcnnMain.ExecuteAdapter(strSQL.ToString, dsData, "", FK01.gstrKaiCd, PI_DenNo.Trim, PI_YmdFrom, PI_YmdTo, PI_TokskCd.Trim, CInt(FKDef.genmLogKbn.Delete))
            Case Com01Def.Com01Err.Success
            Case Com01Def.Com01Err.Inv
                Return 15
            Case Else
                PO_ErrMsg = "検収データヘッダの検索に失敗しました。"
                Return -255
        End Select
        For Each dr As DataRow In dsData.Tables(0).Rows
            PO_Lst.Add(New gtypFK03Ken With {
                .KENSYU_DATA_NO = CInt(dr("KENSYU_DATA_NO")), .KENSYU_NO = CStr(dr("KENSYU_NO")).Trim, .HENK_YMD = CStr(dr("HENK_YMD")).Trim,
                .TOKSK_CD = CStr(dr("TOKSK_CD")).Trim, .TOKSK_NM1 = CStr(dr("TOKSK_NM1")).Trim, .TOKSK_NM2 = CStr(dr("TOKSK_NM2")).Trim,
                .SIME_TYPE = CType(dr("SIME_TYPE"), FKDef.genmSimeType), .GENBA_CD = CStr(dr("GENBA_CD")).Trim,
                .GENBA_NM1 = CStr(dr("GENBA_NM1")).Trim, .GENBA_NM2 = CStr(dr("GENBA_NM2")).Trim, .TAN_RM = CStr(dr("TAN_RM")).Trim,
                .LOG_FL = CType(dr("LOG_FL"), FKDef.genmLogKbn)})
        Next
        Return 0
    End Function

End Module

''' <summary>検収伝票の検索画面。条件で検索 (Enter・検索ボタン)、一覧で Enter・ダブルクリック・選択ボタンで決定、Esc で取消。</summary>
Public Class FRM_FK03Ken_Sansyo
    Inherits Form

    Friend WithEvents txtDenNo As New TextBox With {.Name = "txtDenNo", .MaxLength = 9, .Width = 90}
    Friend WithEvents txtYmdFrom As New TextBox With {.Name = "txtYmdFrom", .MaxLength = 8, .Width = 80}
    Friend WithEvents txtYmdTo As New TextBox With {.Name = "txtYmdTo", .MaxLength = 8, .Width = 80}
    Friend WithEvents txtTokskCd As New TextBox With {.Name = "txtTokskCd", .MaxLength = 10, .Width = 90}
    Friend WithEvents chkLog As New CheckBox With {.Name = "chkLog", .Text = "削除伝票を含む", .AutoSize = True}
    Friend WithEvents btnSearch As New Button With {.Name = "btnSearch", .Text = "検索", .Size = New Size(80, 26)}
    Friend WithEvents spdList As New FpSpread With {.Name = "spdList"}
    Friend WithEvents btnOk As New Button With {.Name = "btnOk", .Text = "選択", .Size = New Size(80, 26)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "取消(Esc)", .Size = New Size(80, 26)}
    Friend Selected As gtypFK03Ken
    Private m_Lst As New List(Of gtypFK03Ken)

    Public Sub New()
        Me.Text = "検収伝票検索"
        Me.ClientSize = New Size(780, 440)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.CancelButton = btnCancel
        Dim flp As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34, .Padding = New Padding(4)}
        flp.Controls.AddRange(New Control() {New Label With {.Text = "検収No", .AutoSize = True, .Margin = New Padding(3, 7, 0, 0)}, txtDenNo,
                                             New Label With {.Text = "返却日", .AutoSize = True, .Margin = New Padding(9, 7, 0, 0)}, txtYmdFrom,
                                             New Label With {.Text = "～", .AutoSize = True, .Margin = New Padding(0, 7, 0, 0)}, txtYmdTo,
                                             New Label With {.Text = "得意先", .AutoSize = True, .Margin = New Padding(9, 7, 0, 0)}, txtTokskCd, chkLog, btnSearch})
        Dim pnlFoot As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
        pnlFoot.Controls.AddRange(New Control() {btnCancel, btnOk})
        spdList.Dock = DockStyle.Fill
        Controls.AddRange(New Control() {spdList, pnlFoot, flp})

        Dim sht As New SheetView With {.ColumnCount = 7, .RowCount = 0, .Protect = True}
        sht.DefaultStyle.Locked = True
        Dim strTitle As String() = {"削除", "検収No", "返却日", "得意先", "得意先名", "現場名", "担当者"}
        Dim intWidth As Integer() = {40, 80, 84, 80, 200, 170, 90}
        For c As Integer = 0 To 6
            sht.Columns(c).Label = strTitle(c)
            sht.Columns(c).Width = intWidth(c)
        Next
        sht.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
        spdList.ActiveSheet = sht
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strMsg As String = ""
        Dim sht As SheetView = spdList.ActiveSheet
        Dim nRtn As Integer = ReadDenpyoLst(txtDenNo.Text, txtYmdFrom.Text.Trim, txtYmdTo.Text.Trim, txtTokskCd.Text, chkLog.Checked, m_Lst, strMsg)
        sht.RowCount = m_Lst.Count
        For r As Integer = 0 To m_Lst.Count - 1
            With m_Lst(r)
                Dim vals As String() = {If(.LOG_FL = FKDef.genmLogKbn.Delete, "■", "□"), .KENSYU_NO, If(.HENK_YMD.Length = 8, .HENK_YMD.Insert(6, "/").Insert(4, "/"), .HENK_YMD), .TOKSK_CD, .TOKSK_NM1, .GENBA_NM1, .TAN_RM}
                For c As Integer = 0 To 6
                    sht.Cells(r, c).Value = vals(c)
                Next
            End With
        Next
        If nRtn = -255 Then
            MessageBox.Show(strMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf nRtn = 15 Then
            MessageBox.Show("該当する伝票はありません。", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            spdList.Focus()
        End If
    End Sub

    ' 条件欄の Enter は検索
    Private Sub txtCond_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtDenNo.KeyDown, txtYmdFrom.KeyDown, txtYmdTo.KeyDown, txtTokskCd.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            btnSearch.PerformClick()
        End If
    End Sub

    Private Sub Decide()
        If m_Lst.Count = 0 Then Exit Sub
        Selected = m_Lst(spdList.ActiveSheet.ActiveRowIndex)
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
