''' <summary>
''' 受注入力 (program D06) の出荷: 受注データNo の受注を開いてヘッダと明細を表示し、
''' F5 出荷 (MDL_D06_SYUKKA.SyukkaProc)、F6 再出荷 (作った売上・出荷を作り直す)、F9 出荷取消。受注の入力・保存は無い。
''' 起動引数 "即時修正 &lt;受注データNo&gt;" ではその受注を開く。
''' </summary>
Public Class FRM_D06_001
    Inherits FRM_COM01_001

    Private Const C_GAMEN_NAME As String = "受注入力"

    ' 出荷の処理
    Friend Enum enmSyori
        ''' <summary>
        ''' The member order (0, 1, 2) is used as an index into the message array in SubSyori, so
        ''' reordering the members changes which message is shown.
        ''' </summary>
        Syukka          '出荷
        SaiSyukka       '再出荷 (出荷済の明細で売上・出荷を作り直す)
        Torikesi        '出荷取消
    End Enum

    Private txtJDataNo As New Ctl_GcColorText With {.Name = "txtJDataNo", .Location = New Point(110, 8), .Size = New Size(100, 22)}
    Private lblHd As New Label With {.Name = "lblHd", .Location = New Point(10, 36), .Size = New Size(790, 60)}
    Private lblUriDen As New Label With {.Name = "lblUriDen", .Location = New Point(10, 472), .Size = New Size(790, 20)}
    Private lstMeisai As New ListView With {.Name = "lstMeisai", .Location = New Point(10, 100), .Size = New Size(790, 366), .View = View.Details, .FullRowSelect = True}
    ''' <summary>
    ''' Stays 0 until FncReadJyu has read everything successfully. SubSyori does nothing while it is
    ''' 0.
    ''' </summary>
    Private m_JDataNo As Integer            '表示中の受注
    ''' <summary>
    ''' Passed to SyukkaProc as the order's start date.
    ''' </summary>
    Private m_StartYmd As String = ""       'その開始日

    Public Sub New()
        lblFrmTitle.Text = C_GAMEN_NAME
        pnl1.Controls.Add(New Label With {.Text = "受注データNo", .Location = New Point(10, 11), .AutoSize = True})
        pnl1.Controls.AddRange({txtJDataNo, lblHd, lstMeisai, lblUriDen})
        For Each s As String In {"行", "伝区", "商品コード", "品名", "品種分類", "数量", "単価", "金額", "出荷"}
            ' "品名" gets 200 px, names of at most two characters get 50 px, and the rest get 80 px.
            ' For example, "数量" gets 50 and "商品コード" gets 80.
            lstMeisai.Columns.Add(s, If(s = "品名", 200, If(s.Length <= 2, 50, 80)))
        Next
        btnF5.Text = "出荷" : btnF6.Text = "再出荷" : btnF9.Text = "出荷取消"
        AddHandler txtJDataNo.KeyDown, Sub(sender, e) If e.KeyCode = Keys.Enter Then SubOpen(txtJDataNo.Text)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Dim strErr As String = ""
        ' The shared data classes are created on the main connection before any read. FncReadJyu,
        ' FncSetToksk and FncSyukka all go through them.
        g_clsUri = New CLS_D11_Uri(gcnnMain)
        g_clsSyukka = New CLS_D08_Syukka(gcnnMain)
        g_clsJyu = New CLS_D06_Jyu(gcnnMain)
        g_clsTok = New CLS_M32_Toksk(gcnnMain)
        g_clsKaisyu = New CLS_M23_Kaisyu(gcnnMain)
        ' If the system or tax settings cannot be read, the error is shown and a record passed at
        ' startup is not opened.
        If FK01_ReadSysUnyo(strErr) <> 0 OrElse FK14_ReadKazei(g_Kazei, strErr) <> 0 Then
            MessageBox.Show(strErr, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If gstrKidoMode = "即時修正" AndAlso gstrKidoDataNo <> "" Then SubOpen(gstrKidoDataNo)
    End Sub

    Private Sub SubOpen(ByVal PI_JDataNo As String)
        Dim strErr As String = ""
        ' Val turns non-numeric text into 0 instead of throwing.
        If FncReadJyu(CInt(Val(PI_JDataNo)), strErr) <> 0 Then MessageBox.Show(strErr, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    '============================================================================================
    '[機能]      受注を読んでヘッダ・明細・作った売上伝票を表示し、出荷処理が使う得意先と締日の情報をセットする
    '[戻り値]    0:正常  15:受注が無い  -255:エラー (PO_ErrMsg)
    '============================================================================================
    Friend Function FncReadJyu(ByVal PI_JDataNo As Integer, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' Clearing the screen and the loaded number first means a failed read leaves an empty
        ' screen, and F5/F6/F9 do nothing.
        m_JDataNo = 0
        lblHd.Text = "" : lblUriDen.Text = ""
        lstMeisai.Items.Clear()
        Dim ds As New DataSet
        Select Case gcnnMain.ExecuteAdapter("SELECT JYU_NO, TOKSK_CD, TOKSK_NM1, GENBA_NM1, START_YMD, HAIT_YMD, TAX_PROC_FL, GENKAKE_FL, SYUKKA_ALL_FL FROM D06_JYU_HD " &
                                            "WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1", ds, "HD", gstrKaiCd, PI_JDataNo)
            ' Inv is treated as "no header row" and reported as a missing order with code 15.
            Case Com01Def.Com01Err.Inv
                PO_ErrMsg = "受注データNo[" & PI_JDataNo & "]の受注はありません。"
                Return 15
            Case Com01Def.Com01Err.Success
            Case Else
                PO_ErrMsg = "受注データの読み込みに失敗しました。"
                Return -255
        End Select
        ' Only rows with GYO_SYU_FL = 0 are listed. ISNULL gives 0 when the product type has no
        ' master row. Only a negative return counts as failure, so an order with no detail rows
        ' still opens.
        If gcnnMain.ExecuteAdapter("SELECT B.LINE_NO, B.DENKU_CD, B.HIN_CD, B.HIN_NM1, ISNULL(M62.HIN_SYU_BNR, 0) AS HIN_SYU_BNR, B.SUR, B.TANKA, B.KIN, B.SYUKKA_FL " &
                                   "FROM D07_JYU_BD AS B LEFT JOIN M62_HIN_SYU AS M62 ON M62.HIN_SYU_CD = B.HIN_SYU_CD AND M62.KAISYA_CD = B.KAISYA_CD " &
                                   "WHERE B.KAISYA_CD = @p0 AND B.JDATA_NO = @p1 AND B.GYO_SYU_FL = 0 ORDER BY B.LINE_NO, B.JMEI_SEQ", ds, "BD", gstrKaiCd, PI_JDataNo) < 0 Then
            PO_ErrMsg = "受注データの読み込みに失敗しました。"
            Return -255
        End If
        ' Rows(0) exists because the header query returned Success above.
        With ds.Tables("HD").Rows(0)
            m_StartYmd = CStr(!START_YMD)
            lblHd.Text = "受注No " & CStr(!JYU_NO) & "　得意先 " & CStr(!TOKSK_CD) & " " & CStr(!TOKSK_NM1) & "　現場 " & CStr(!GENBA_NM1) & vbCrLf &
                         "開始日 " & Com06_DayFmt(!START_YMD) & "　配達日 " & Com06_DayFmt(!HAIT_YMD) & "　税処理 " & If(CInt(!TAX_PROC_FL) <= 5, {"請求時外税", "伝票外税", "伝票内税", "伝票明細外税", "行外税", "稼動明細外税"}(CInt(!TAX_PROC_FL)), "なし") &
                         "　" & If(CInt(!GENKAKE_FL) = FKDef.genmGenKakeFl.Cash, "現金", "掛") & "　" & If(CInt(!SYUKKA_ALL_FL) = 1, "全出荷済", "")
            ' Sets g_Toksk and g_SimeYmdChkArgs, which the shipping process uses later for this
            ' order.
            If FncSetToksk(CStr(!TOKSK_CD), PO_ErrMsg) <> 0 Then Return -255
        End With
        For Each dr As DataRow In ds.Tables("BD").Rows
            lstMeisai.Items.Add(New ListViewItem({CStr(dr!LINE_NO), CStr(dr!DENKU_CD), CStr(dr!HIN_CD), CStr(dr!HIN_NM1), CStr(dr!HIN_SYU_BNR), CDec(dr!SUR).ToString("0.###"),
                                                  CDec(dr!TANKA).ToString("#,##0.##"), CDec(dr!KIN).ToString("#,##0"), If(CInt(dr!SYUKKA_FL) = FKDef.genmSyukkaFl.All, "済", "")}))
        Next
        Dim lst As List(Of CLS_D11_Uri.gtypUriHd) = Nothing
        If g_clsUri.GetDenpyoList_Jyu(PI_JDataNo, lst, PO_ErrMsg) <> C_NORMAL Then Return -255
        For Each hd As CLS_D11_Uri.gtypUriHd In lst
            Dim decKin As Decimal = 0
            For Each bd As CLS_D11_Uri.gtypUriBd In hd.Bd
                ' Each slip's amount adds every detail's pre-tax amount and tax, plus those of its
                ' KihonLine. For example, 1000 + 100 + 500 + 50 shows "(1,650円)".
                decKin += bd.ZEIOFF + bd.ZEI + bd.KihonLine.ZEIOFF + bd.KihonLine.ZEI
            Next
            lblUriDen.Text &= "売上伝票No " & hd.DEN_NO & " (" & decKin.ToString("#,##0") & "円)　"
        Next
        ' Set only after every step above succeeded, so a partly failed read still leaves nothing
        ' selectable for processing.
        m_JDataNo = PI_JDataNo
        txtJDataNo.Text = CStr(PI_JDataNo)
        Return 0
    End Function

    ' 受注の得意先を g_Toksk に、請求先の締日の情報を g_SimeYmdChkArgs に
    Private Function FncSetToksk(ByVal PI_TokskCd As String, ByRef PO_ErrMsg As String) As Integer
        ' All is passed as the usage filter, so the lookup is not limited by the customer's usage
        ' setting.
        Dim siyo As MstDef.defFindSiyoKbn = MstDef.defFindSiyoKbn.All
        If g_clsTok.GetOneToksk(PI_TokskCd, PO_ErrMsg, siyo) <> 0 Then
            If PO_ErrMsg = "" Then PO_ErrMsg = "受注の得意先[" & PI_TokskCd & "]が得意先マスタにありません。"
            Return -255
        End If
        g_Toksk = g_clsTok.myData
        Dim seqsk As CLS_M32_Toksk.gtypToksk = g_Toksk
        ' When the customer has a different billing customer, the closing-date settings come from
        ' that billing customer's record. Otherwise they come from the customer itself.
        If g_Toksk.SEQSK_CD.Trim <> "" AndAlso g_Toksk.SEQSK_CD <> g_Toksk.CD Then
            If g_clsTok.GetOneToksk(g_Toksk.SEQSK_CD, PO_ErrMsg, siyo) <> 0 Then Return -255
            seqsk = g_clsTok.myData
        End If
        g_SimeYmdChkArgs.Initialize()
        g_SimeYmdChkArgs.SIME_TYPE = seqsk.SIME_TYPE
        g_SimeYmdChkArgs.SIME_YMD = seqsk.SIME_YMD1
        g_SimeYmdChkArgs.KET_MD = seqsk.HONKET_MD
        ' Customers with closing type Tudo use KAISYU_CD_TUDO, and every other type uses
        ' KAISYU_CD1.
        g_SimeYmdChkArgs.KAISYU_CD(0) = If(seqsk.SIME_TYPE = FKDef.genmSimeType.Tudo, seqsk.KAISYU_CD_TUDO, seqsk.KAISYU_CD1)
        Return 0
    End Function

    Protected Overrides Sub SubF5Syori()
        SubSyori(enmSyori.Syukka)
    End Sub
    Protected Overrides Sub SubF6Syori()
        SubSyori(enmSyori.SaiSyukka)
    End Sub
    Protected Overrides Sub SubF9Syori()
        SubSyori(enmSyori.Torikesi)
    End Sub

    ' 警告・エラーを見せ (警告は確認)、処理して表示し直す
    Private Sub SubSyori(ByVal PI_Syori As enmSyori)
        Try
            If m_JDataNo = 0 Then Return
            Dim strErr As String = "", strWrn As String = "", strSaiWrn As String = ""
            Dim intRtn As Integer = FncMakeWrnErrMsg(PI_Syori, strWrn, strErr)
            ' The warning is shown only when the checks passed. No is the default button, and
            ' anything but Yes cancels without processing.
            If intRtn = 0 AndAlso strWrn <> "" AndAlso
                MessageBox.Show(strWrn, C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
            If intRtn = 0 Then intRtn = FncSyukka(PI_Syori, strErr, strSaiWrn)
            ' On success, the message for the chosen process is taken by enum index, and any
            ' billed-slip warning is appended after a blank line. On failure, the error text is
            ' shown.
            Dim strMsg As String = If(intRtn = 0, {"出荷しました。", "再出荷しました。", "出荷を取り消しました。"}(PI_Syori) & If(strSaiWrn <> "", vbCrLf & vbCrLf & strSaiWrn, ""), strErr)
            MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, If(intRtn = 0, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
            ' Reloads the order after success or failure, so the list, shipped marks and slip
            ' numbers match the database.
            SubOpen(CStr(m_JDataNo))
        Catch ex As Exception
            MessageBox.Show(ex.Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '============================================================================================
    '[機能]      再出荷・出荷取消で削除する売上伝票についての警告 (PO_WrnMsg) とエラー (PO_ErrMsg) を作る。
    '            出荷済の明細がある受注は出荷できない (再出荷で作り直す)
    '[戻り値]    0:処理できる (警告は確認)  -255:処理できない・エラー (PO_ErrMsg)
    '============================================================================================
    Friend Function FncMakeWrnErrMsg(ByVal PI_Syori As enmSyori, ByRef PO_WrnMsg As String, ByRef PO_ErrMsg As String) As Integer
        PO_WrnMsg = "" : PO_ErrMsg = ""
        If PI_Syori = enmSyori.Syukka Then
            ' A count of 0 allows shipping. A positive count sets the already-shipped message.
            ' −255 keeps the read error set by FncCountSyukkaZumi. Both non-zero cases return
            ' −255.
            Select Case FncCountSyukkaZumi(PO_ErrMsg)
                Case 0 : Return 0
                Case Is > 0 : PO_ErrMsg = "この受注は出荷済みです。出荷し直すときは再出荷 (F6) してください。"
            End Select
            Return -255
        End If
        Dim lst As List(Of CLS_D11_Uri.gtypUriHd) = Nothing
        Dim strErr As String = "", blnKakutei As Boolean = False
        If g_clsUri.GetDenpyoList_Jyu(m_JDataNo, lst, PO_ErrMsg) <> C_NORMAL Then Return -255
        Dim intRtn As Integer
        If PI_Syori = enmSyori.SaiSyukka Then
            intRtn = MakeWrnErrMsg_for_Arai(lst, PO_WrnMsg, PO_ErrMsg, blnKakutei, strErr)
        Else
            intRtn = MakeWrnErrMsg_for_SyukkaTorikesi(lst, PO_WrnMsg, PO_ErrMsg, blnKakutei, strErr)
        End If
        ' When the check itself fails, its error replaces PO_ErrMsg.
        If intRtn <> C_NORMAL Then PO_ErrMsg = strErr
        ' Even a C_NORMAL check blocks processing if it left an error message.
        Return If(intRtn = C_NORMAL AndAlso PO_ErrMsg = "", 0, -255)
    End Function

    '============================================================================================
    '[機能]      出荷する / 作った売上・出荷を削除して出荷済の明細で作り直す / 出荷を取り消す (1 トランザクション)
    '[戻り値]    0:正常  それ以外:エラー (PO_ErrMsg)。PO_SaiWrnMsg は請求済みの警告
    '============================================================================================
    Friend Function FncSyukka(ByVal PI_Syori As enmSyori, ByRef PO_ErrMsg As String, ByRef PO_SaiWrnMsg As String) As Integer
        Dim intUriHanDataNo As Integer = 0
        PO_ErrMsg = "" : PO_SaiWrnMsg = ""
        If PI_Syori = enmSyori.Syukka Then
            ' Normal shipping runs without the transaction opened below.
            Dim intSyukka As Integer = SyukkaProc(m_JDataNo, m_StartYmd, False, intUriHanDataNo, True, PO_ErrMsg, PO_SaiWrnMsg)
            If intSyukka <> C_NORMAL Then Return intSyukka
            '読めた明細が無ければ何も書かれていない
            Select Case FncCountSyukkaZumi(PO_ErrMsg)
                ' After a normal return, the shipped-line count decides the result: positive is
                ' success, 0 means nothing was shipped, and −255 keeps the read error. Both of the
                ' latter return C_ERROR.
                Case Is > 0 : Return C_NORMAL
                Case 0 : PO_ErrMsg = "出荷する明細がありません。"
            End Select
            Return C_ERROR
        End If
        ' Re-shipping and cancelling run in one transaction, so deleting the old sales and writing
        ' the new state succeed or fail together.
        If gcnnMain.BeginTrans() <> Com01Def.Com01Err.Success Then
            PO_ErrMsg = "トランザクションの開始に失敗しました。"
            Return -255
        End If
        ' Starts as C_ERROR, so an exception before any assignment leads to a rollback in Finally.
        Dim intRtn As Integer = C_ERROR
        Try
            ' Both re-shipping and cancelling first delete the sales and shipments made from this
            ' order.
            intRtn = g_clsUri.Delete_SyukkaUri_Jyu(gstrKaiCd, m_JDataNo, PO_ErrMsg)
            If intRtn <> C_NORMAL Then Return intRtn
            If PI_Syori = enmSyori.SaiSyukka Then
                intRtn = SyukkaProc(m_JDataNo, m_StartYmd, True, intUriHanDataNo, False, PO_ErrMsg, PO_SaiWrnMsg)
            Else
                ' One server timestamp is used for every update in this cancellation.
                Dim strMnt As String = gcnnMain.GetSvrTime(False)
                Dim ds As New DataSet
                ' DISTINCT makes each detail sequence update once. Unlike the display query, rows
                ' of every GYO_SYU_FL are included.
                If gcnnMain.ExecuteAdapter("SELECT DISTINCT JMEI_SEQ FROM D07_JYU_BD WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1", ds, "", gstrKaiCd, m_JDataNo) < 0 Then
                    PO_ErrMsg = "受注データの読み込みに失敗しました。"
                    intRtn = C_ERROR
                    Return intRtn
                End If
                For Each dr As DataRow In ds.Tables(0).Rows
                    intRtn = g_clsUri.Update_D07_JYU_BD(gstrKaiCd, m_JDataNo, CInt(dr(0)), 0, strMnt, PO_ErrMsg)
                    If intRtn <> C_NORMAL Then Return intRtn
                Next
                ' The header's all-shipped flag is updated only after every detail sequence has
                ' been updated.
                intRtn = g_clsJyu.Update_D06_JYU_HD_SyukkaAllFl(gstrKaiCd, m_JDataNo, strMnt, PO_ErrMsg)
            End If
            Return intRtn
        Finally
            ' Return inside Try still runs Finally, so every early return commits only on C_NORMAL
            ' and otherwise rolls back. An exception is rolled back and then reaches SubSyori's
            ' Catch.
            If intRtn = C_NORMAL Then gcnnMain.Commit() Else gcnnMain.RollBack()
        End Try
    End Function

    ' 表示中の受注の出荷済の明細の数。-255 = エラー (PO_ErrMsg)
    Private Function FncCountSyukkaZumi(ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        If gcnnMain.ExecuteAdapter("SELECT COUNT(*) FROM D07_JYU_BD WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1 AND SYUKKA_FL = @p2", ds, "", gstrKaiCd, m_JDataNo, CInt(FKDef.genmSyukkaFl.All)) < 0 Then
            PO_ErrMsg = "受注データの読み込みに失敗しました。"
            Return -255
        End If
        ' COUNT(*) always returns one row, so Rows(0) exists.
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

End Class
