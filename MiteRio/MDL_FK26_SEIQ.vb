''' <summary>
''' 請求明細 (請求明細画面 FRM_FK26_SEIQ と請求書発行 FRM_DL18_001 が使う)。
''' 締日の請求先の売上明細 (SeqUriage)、入金明細 (SeqNyukin)、現場の遊休期間 (IdleKikan) を読む。
''' </summary>
Public Module MDL_FK26_SEIQ

    ''' <summary>
    ''' Filled only by FK26_GetData_Meisai with tables SeqUriage, SeqNyukin and IdleKikan; it is
    ''' replaced only after all three reads succeed, so a failed read leaves the previous set in
    ''' place.
    ''' </summary>
    Public m_dsFK26_Seqsyo As DataSet

    ' 売上区分 (SeqUriage.URI_KBN)
    Public Enum enmFk26UriKbn As Integer
        ''' <summary>
        ''' Matches the URI_KBN CASE in FK26_GetData_Meisai: item category 101 or above is Lease,
        ''' otherwise a row with KENSYU_DATA_NO other than 0 is Seibi, and the rest is Hanbai.
        ''' </summary>
        Lease = 0
        Hanbai = 1
        Seibi = 2
    End Enum

    ' 請求先の並び
    Public Enum enmFk26Sort As Integer
        SeqskCd = 0
        SeqskKm = 1
    End Enum

    ' 品目 (HIN_SUM_KEY) ごとの貸与情報
    Public Structure typFk26HinKasiInfo
        ''' <summary>
        ''' Filled from HIN_SUM_KEY, which the sales query builds as HIN_CD + '%' + HIN_NM1, so one
        ''' code under a different name is a separate item.
        ''' </summary>
        Public HinSumKey As String
        Public HinNm As String
        Public zenZanSur As String      '前月繰越数
        Public kasiSur As String        '当月出荷数
        Public henkSur As String        '当月返却数
        Public konZanSur As String      '次月繰越数

        Public ReadOnly Property sumKey As String
            Get
                Return HinSumKey
            End Get
        End Property

        Public Sub Initialize()
            HinSumKey = ""
            ' HinNm is reset to Nothing rather than ""; MakeHinKasiList sets it straight after
            ' each Initialize.
            HinNm = Nothing
            zenZanSur = ""
            kasiSur = ""
            henkSur = ""
            konZanSur = ""
        End Sub
    End Structure

    ''' <summary>
    ''' 締日 PI_SimeYmd の請求明細を m_dsFK26_Seqsyo に読む (PI_SeqskCd = "" なら全請求先)。0 = 正常、-255 = エラー
    ''' </summary>
    Public Function FK26_GetData_Meisai(ByVal PI_SeqskCd As String, ByVal PI_SimeYmd As String, ByRef PO_ErrMsg As String) As Integer
        Dim strSql As String
        Dim ds As New DataSet
        Dim strFrom As String = ""
        PO_ErrMsg = ""
        Try
            '売上明細
            strSql = "SELECT H.SEQSK_CD, H.TOKSK_CD, H.GENBA_CD, H.SIME_YMD," &
                     " ISNULL(TK.TOKSK_NM1, '') + ISNULL(TK.TOKSK_NM2, '') AS TOKSK_MST_NM12," &
                     " ISNULL(GE.GENBA_NM1, '') + ISNULL(GE.GENBA_NM2, '') AS GENBA_MST_NM12," &
                     " CASE WHEN ISNULL(HNS.HIN_SYU_BNR, 0) >= 101 THEN 0 WHEN H.KENSYU_DATA_NO <> 0 THEN 2 ELSE 1 END AS URI_KBN," &
                     " B.HIN_CD + '%' + B.HIN_NM1 AS HIN_SUM_KEY, H.DEN_YMD AS SORT_YMD, B.DATA_NO, B.MEI_SEQ, B.GYO_SYU_FL, B.LINE_NO," &
                     " CASE WHEN ISNULL(HNS.HIN_SYU_BNR, 0) IN (101, 102) AND H.KEIZOKU_FL = 1 AND H.HENK_YMD <> '' THEN 1 ELSE 0 END AS DougetuIkkatuHenk," &
                     " ISNULL(HNS.HIN_SYU_BNR, 0) AS HIN_SYU_BNR, ISNULL(HNS.HIN_SYU_RM, '') AS HIN_SYU_RM, H.HENK_YMD, H.KEIZOKU_FL, H.HAIT_YMD, B.SYUKKA_DATA_NO," &
                     " ISNULL(TK.HOSYO_SEIQ_FL, 0) AS HOSYO_SEIQ_FL, ISNULL(TK.HOSYO_NISSU, 0) AS HOSYO_TEKIYOU_NISSU, B.HOSYO_NISSU," &
                     " B.KIKAN_FROM, B.KIKAN_TO, B.NISSU, B.TUKISU, B.SUR, B.TANKA, B.KIN, B.ZEIOFF, B.IKKATUZEI, B.KAZEI_CD, B.ZEIRIT, H.TAX_PROC_FL," &
                     " B.HIN_NM1, B.KIKAKU, ISNULL(KM.HIN_NM, '') AS Kensyu_HIN_NM, ISNULL(KM.HIN_KM, '') AS Kensyu_KIKAKU," &
                     " ISNULL(DN.DENKU_RM, '') AS DENKU_RM, ISNULL(KZ.KAZEI_RM, '') AS KAZEI_RM, B.BIKOU, H.JYU_NO, H.DEN_NO, ISNULL(KH.KENSYU_NO, '') AS KENSYU_NO" &
                     " FROM D11_URI_HD H INNER JOIN D12_URI_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO" &
                     " LEFT JOIN M32_TOKSK TK ON TK.KAISYA_CD = H.KAISYA_CD AND TK.TOKSK_CD = H.TOKSK_CD" &
                     " LEFT JOIN M33_GENBA GE ON GE.KAISYA_CD = H.KAISYA_CD AND GE.TOKSK_CD = H.TOKSK_CD AND GE.GENBA_CD = H.GENBA_CD" &
                     " LEFT JOIN M62_HIN_SYU HNS ON HNS.KAISYA_CD = B.KAISYA_CD AND HNS.HIN_SYU_CD = B.HIN_SYU_CD" &
                     " LEFT JOIN C06_DENKU DN ON DN.KAISYA_CD = B.KAISYA_CD AND DN.DENKU_CD = B.DENKU_CD" &
                     " LEFT JOIN M01_KAZEI_HD KZ ON KZ.KAZEI = B.KAZEI_CD" &
                     " LEFT JOIN D53_KENSYU_HD KH ON KH.KAISYA_CD = H.KAISYA_CD AND KH.KENSYU_DATA_NO = H.KENSYU_DATA_NO" &
                     " LEFT JOIN D54_KENSYU_BD KB ON KB.KAISYA_CD = H.KAISYA_CD AND KB.KENSYU_DATA_NO = H.KENSYU_DATA_NO AND KB.KENSYU_MEI_SEQ = B.KENSYU_MEI_SEQ" &
                     " LEFT JOIN M52_HIN KM ON KM.KAISYA_CD = KB.KAISYA_CD AND KM.HIN_CD = KB.HIN_CD" &
                     " WHERE H.KAISYA_CD = @p0 AND (@p1 = '' OR H.SEQSK_CD = @p1) AND H.SIME_YMD = @p2 ORDER BY H.SEQSK_CD, B.DATA_NO, B.MEI_SEQ"
            ' @p1 = '' turns off the billing-destination filter. DougetuIkkatuHenk is 1 only for
            ' categories 101 and 102 on a continuing header with a return date. Rows come ordered
            ' by SEQSK_CD, DATA_NO, MEI_SEQ, not by HIN_SUM_KEY. Only a negative result counts as
            ' failure.
            If gcnnMain.ExecuteAdapter(strSql, ds, "SeqUriage", gstrKaiCd, PI_SeqskCd, PI_SimeYmd) < 0 Then
                PO_ErrMsg = "売上データの読み込みに失敗しました。"
                Return -255
            End If

            '入金明細
            strSql = "SELECT H.SEQSK_CD, H.DEN_YMD AS SORT_YMD, H.DEN_NO, B.LINE_NO, ISNULL(DN.DENKU_RM, '') AS DENKU_RM, ISNULL(KZ.KOZA_NM, '') AS KOZA_NM, B.KIN, B.BIKOU" &
                     " FROM D71_NYUKN_HD H INNER JOIN D72_NYUKN_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO" &
                     " LEFT JOIN C06_DENKU DN ON DN.KAISYA_CD = B.KAISYA_CD AND DN.DENKU_CD = B.DENKU_CD" &
                     " LEFT JOIN M24_KOZA KZ ON KZ.KAISYA_CD = B.KAISYA_CD AND KZ.KOZA_CD = B.KOZA_CD" &
                     " WHERE H.KAISYA_CD = @p0 AND (@p1 = '' OR H.SEQSK_CD = @p1) AND H.SIME_YMD = @p2"
            ' Same company, destination and closing filters as the sales read, but with no ORDER
            ' BY.
            If gcnnMain.ExecuteAdapter(strSql, ds, "SeqNyukin", gstrKaiCd, PI_SeqskCd, PI_SimeYmd) < 0 Then
                PO_ErrMsg = "入金データの読み込みに失敗しました。"
                Return -255
            End If

            '遊休期間 (締日の 1 か月前の翌日から締日までにかかるもの)
            strFrom = Date.ParseExact(Com06.Com06_99toDD(PI_SimeYmd), "yyyyMMdd", Nothing).AddMonths(-1).AddDays(1).ToString("yyyyMMdd")
            ' A period is kept when it starts by the closing day (@p2) and is open-ended or ends
            ' on or after the window start (@p3), and only for customer and site pairs with sales
            ' on this closing.
            strSql = "SELECT I.TOKSK_CD, I.GENBA_CD, I.IDLE_ON_FL, I.IDLE_KIKAN_FROM, I.IDLE_KIKAN_TO FROM D14_IDLE_KIKAN I" &
                     " WHERE I.KAISYA_CD = @p0 AND I.IDLE_KIKAN_FROM <= @p2 AND (I.IDLE_KIKAN_TO = '' OR I.IDLE_KIKAN_TO >= @p3)" &
                     " AND EXISTS (SELECT * FROM D11_URI_HD H WHERE H.KAISYA_CD = I.KAISYA_CD AND H.TOKSK_CD = I.TOKSK_CD AND H.GENBA_CD = I.GENBA_CD" &
                     " AND (@p1 = '' OR H.SEQSK_CD = @p1) AND H.SIME_YMD = @p2)"
            If gcnnMain.ExecuteAdapter(strSql, ds, "IdleKikan", gstrKaiCd, PI_SeqskCd, PI_SimeYmd, strFrom) < 0 Then
                PO_ErrMsg = "遊休期間の読み込みに失敗しました。"
                Return -255
            End If

            m_dsFK26_Seqsyo = ds
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message
            Return -255
        End Try
    End Function

    ''' <summary>
    ''' リースの明細 (HIN_SUM_KEY 順) から品目ごとの品名と数量 (前月繰越・当月出荷・当月返却・次月繰越) を作る。0 = 正常、-255 = エラー
    ''' </summary>
    Public Function MakeHinKasiList(ByRef PI_Rows As DataRow(), ByRef PO_List As List(Of typFk26HinKasiInfo), ByRef PO_ErrMsg As String) As Integer
        ' info is a structure, so PO_List.Add stores a copy and reusing info for the next item
        ' leaves earlier entries unchanged.
        Dim info As New typFk26HinKasiInfo
        Dim decZen, decKasi, decHenk As Decimal
        PO_ErrMsg = ""
        Try
            ' PI_Rows must be sorted by HIN_SUM_KEY: a group runs while the key matches its
            ' neighbours, so a key split by other rows gives two entries. An empty array adds
            ' nothing and returns 0. PO_List must already exist; entries are appended to what it
            ' holds.
            For i As Integer = 0 To PI_Rows.Length - 1
                Dim dr As DataRow = PI_Rows(i)
                If i = 0 OrElse CStr(PI_Rows(i - 1)("HIN_SUM_KEY")).Trim <> CStr(dr("HIN_SUM_KEY")).Trim Then
                    info.Initialize()
                    info.HinSumKey = CStr(dr("HIN_SUM_KEY")).Trim
                    info.HinNm = (CStr(dr("HIN_NM1")).Trim & " " & CStr(dr("KIKAKU")).Trim).Trim
                    decZen = 0 : decKasi = 0 : decHenk = 0
                End If
                ' Only GYO_SYU_FL = 0 rows add quantities; other rows still belong to the group
                ' and can open or close it.
                If CInt(dr("GYO_SYU_FL")) = 0 Then
                    ' A continuing row (KEIZOKU_FL = 1) is carried over from last month, any other
                    ' is shipped this month; a row with a return date also counts as returned,
                    ' whichever bucket it went to.
                    If CInt(dr("KEIZOKU_FL")) = 1 Then decZen += CDec(dr("SUR")) Else decKasi += CDec(dr("SUR"))
                    If CStr(dr("HENK_YMD")).Trim <> "" Then decHenk += CDec(dr("SUR"))
                End If
                If i = PI_Rows.Length - 1 OrElse CStr(PI_Rows(i + 1)("HIN_SUM_KEY")).Trim <> info.HinSumKey Then
                    info.zenZanSur = decZen.ToString("0.###")
                    info.kasiSur = decKasi.ToString("0.###")
                    info.henkSur = decHenk.ToString("0.###")
                    ' Example: 3 carried over, 2 shipped and 1 returned give 4 carried into next
                    ' month; "0.###" prints 2.5 as "2.5" and 2 as "2".
                    info.konZanSur = (decZen + decKasi - decHenk).ToString("0.###")
                    PO_List.Add(info)
                End If
            Next
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message
            Return -255
        End Try
    End Function

    ''' <summary>
    ''' 一括レンタルの明細の出荷が締日までに返却済か (返却数の計が出荷数に達したら返却済)。0 = 正常、-255 = エラー
    ''' </summary>
    Public Function GetData_HenkyakuZumi(ByVal PI_dr As DataRow, ByRef PO_HenkyakuZumi As Boolean, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        PO_HenkyakuZumi = False
        ' Sums every dated return of this shipment up to the row's closing day. PI_dr must carry
        ' SYUKKA_DATA_NO, SIME_YMD and SUR, as SeqUriage rows do; with no Try here, a bad value in
        ' them throws to the caller.
        If gcnnMain.ExecuteAdapter("SELECT ISNULL(SUM(HENK_SUR), 0) AS HENK_SUR FROM D13_HENKYAK WHERE KAISYA_CD = @p0 AND SYUKKA_DATA_NO = @p1 AND HENK_YMD <> '' AND HENK_YMD <= @p2",
                                   ds, "", gstrKaiCd, CInt(PI_dr("SYUKKA_DATA_NO")), CStr(PI_dr("SIME_YMD"))) < 0 Then
            PO_ErrMsg = "返却データの読み込みに失敗しました。"
            Return -255
        End If
        Dim decHenk As Decimal = CDec(ds.Tables(0).Rows(0)("HENK_SUR"))
        ' Example: SUR 5 with returns 3 and 2 is returned; with only 4 it is not. No returns at
        ' all never counts as returned, even when SUR is 0.
        PO_HenkyakuZumi = decHenk > 0 AndAlso decHenk >= CDec(PI_dr("SUR"))
        Return 0
    End Function

End Module
