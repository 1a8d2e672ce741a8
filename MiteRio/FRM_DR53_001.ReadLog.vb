' Loads the inspection data for one data number into the form's history list m_Rireki. Each entry
' there is a header with its body lines, and each body line carries its maintenance detail lines.
' Logged headers come from DR53_KENSYU_HD_LOG in MNT_YMD order, and each one pulls its body log
' and then, per body line, its detail log for the same MNT_YMD. The live header from D53_KENSYU_HD
' is appended as a further entry. ErrCheck_1 and ErrCheck_QuickDsp call these readers in different
' orders, then pick the history position m_nRirekiPos and load the customer master for that entry
' into m_Toksk. Each reader in this file returns 0 on success, 15 when ExecuteAdapter reports
' Com01Err.Inv, and -255 otherwise, with the text in an error message out parameter.
Imports System.Text

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

#Region "フィールド変数"

#End Region

#Region "プロパティ"

#End Region

#Region "メソッド"
    ''' <summary>
    '''   入力項目チェック
    ''' </summary>
    ''' <param name="PO_FocusCtl">エラーフォーカスコントロール</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0=エラー無し、0以外=エラー有り</returns>
    Private Function ErrCheck_1(ByRef PO_FocusCtl As Control,
                                ByRef PO_ErrMsg As String) As Integer

        ' Starts at -255 so that any Exit Try or caught exception returns a failure code; only the
        ' assignment after all checks sets 0.
        ErrCheck_1 = -255
        Dim intRetCD As Integer = 0

        Try
            ' Clears both outputs first, so a caller sees no focus target and an empty message
            ' when the check passes.
            PO_FocusCtl = Nothing
            PO_ErrMsg = ""

            '伝票Noが入力されているか
            If txtDenNo.Text = "" Then
                ' An empty slip number stops the check before any database read. The reads below
                ' use m_nDataNo, not the text box value.
                PO_FocusCtl = txtDenNo
                PO_ErrMsg = "引取Noを入力して下さい。"
                Exit Try
            End If

            '検収データヘッダ履歴を読み込む
            intRetCD = Read_DR53_KENSYU_HD_LOG(m_nDataNo, PO_ErrMsg)
            ' Only negative codes stop here. A 15 from the log reader does not count as an error,
            ' so the check goes on to the live header read.
            If intRetCD < 0 Then
                PO_FocusCtl = txtDenNo
                Exit Try
            End If

            '検収データヘッダを読み込む
            intRetCD = Read_D53_KENSYU_HD(m_nDataNo, PO_ErrMsg)
            ' The live header is appended after the log entries, so it becomes the last element of
            ' m_Rireki. A 15 here likewise does not stop the check.
            If intRetCD < 0 Then
                PO_FocusCtl = txtDenNo
                Exit Try
            End If

            ' If neither log rows nor a live header were appended, there is nothing to show, so
            ' the number is reported as not existing.
            If m_Rireki.Count = 0 Then
                PO_FocusCtl = txtDenNo
                PO_ErrMsg = "入力された伝票Noは存在しません。"
                Exit Try
            End If

            '履歴データの最後[1件]が確定された情報ならば、最後の２件を比較
            '変更されていないなら、捨てる
            If m_Rireki.Count > 1 Then
                ' LOG_FL is 0 on an entry from Read_D53_KENSYU_HD, which selects a literal 0 for
                ' that column. When there are at least two entries, that last entry is compared
                ' with the one just before it.
                If m_Rireki(m_Rireki.Count - 1).LOG_FL = 0 Then

                    ' Example: three log entries plus the live header give a count of 4, so
                    ' indexes 3 and 2 are compared. On 0 the live copy at index 3 is dropped, and
                    ' the list then ends at the newest log entry.
                    intRetCD = CompareDataList(m_Rireki(m_Rireki.Count - 1), m_Rireki(m_Rireki.Count - 2), PO_ErrMsg)
                    Select Case intRetCD
                        Case 50
                            '変更されている
                        Case 0
                            '変更なし、最後の1件を捨てる
                            m_Rireki.RemoveAt(m_Rireki.Count - 1)
                        ' Any result other than 50 or 0 fails the check, keeping whatever message
                        ' CompareDataList put into PO_ErrMsg.
                        Case Else
                            PO_FocusCtl = txtDenNo
                            Exit Try
                    End Select
                End If
            End If
            ' The screen starts on the last remaining entry. After the removal above, that is the
            ' newest log entry rather than the live data.
            m_nRirekiPos = m_Rireki.Count - 1

            'ヘッダー情報の最終修正データの得意先マスタを読込
            m_Toksk.Initialize(False)
            ' m_Toksk is reset before the lookup so that, when the lookup returns 15, it stays in
            ' its initialized state instead of keeping an earlier customer.
            intRetCD = m_clsToksk.GetOneToksk(m_Rireki(m_nRirekiPos).TOKSK_CD, PO_ErrMsg, MstDef.defFindSiyoKbn.All)
            Select Case intRetCD
                Case 0
                    '正常
                    m_Toksk = m_clsToksk.myData
                ' 15 is let through, so the check still succeeds and the entry is shown with the
                ' reset customer data.
                Case 15
                    '対象データ無し（続行）
                Case Else
                    PO_FocusCtl = txtDenNo
                    Exit Try
            End Select

            ' Reached only when the slip check, both reads, the comparison and the customer lookup
            ' all passed.
            ErrCheck_1 = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the current method, so the message appends its type
            ' and method name to the exception text. The return value stays -255.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' '伝票検索 Enterキーに渡された伝票Noが存在する場合、EndEdit
    '''                                         クリックされた場合、画面へ反映
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0=エラー無し、0以外=エラー有り</returns>
    Private Function ErrCheck_QuickDsp(ByRef PO_ErrMsg As String) As Integer

        ' Same -255 default. This returns 0 only after a header was read and the customer lookup
        ' returned 0 or 15.
        ErrCheck_QuickDsp = -255
        Dim intRetCD As Integer

        Try
            PO_ErrMsg = ""

            '検収データヘッダを読み込む
            intRetCD = Read_D53_KENSYU_HD(m_nDataNo, PO_ErrMsg)
            ' A live header (0) is used as is. On 15 the method falls back to the log, passing
            ' True so that only rows with LOG_FL equal to enumLogFL.Delete are read.
            Select Case intRetCD
                Case 0
                Case 15
                    '検収データヘッダ履歴を読み込む
                    intRetCD = Read_DR53_KENSYU_HD_LOG(m_nDataNo, PO_ErrMsg, True)
                    Select Case intRetCD
                        Case 0
                        Case 15
                            ' Both reads returned 15, so neither a live header nor a deleted log
                            ' entry was found for m_nDataNo.
                            PO_ErrMsg = "指定された検収伝票は存在しません。" & vbCrLf _
                                      & "（検収データヘッダ　データNo[" & m_nDataNo & "]）"
                            Exit Try
                        ' Any other log-reader code keeps that reader's own message and returns
                        ' -255.
                        Case Else
                            Exit Try
                    End Select
                Case Else
                    Exit Try
            End Select

            'ヘッダー情報の最終修正データの得意先マスタを読込
            m_nRirekiPos = 0
            ' Reset for the same reason as in ErrCheck_1, so a 15 from the lookup leaves
            ' initialized customer data.
            m_Toksk.Initialize(False)
            intRetCD = m_clsToksk.GetOneToksk(m_Rireki(m_nRirekiPos).TOKSK_CD, PO_ErrMsg, MstDef.defFindSiyoKbn.All)
            Select Case intRetCD
                Case 0
                    '正常
                    m_Toksk = m_clsToksk.myData
                Case 15
                    '対象データ無し（続行）
                Case Else
                    Exit Try
            End Select

            ErrCheck_QuickDsp = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        End Try
        ' Returns whatever the function value was last set to: 0 after success, -255 otherwise.
        Exit Function

    End Function

    ''' <summary>
    ''' 検収データヘッダ履歴読込み
    ''' </summary>
    ''' <param name="PI_DataNo">検収データ番号</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <param name="PI_DelOnly">True:削除データのみ読み込むオプション</param>
    ''' <returns>0=エラー無し、0以外=エラー有り</returns>
    Private Function Read_DR53_KENSYU_HD_LOG(ByVal PI_DataNo As Integer,
                                              ByRef PO_ErrMsg As String,
                                              Optional ByVal PI_DelOnly As Boolean = False) As Integer

        ' Failure default. GoTo EndProc and caught exceptions both leave it in place.
        Read_DR53_KENSYU_HD_LOG = -255

        Dim strSQL As New StringBuilder
        Dim objRtn As Com01Def.Com01Err
        Dim dtsData As DataSet = Nothing
        Dim typData As New typHd

        Try
            PO_ErrMsg = ""
            strSQL.Length = 0

            strSQL.AppendLine("SELECT ")
            ' KHL.* supplies the logged header columns, including the LOG_FL and MNT_YMD columns
            ' that the filter and ordering use. ISNULL turns a missing master row into an empty
            ' string, so those name columns are never null.
            strSQL.AppendLine(" KHL.*, ")
            strSQL.AppendLine(" ISNULL(M42_1.SIRSK_RM, '') AS HANBAI_1_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(M42_2.SIRSK_RM, '') AS HANBAI_2_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(M42_3.SIRSK_RM, '') AS HANBAI_3_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
            strSQL.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ")
            strSQL.AppendLine(" ISNULL(M50.SOUKO_RM, '') AS SOUKO_RM, ")
            strSQL.AppendLine(" ISNULL(M33.GENBA_NM1, '') AS GENBA_NM1, ")
            strSQL.AppendLine(" ISNULL(M33.GENBA_NM2, '') AS GENBA_NM2, ")
            strSQL.AppendLine(" ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" DR53_KENSYU_HD_LOG AS KHL ")
            ' The warehouse join matches on the log row's own KAISYA_CD, while the other master
            ' joins use FK01.gstrKaiCd. The WHERE clause limits KHL to that same code, so both
            ' agree.
            strSQL.AppendLine(" LEFT JOIN M50_SOUKO AS M50 ON ")
            strSQL.AppendLine("  (KHL.KAISYA_CD = M50.KAISYA_CD AND ")
            strSQL.AppendLine("   KHL.SOUKO_CD = M50.SOUKO_CD) ")
            ' The site master is keyed by customer and site code together, so a site name is found
            ' only under the slip's customer.
            strSQL.AppendLine(" LEFT JOIN M33_GENBA AS M33 ON ")
            strSQL.AppendLine("   M33.TOKSK_CD = KHL.TOKSK_CD AND ")
            strSQL.AppendLine("   M33.GENBA_CD = KHL.GENBA_CD AND ")
            strSQL.AppendLine("   M33.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
            strSQL.AppendLine("   TN.TAN_CD = KHL.TAN_CD AND ")
            strSQL.AppendLine("   TN.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
            strSQL.AppendLine("   JG.JIGYOU_CD = KHL.JIGYOU_CD AND ")
            strSQL.AppendLine("   JG.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            ' M29_TANTO is joined a second time, as TN2 on INPMAN, to give INPMAN_RM separately
            ' from TAN_RM.
            strSQL.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON ")
            strSQL.AppendLine("   TN2.TAN_CD = KHL.INPMAN AND ")
            strSQL.AppendLine("   TN2.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            ' Three aliases of M42_SIRSK resolve HANBAI_1, HANBAI_2 and HANBAI_3 independently,
            ' and each may be empty.
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_1 ON ")
            strSQL.AppendLine("   M42_1.SIRSK_CD = KHL.HANBAI_1_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_1.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_2 ON ")
            strSQL.AppendLine("   M42_2.SIRSK_CD = KHL.HANBAI_2_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_2.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_3 ON ")
            strSQL.AppendLine("   M42_3.SIRSK_CD = KHL.HANBAI_3_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_3.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine("WHERE ")
            ' Each condition line ends with AND, so the optional delete filter can be inserted
            ' between the conditions and the company condition still closes the clause.
            strSQL.AppendLine(" KHL.KENSYU_DATA_NO = " & PI_DataNo & " AND ")
            If PI_DelOnly Then
                strSQL.AppendLine(" KHL.LOG_FL = " & enumLogFL.Delete & " AND ")
            End If
            strSQL.AppendLine(" KHL.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            strSQL.AppendLine("ORDER BY ")
            ' Ascending MNT_YMD puts the oldest log entry first, so m_Rireki grows in time order.
            strSQL.AppendLine(" KHL.MNT_YMD ")

            dtsData = New DataSet
            ' ExecuteAdapter fills dtsData and returns a Com01Err code. 0 is success, Inv maps to
            ' a return of 15, and anything else is a read failure.
            objRtn = FK01.gcnnMain.ExecuteAdapter(strSQL.ToString, dtsData, "")
            If CInt(objRtn) = 0 Then
                Dim dtb As DataTable = dtsData.Tables(0)

                ' Zero rows is not an error. The loop does nothing and the method still returns 0
                ' without adding entries.
                For i As Integer = 0 To dtb.Rows.Count - 1
                    Dim dt As DataRow = dtb.Rows(i)

                    ' SetToStructHd fills typData from the row, and the body log is read into it
                    ' before it is added to m_Rireki.
                    SetToStructHd(dt, typData)

                    ' If the body read fails, the whole read returns -255, but headers added in
                    ' earlier iterations stay in m_Rireki.
                    If Read_DR54_KENSYU_BD_LOG(typData, PO_ErrMsg) < 0 Then
                        GoTo EndProc
                    End If
                    m_Rireki.Add(typData)
                Next

                Read_DR53_KENSYU_HD_LOG = 0

            ElseIf objRtn = Com01Def.Com01Err.Inv Then
                '不正パラメータエラー
                Return 15
            Else
                '読込失敗
                PO_ErrMsg = "検収履歴データヘッダの読み込みに失敗しました。"
                ' GoTo leaves the Try block, and the Finally block still runs and disposes the
                ' DataSet before EndProc.
                GoTo EndProc
            End If

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        Finally
            ' Errors from Dispose are swallowed, so cleanup does not overwrite the result or
            ' message already set.
            Try
                If dtsData IsNot Nothing Then
                    dtsData.Dispose()
                    dtsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

EndProc:
        Exit Function

    End Function

    ''' <summary>
    ''' 検収データボディ履歴読込
    ''' </summary>
    ''' <param name="PO_OneHd">検収履歴データ</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0=エラー無し、0以外=エラー有り</returns>
    Private Function Read_DR54_KENSYU_BD_LOG(ByRef PO_OneHd As typHd,
                                              ByRef PO_ErrMsg As String) As Integer

        ' Same codes as the header reader: 0 on success, 15 for Com01Err.Inv, -255 on failure.
        Read_DR54_KENSYU_BD_LOG = -255

        Dim strSQL As New StringBuilder
        Dim objRtn As Com01Def.Com01Err
        Dim dtsData As DataSet = Nothing
        Dim typData As New typBd
        ' -255 is the sentinel for "no body line started yet". It is checked both inside the loop
        ' and after it before a line is flushed.
        Dim nOld As Integer = -255

        Try
            PO_ErrMsg = ""
            strSQL.Length = 0

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine(" KBL.*, ")
            strSQL.AppendLine(" ISNULL(M52.HIN_NM, '') AS HIN_NM, ")
            strSQL.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(M42_ME.SIRSK_RM, '') AS MESSON_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(M42_ZE.SIRSK_RM, '') AS ZENSON_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(D07.JYU_NO, '') AS JYU_NO, ")
            strSQL.AppendLine(" ISNULL(D07.LINE_NO, '') AS JYU_LINE_NO, ")
            strSQL.AppendLine(" ISNULL(SBS.SumSeibiSur, 0) AS SumSeibiSur, ")
            strSQL.AppendLine(" ISNULL(M52.SEIBI_BNR_CD, '') AS Hin_SEIBI_BNR_CD, ")
            strSQL.AppendLine(" ISNULL(M72.SEIBI_BNR_NM, '') AS Hin_SEIBI_BNR_NM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" DR54_KENSYU_BD_LOG AS KBL ")
            ' The join also requires GYO_SYU_FL to equal enumGyoSyuFL.syouhin, so only rows of
            ' that kind supply JYU_NO and JYU_LINE_NO.
            strSQL.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
            strSQL.AppendLine(" D07.JDATA_NO = KBL.JDATA_NO AND ")
            strSQL.AppendLine(" D07.JMEI_SEQ = KBL.JMEI_SEQ AND ")
            strSQL.AppendLine(" D07.GYO_SYU_FL = " & enumGyoSyuFL.syouhin & " AND ")
            strSQL.AppendLine(" D07.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ")
            strSQL.AppendLine("   SR.SIRSK_CD = KBL.SIRSK_CD AND ")
            strSQL.AppendLine("   SR.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_ME ON ")
            strSQL.AppendLine("   M42_ME.SIRSK_CD = KBL.MESSON_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_ME.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_ZE ON ")
            strSQL.AppendLine("   M42_ZE.SIRSK_CD = KBL.ZENSON_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_ZE.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON ")
            strSQL.AppendLine("   M52.HIN_CD = KBL.HIN_CD AND ")
            strSQL.AppendLine("   M52.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            ' M72 is joined through the item master's SEIBI_BNR_CD, so the classification name
            ' comes from M52 rather than from the logged line.
            strSQL.AppendLine(" LEFT JOIN M72_SEIBI_BNR AS M72 ON ")
            strSQL.AppendLine("   M52.SEIBI_BNR_CD = M72.SEIBI_BNR_CD AND ")
            strSQL.AppendLine("   M72.KAISYA_CD = '" & FK01.gstrKaiCd & "'")

            '20220727 UPD START
            strSQL.AppendLine(" LEFT JOIN ( ")
            ' The subquery totals SUR from the detail log per slip, line and MNT_YMD. Each body
            ' line therefore gets the total for its own snapshot as SumSeibiSur, or 0 through
            ' ISNULL when it has no detail rows.
            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine(" KENSYU_DATA_NO, ")
            strSQL.AppendLine(" KENSYU_MEI_SEQ, ")
            strSQL.AppendLine(" MNT_YMD, ")
            strSQL.AppendLine(" SUM(SUR) AS SumSeibiSur ")
            strSQL.AppendLine(" FROM ")
            strSQL.AppendLine(" DR54_KENSYU_BD_SEIBI_LOG ")
            strSQL.AppendLine(" WHERE ")
            strSQL.AppendLine(" KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            strSQL.AppendLine(" GROUP BY ")
            strSQL.AppendLine(" KENSYU_DATA_NO, KENSYU_MEI_SEQ, MNT_YMD ")
            strSQL.AppendLine("  ) AS SBS ON ")
            strSQL.AppendLine("  SBS.KENSYU_DATA_NO = KBL.KENSYU_DATA_NO AND ")
            strSQL.AppendLine("  SBS.KENSYU_MEI_SEQ = KBL.KENSYU_MEI_SEQ AND ")
            strSQL.AppendLine("  SBS.MNT_YMD = KBL.MNT_YMD ")
            '20220727 UPD E N D
            strSQL.AppendLine("WHERE ")
            ' Rows are limited to the header's data number, MNT_YMD and KAISYA_CD, tying the body
            ' lines to exactly one header snapshot.
            strSQL.AppendLine(" KBL.KENSYU_DATA_NO = " & PO_OneHd.KENSYU_DATA_NO & " AND ")
            strSQL.AppendLine(" KBL.MNT_YMD = '" & PO_OneHd.MNT_YMD & "' AND ")
            strSQL.AppendLine(" KBL.KAISYA_CD = '" & PO_OneHd.KAISYA_CD & "' ")
            strSQL.AppendLine("ORDER BY ")
            ' Ordering by KENSYU_MEI_SEQ keeps rows of one line next to each other, which the
            ' control-break loop below relies on.
            strSQL.AppendLine(" KBL.KENSYU_MEI_SEQ, KBL.HIN_CD ")

            dtsData = New DataSet
            objRtn = FK01.gcnnMain.ExecuteAdapter(strSQL.ToString, dtsData, "")
            If CInt(objRtn) = 0 Then
                Dim dtb As DataTable = dtsData.Tables(0)

                For i As Integer = 0 To dtb.Rows.Count - 1
                    Dim dt As DataRow = dtb.Rows(i)

                    If CInt(dt("KENSYU_MEI_SEQ")) <> nOld Then
                        If nOld <> -255 Then
                            ' Bd_Seibi gets a new list right before the detail read, because
                            ' Read_DR54_KENSYU_BD_SEIBI_LOG only adds to it.
                            typData.Bd_Seibi = New List(Of typBd_Seibi)
                            ' The detail rows are read with the header's MNT_YMD; a failure
                            ' abandons this read and returns -255.
                            If Read_DR54_KENSYU_BD_SEIBI_LOG(typData, PO_OneHd.MNT_YMD, PO_ErrMsg) < 0 Then
                                GoTo EndProc
                            End If
                            PO_OneHd.Bd.Add(typData)
                        End If
                        nOld = CInt(dt("KENSYU_MEI_SEQ"))

                        SetToStructBd(dt, typData)
                    End If
                Next
                ' Flushes the last line, which no later sequence change would add. With no rows
                ' this is skipped, Bd gets nothing and the method returns 0.
                If nOld <> -255 Then
                    typData.Bd_Seibi = New List(Of typBd_Seibi)
                    If Read_DR54_KENSYU_BD_SEIBI_LOG(typData, PO_OneHd.MNT_YMD, PO_ErrMsg) < 0 Then
                        GoTo EndProc
                    End If
                    PO_OneHd.Bd.Add(typData)
                End If

                dtb = Nothing
                Read_DR54_KENSYU_BD_LOG = 0

            ElseIf objRtn = Com01Def.Com01Err.Inv Then
                '不正パラメータエラー
                Return 15
            Else
                '読込失敗
                PO_ErrMsg = "検収履歴データボディの読み込みに失敗しました。"
                GoTo EndProc
            End If

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        Finally
            Try
                If dtsData IsNot Nothing Then
                    dtsData.Dispose()
                    dtsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

EndProc:
        Exit Function

    End Function

    ''' <summary>
    ''' 検収履歴ボディ(整備詳細)読込
    ''' </summary>
    ''' <param name="PO_OneBd">検収履歴データボディ</param>
    ''' <param name="PI_MNT_YMD">更新日付</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0=エラー無し、0以外=エラー有り</returns>
    Private Function Read_DR54_KENSYU_BD_SEIBI_LOG(ByRef PO_OneBd As typBd,
                                                    ByVal PI_MNT_YMD As String,
                                                    ByRef PO_ErrMsg As String) As Integer

        ' Failure default; reaching the end of the Try without error is the only path to 0.
        Read_DR54_KENSYU_BD_SEIBI_LOG = -255

        Dim strSQL As New StringBuilder
        Dim objRtn As Com01Def.Com01Err
        Dim dtsData As DataSet = Nothing
        Dim typData As New typBd_Seibi
        ' Sentinel for "no detail line started yet", compared against KENSYU_LINE_NO.
        Dim nOld As Integer = -255

        Try
            PO_ErrMsg = ""
            strSQL.Length = 0

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine(" KBSL.*, ")
            strSQL.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" DR54_KENSYU_BD_SEIBI_LOG AS KBSL ")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ")
            strSQL.AppendLine("   SR.SIRSK_CD = KBSL.SIRSK_CD AND ")
            strSQL.AppendLine("   SR.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine("WHERE ")
            ' Detail rows are matched by data number, line sequence and the MNT_YMD passed in by
            ' the body reader.
            strSQL.AppendLine(" KBSL.KENSYU_DATA_NO = " & PO_OneBd.KENSYU_DATA_NO & " AND ")
            strSQL.AppendLine(" KBSL.KENSYU_MEI_SEQ = " & PO_OneBd.KENSYU_MEI_SEQ & " AND ")
            strSQL.AppendLine(" KBSL.MNT_YMD = '" & PI_MNT_YMD & "' AND ")
            strSQL.AppendLine(" KBSL.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            strSQL.AppendLine("ORDER BY ")
            ' The query already fixes a single KENSYU_MEI_SEQ, so the order is effectively by
            ' KENSYU_LINE_NO, which keeps duplicate line numbers next to each other.
            strSQL.AppendLine(" KBSL.KENSYU_MEI_SEQ, KBSL.KENSYU_LINE_NO ")

            dtsData = New DataSet
            objRtn = FK01.gcnnMain.ExecuteAdapter(strSQL.ToString, dtsData, "")
            If CInt(objRtn) = 0 Then
                Dim dtb As DataTable = dtsData.Tables(0)

                For i As Integer = 0 To dtb.Rows.Count - 1
                    Dim dt As DataRow = dtb.Rows(i)

                    ' Same control break as the body reader: a new KENSYU_LINE_NO adds the
                    ' previous detail and starts a new one. For example, line numbers 1, 2, 2
                    ' produce two details.
                    If CInt(dt("KENSYU_LINE_NO")) <> nOld Then
                        If nOld <> -255 Then
                            ' PO_OneBd.Bd_Seibi must already hold a list, which the body reader
                            ' creates just before calling.
                            PO_OneBd.Bd_Seibi.Add(typData)
                        End If
                        nOld = CInt(dt("KENSYU_LINE_NO"))

                        SetToStructBd_Seibi(dt, typData)
                    End If
                Next

                ' Adds the final detail. With no rows nothing is added and 0 is returned.
                If nOld <> -255 Then
                    PO_OneBd.Bd_Seibi.Add(typData)
                End If
                dtb = Nothing
                Read_DR54_KENSYU_BD_SEIBI_LOG = 0

            ElseIf objRtn = Com01Def.Com01Err.Inv Then
                '不正パラメータエラー
                Return 15
            Else
                '読込失敗
                PO_ErrMsg = "検収履歴ボディ(整備詳細)  の読み込みに失敗しました。"
                GoTo EndProc
            End If

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        Finally
            Try
                If dtsData IsNot Nothing Then
                    dtsData.Dispose()
                    dtsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

EndProc:
        Exit Function

    End Function

    ''' <summary>
    ''' 検収データヘッダ読込
    ''' </summary>
    ''' <param name="PI_DataNo">検収データ番号</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0=エラー無し、0以外=エラー有り</returns>
    Private Function Read_D53_KENSYU_HD(ByVal PI_DataNo As Integer,
                                        ByRef PO_ErrMsg As String) As Integer

        ' Failure default, also kept when the query returns no row and Rows(0) throws.
        Read_D53_KENSYU_HD = -255

        Dim strSQL As New StringBuilder
        Dim objRtn As Com01Def.Com01Err
        Dim dtsData As DataSet = Nothing
        Dim typData As New typHd

        Try
            PO_ErrMsg = ""
            strSQL.Length = 0

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine(" KH.*, ")
            ' A literal 0 is selected as LOG_FL, so the live header fills the same structure as a
            ' log entry and ErrCheck_1 treats it as the entry to compare.
            strSQL.AppendLine(" 0 AS LOG_FL, ")
            strSQL.AppendLine(" ISNULL(M42_1.SIRSK_RM, '') AS HANBAI_1_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(M42_2.SIRSK_RM, '') AS HANBAI_2_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(M42_3.SIRSK_RM, '') AS HANBAI_3_SIRSK_RM, ")
            strSQL.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
            strSQL.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ")
            strSQL.AppendLine(" ISNULL(M50.SOUKO_RM, '') AS SOUKO_RM, ")
            strSQL.AppendLine(" ISNULL(M33.GENBA_NM1, '') AS GENBA_NM1, ")
            strSQL.AppendLine(" ISNULL(M33.GENBA_NM2, '') AS GENBA_NM2, ")
            strSQL.AppendLine(" ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" D53_KENSYU_HD AS KH ")
            strSQL.AppendLine(" LEFT JOIN M50_SOUKO AS M50 ON ")
            strSQL.AppendLine("  (KH.KAISYA_CD = M50.KAISYA_CD AND ")
            strSQL.AppendLine("   KH.SOUKO_CD = M50.SOUKO_CD) ")
            strSQL.AppendLine(" LEFT JOIN M33_GENBA AS M33 ON ")
            strSQL.AppendLine("   M33.TOKSK_CD = KH.TOKSK_CD AND ")
            strSQL.AppendLine("   M33.GENBA_CD = KH.GENBA_CD AND ")
            strSQL.AppendLine("   M33.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
            strSQL.AppendLine("   TN.TAN_CD = KH.TAN_CD AND ")
            strSQL.AppendLine("   TN.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
            strSQL.AppendLine("   JG.JIGYOU_CD = KH.JIGYOU_CD AND ")
            strSQL.AppendLine("   JG.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON ")
            strSQL.AppendLine("   TN2.TAN_CD = KH.INPMAN AND ")
            strSQL.AppendLine("   TN2.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_1 ON ")
            strSQL.AppendLine("   M42_1.SIRSK_CD = KH.HANBAI_1_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_1.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_2 ON ")
            strSQL.AppendLine("   M42_2.SIRSK_CD = KH.HANBAI_2_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_2.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine(" LEFT JOIN M42_SIRSK AS M42_3 ON ")
            strSQL.AppendLine("   M42_3.SIRSK_CD = KH.HANBAI_3_SIRSK_CD AND ")
            strSQL.AppendLine("   M42_3.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine(" KH.KENSYU_DATA_NO = " & PI_DataNo & " AND ")
            ' There is no ORDER BY; only the first returned row is used.
            strSQL.AppendLine(" KH.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            dtsData = New DataSet
            objRtn = FK01.gcnnMain.ExecuteAdapter(strSQL.ToString, dtsData, "")
            If CInt(objRtn) = 0 Then
                ' If the result has no rows, Rows(0) throws, and the Catch leaves -255 with the
                ' exception text.
                Dim dt As DataRow = dtsData.Tables(0).Rows(0)

                SetToStructHd(dt, typData)

                ' The live body is read into typData by Read_D54_KENSYU_BD before the header is
                ' added. If that read fails, nothing is appended.
                If Read_D54_KENSYU_BD(typData, PO_ErrMsg) < 0 Then
                    GoTo EndProc
                End If
                ' In ErrCheck_1 this runs after the log reader, so the live header becomes the
                ' last entry. In ErrCheck_QuickDsp it runs first.
                m_Rireki.Add(typData)

                Read_D53_KENSYU_HD = 0

            ElseIf objRtn = Com01Def.Com01Err.Inv Then
                '不正パラメータエラー
                Return 15
            Else
                '読込失敗
                PO_ErrMsg = "検収データヘッダの読み込みに失敗しました。"
                GoTo EndProc
            End If

        Catch ex As Exception
            ' Same message format as the other readers: exception text followed by this method's
            ' type and name.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        Finally
            Try
                If dtsData IsNot Nothing Then
                    dtsData.Dispose()
                    dtsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

EndProc:
        Exit Function

    End Function

#End Region
End Class
