''' <summary>
''' 請求一覧表 (LU11) の条件と進捗画面。一覧の画面は無いので、起動 FK26 が一覧の行を読んで請求明細を開く。
''' </summary>
Public Module MDL_LU11_Main

    Public Structure Joken
        Public SimeYmd As String        '締日 (yyyyMMdd)
    End Structure

    Public m_Joken As Joken
    Public m_frmSyori As FRM_COM09_001

    ''' <summary>
    ''' 請求一覧の 1 行 (請求先・締日の請求締切データ) を読む。0 = 正常、15 = データ無し、-255 = エラー
    ''' </summary>
    Public Function GetSeqskRow(ByVal PI_SeqskCd As String, ByVal PI_SimeYmd As String, ByRef PO_dr As DataRow, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        ' The LEFT JOINs still return the 請求締切 row when the customer or office master row is
        ' missing; ISNULL then supplies '' or 0. The name columns come from M32_TOKSK looked up by
        ' SEQSK_CD, so they are aliased SEQSK_NM1 and SEQSK_NM2.
        Select Case gcnnMain.ExecuteAdapter("SELECT L.SEQSK_CD, ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ISNULL(TK.TOKSK_NM1, '') AS SEQSK_NM1, ISNULL(TK.TOKSK_NM2, '') AS SEQSK_NM2," &
                                            " L.ZENZAN, L.NYU_KIN, L.KURIKOSI, L.URI_KIN, L.IKKATUZEI, L.KONZAN, ISNULL(TK.SEIQ_FL, 0) AS SEIQ_FL, ISNULL(TK.SEIQ_SIM_YMD, '') AS SEIQ_SIM_YMD," &
                                            " ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM FROM LU10_SEIQ L" &
                                            " LEFT JOIN M32_TOKSK TK ON TK.KAISYA_CD = L.KAISYA_CD AND TK.TOKSK_CD = L.SEQSK_CD" &
                                            " LEFT JOIN M20_JIGYOUSYO JG ON JG.KAISYA_CD = L.KAISYA_CD AND JG.JIGYOU_CD = L.JIGYOU_CD" &
                                            " WHERE L.KAISYA_CD = @p0 AND L.SEQSK_CD = @p1 AND L.SIME_YMD = @p2", ds, "", gstrKaiCd, PI_SeqskCd, PI_SimeYmd)
            Case Com01Def.Com01Err.Success
                ' Only the first row is used if more than one matches.
                PO_dr = ds.Tables(0).Rows(0)
                Return 0
            Case Com01Def.Com01Err.Inv
                PO_ErrMsg = "請求先 " & PI_SeqskCd & " の " & Com06.Com06_DayFmt(PI_SimeYmd) & " 締の請求データがありません。"
                Return 15
        End Select
        PO_ErrMsg = "請求データの読み込みに失敗しました。"
        Return -255
    End Function

End Module

''' <summary>
''' 起動 FK26 (… &lt;請求先コード&gt; &lt;締日&gt;): 請求一覧が渡す行を読んで請求明細 FRM_FK26_SEIQ を開く。
''' </summary>
Public Class FK26
    Inherits Form

    Public Sub New()
        ' The host form sits off-screen at 1×1 and stays out of the taskbar, so only the detail
        ' dialog or the message box is seen.
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Location = New Point(-2000, -2000)
        Size = New Size(1, 1)
    End Sub

    Private Sub FK26_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim args As String() = Environment.GetCommandLineArgs()
        Dim dr As DataRow = Nothing
        Dim strMsg As String = "起動引数に請求先コードと締日を指定してください。"
        ' GetCommandLineArgs includes the program itself as element 0. The last two elements are
        ' always read as 請求先コード and 締日, whatever the count. These are the positions StartUp.Init
        ' reads as Mode and DataNo.
        If args.Length >= 8 Then
            MDL_LU11_Main.m_Joken.SimeYmd = args(args.Length - 1)
            ' GetSeqskRow clears strMsg on entry, so on success the preset usage message is gone
            ' and nothing is shown afterwards.
            If MDL_LU11_Main.GetSeqskRow(args(args.Length - 2), MDL_LU11_Main.m_Joken.SimeYmd, dr, strMsg) = 0 Then
                Using frm As New FRM_FK26_SEIQ(dr)
                    ' The detail form may already carry DialogResult.Abort after construction; in
                    ' that case ShowDialog is skipped.
                    If frm.DialogResult <> DialogResult.Abort Then frm.ShowDialog()
                End Using
            End If
        End If
        ' With fewer than 8 elements, the preset usage text is still in strMsg and is shown here.
        If strMsg <> "" Then MessageBox.Show(strMsg, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ' Closing this form ends the run when it was started as the program's main form.
        Close()
    End Sub

End Class
