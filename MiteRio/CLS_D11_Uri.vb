''' <summary>
''' 売上データ (売上ヘッダ D11_URI_HD・売上ボディ D12_URI_BD) の構造と読み書き。
''' 日付は "yyyyMMdd"、締日の末日は "yyyyMM99"。基本料行は同じボディ行の KIHON_* 列に持つ。
''' </summary>
Public Class CLS_D11_Uri

    Private m_Com01 As Com01

    ' 更新指示
    Public Enum enmKouSiji As Integer
        ''' <summary>
        ''' Only Add is named; after Initialize, KousinSiji is 0, which is not a member.
        ''' </summary>
        Add = 1
    End Enum

    ' 回収予定データの自動作成
    Public Enum enmAutoMakeKaisyuYotei As Integer
        ''' <summary>
        ''' Used by InsertDenpyo: both values delete the slip's existing collection rows, and ReMake
        ''' then inserts one new row.
        ''' </summary>
        DeleteOnly = 0
        ReMake = 1
    End Enum

    ' 売上ヘッダ (と画面・出荷処理で持つ項目)
    Public Structure gtypUriHd
        ''' <summary>
        ''' Fields that share a name with a D11_URI_HD column are read and written by SetFields and
        ''' InsertStruct. Fields with no such column (CNTER_Jyu, KousinSiji, Bd and others) are
        ''' never looked up, so they are neither read nor written.
        ''' </summary>
        Public DATA_NO, DEN_NO, JDATA_NO, KEIZOKU_FL, KEIZOKU_INIT_FL, CHECK_FL, DEN_FL, SEIQ_FL, TOKSK_KESSAN_FL, IMPORT_FL As Integer
        Public CNTER, CNTER_Jyu, M32_CNTER As Integer
        Public KAISYA_CD, DEN_YMD, START_YMD, HENK_YMD, SIME_YMD, SIME_YMD_INIT, SETL_YMD, MON_SIMYMD, HAIT_YMD, HAIT_TIME As String
        Public SEQSK_CD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, GENBA_CD, GENBA_NM1, GENBA_NM2, POST_NO, ADR1, ADR2, TELNO, GOTANTOU As String
        Public JYU_NO, TOKSK_TNO, TAN_CD, TAN_RM, BUKA_CD, JIGYOU_CD, JIGYOU_RM, KENMEI, TEKI_CD, TEKI_NM, MEMO As String
        Public ARAI_KESSAN_SETL_YMD, KESSAN_SETL_YMD, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, JyuStartYmd As String
        Public TAX_PROC_FL As FKDef.genmTaxProcFl
        Public GENKAKE_FL As FKDef.genmGenKakeFl
        Public KEIJO_FL As FKDef.genmKeijoFl
        Public TENSO_FL As FKDef.genmTensoFl
        Public M32_KNG_HSU_FL As FKDef.genmKngHsuFl
        Public M32_TAX_HSU_FL As FKDef.genmTaxHsuFl
        Public M32_SIME_TYPE As FKDef.genmSimeType
        Public KousinSiji As enmKouSiji
        Public AutoMake_KaisyuYoteiData As enmAutoMakeKaisyuYotei
        Public GokeiKin_for_KaisyuYoteiData As Decimal
        ''' <summary>
        ''' Supplies KAISYU_CD, GYO_NO and KAISYU_SYU_FL_1 for the collection row that InsertDenpyo
        ''' writes.
        ''' </summary>
        Public KaisyuMstRec As CLS_M23_Kaisyu.gtypKaisyu
        ''' <summary>
        ''' A reference inside a value type: plain assignment of gtypUriHd shares this list, which
        ''' is why Clone exists.
        ''' </summary>
        Public Bd As List(Of gtypUriBd)

        Public Sub Initialize()
            DATA_NO = 0 : DEN_NO = 0 : JDATA_NO = 0 : KEIZOKU_FL = 0 : KEIZOKU_INIT_FL = 0 : CHECK_FL = 0 : DEN_FL = 0 : SEIQ_FL = 0
            TOKSK_KESSAN_FL = 0 : IMPORT_FL = 0 : CNTER = 0 : CNTER_Jyu = 0 : M32_CNTER = 0 : TAX_PROC_FL = 0 : GENKAKE_FL = 0 : KEIJO_FL = 0
            TENSO_FL = 0 : M32_KNG_HSU_FL = 0 : M32_TAX_HSU_FL = 0 : M32_SIME_TYPE = 0 : KousinSiji = 0 : AutoMake_KaisyuYoteiData = 0
            GokeiKin_for_KaisyuYoteiData = 0 : KaisyuMstRec.Initialize()
            KAISYA_CD = "" : DEN_YMD = "" : START_YMD = "" : HENK_YMD = "" : SIME_YMD = "" : SIME_YMD_INIT = "" : SETL_YMD = "" : MON_SIMYMD = ""
            HAIT_YMD = "" : HAIT_TIME = "" : SEQSK_CD = "" : TOKSK_CD = "" : TOKSK_NM1 = "" : TOKSK_NM2 = "" : GENBA_CD = "" : GENBA_NM1 = ""
            GENBA_NM2 = "" : POST_NO = "" : ADR1 = "" : ADR2 = "" : TELNO = "" : GOTANTOU = "" : JYU_NO = "" : TOKSK_TNO = "" : TAN_CD = ""
            TAN_RM = "" : BUKA_CD = "" : JIGYOU_CD = "" : JIGYOU_RM = "" : KENMEI = "" : TEKI_CD = "" : TEKI_NM = "" : MEMO = ""
            ARAI_KESSAN_SETL_YMD = "" : KESSAN_SETL_YMD = "" : TRK_YMD = "" : MNT_YMD = "" : CHG_YMD = "" : INPMAN = "" : JyuStartYmd = ""
            ' Each Initialize gives a new empty list, so later Adds do not reach a list shared
            ' with an earlier copy.
            Bd = New List(Of gtypUriBd)
        End Sub

        ' 明細リストごと複写する
        Public Function Clone() As gtypUriHd
            Dim c As gtypUriHd = Me
            ' Assigning Me copies the value fields but keeps the same list. A new list holds
            ' copies of the body structs (they are value types), so changes to either copy's lines
            ' stay separate.
            c.Bd = New List(Of gtypUriBd)(Me.Bd)
            Return c
        End Function
    End Structure

    ' 売上ボディ
    Public Structure gtypUriBd
        Public MEI_SEQ, LINE_NO, JDATA_NO, JMEI_SEQ, JLINE_NO, CHECK_MK, SYUKKA_DATA_NO, ZEIRIT As Integer
        Public DENKU_CD, JYU_NO, SOUKO_CD, HIN_CD, HIN_NM1, KIKAKU, HIN_SYU_CD, TANI_NM, HAIT_KBN, KIKAN_FROM, KIKAN_TO, BIKOU, SIRSK_CD, KAZEI_CD, INPMAN As String
        Public HIN_SYU_BNR As FKDef.genmHinSyuBnr
        Public TUKISU, NISSU, TANKA, SUR, GENTANKA, KIN, GENKA, ZEIOFF, ZEI, IKKATUZEI, GEN_ZEIOFF, GEN_ZEI As Decimal
        Public KousinSiji As enmKouSiji
        ''' <summary>
        ''' Stored in the same D12_URI_BD row under columns named KIHON_ plus the field name.
        ''' </summary>
        Public KihonLine As gtypUriBd2

        Public Sub Initialize()
            MEI_SEQ = 0 : LINE_NO = 0 : JDATA_NO = 0 : JMEI_SEQ = 0 : JLINE_NO = 0 : CHECK_MK = 0 : SYUKKA_DATA_NO = 0 : ZEIRIT = 0
            HIN_SYU_BNR = 0 : TUKISU = 0 : NISSU = 0 : TANKA = 0 : SUR = 0 : GENTANKA = 0 : KIN = 0 : GENKA = 0 : ZEIOFF = 0 : ZEI = 0
            IKKATUZEI = 0 : GEN_ZEIOFF = 0 : GEN_ZEI = 0 : KousinSiji = 0
            DENKU_CD = "" : JYU_NO = "" : SOUKO_CD = "" : HIN_CD = "" : HIN_NM1 = "" : KIKAKU = "" : HIN_SYU_CD = "" : TANI_NM = ""
            HAIT_KBN = "" : KIKAN_FROM = "" : KIKAN_TO = "" : BIKOU = "" : SIRSK_CD = "" : KAZEI_CD = "" : INPMAN = ""
            KihonLine.Initialize()
        End Sub
    End Structure

    ' 基本料行 (売上ボディの KIHON_* 列)
    Public Structure gtypUriBd2
        Public ExistLine As Boolean
        Public KAZEI_CD As String
        Public ZEIRIT, CNTER As Integer
        Public TANKA, KIN, ZEIOFF, ZEI, IKKATUZEI, GENTANKA, GENKA, GEN_ZEIOFF, GEN_ZEI As Decimal
        Public KousinSiji As enmKouSiji

        Public Sub Initialize()
            ExistLine = False : KAZEI_CD = "" : ZEIRIT = 0 : CNTER = 0 : TANKA = 0 : KIN = 0 : ZEIOFF = 0 : ZEI = 0 : IKKATUZEI = 0
            GENTANKA = 0 : GENKA = 0 : GEN_ZEIOFF = 0 : GEN_ZEI = 0 : KousinSiji = 0
        End Sub
    End Structure

    Public Sub New(ByVal PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    '============================================================================================
    '[機能]      売上伝票 1 件 (PI_DataNo、0 なら伝票No PI_DenNo) をヘッダ・明細 (基本料行込み) ごと読む
    '[戻り値]    0:有り  15:無し  -255:エラー (PO_ErrMsg)
    '============================================================================================
    Public Function GetOneDenpyo(ByVal PI_DataNo As Integer, ByVal PI_DenNo As Integer, ByRef PO_UriHd As gtypUriHd, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim ds As New DataSet
        ' When PI_DataNo is not 0, only DATA_NO is matched. When it is 0, DEN_NO = PI_DenNo is
        ' used instead; for example (0, 123) finds slip number 123. ISNULL gives "" when the
        ' person in charge or office is missing from its master, so the string fields still
        ' convert.
        Dim rtn As Com01Def.Com01Err = m_Com01.ExecuteAdapter(
            "SELECT H.*, ISNULL(TN.TAN_RM, '') AS TAN_RM, ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM FROM D11_URI_HD AS H " &
            "LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = H.KAISYA_CD " &
            "LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = H.JIGYOU_CD AND JG.KAISYA_CD = H.KAISYA_CD " &
            "WHERE H.KAISYA_CD = @p0 AND (H.DATA_NO = @p1 OR (@p1 = 0 AND H.DEN_NO = @p2))", ds, "HD", gstrKaiCd, PI_DataNo, PI_DenNo)
        ' No header means 15 at once; no body query is run.
        If rtn = Com01Def.Com01Err.Inv Then Return 15
        If rtn = Com01Def.Com01Err.Success Then
            ' DATA_NO is taken from the header row read above, so this also works when the slip
            ' was found by DEN_NO.
            rtn = m_Com01.ExecuteAdapter("SELECT B.*, ISNULL(HNS.HIN_SYU_BNR, 0) AS HIN_SYU_BNR FROM D12_URI_BD AS B " &
                                         "LEFT JOIN M62_HIN_SYU AS HNS ON HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = B.KAISYA_CD " &
                                         "WHERE B.KAISYA_CD = @p0 AND B.DATA_NO = @p1 ORDER BY B.MEI_SEQ", ds, "BD", gstrKaiCd, ds.Tables("HD").Rows(0)("DATA_NO"))
        End If
        ' A negative result from either query is an error.
        If rtn < 0 Then
            PO_ErrMsg = "売上データの読み込みに失敗しました。"
            Return -255
        End If
        PO_UriHd.Initialize()
        ' SetFields works on a boxed copy and returns it, so the result must be assigned back to
        ' reach PO_UriHd.
        PO_UriHd = CType(SetFields(ds.Tables("HD").Rows(0), PO_UriHd, ""), gtypUriHd)
        For Each dr As DataRow In ds.Tables("BD").Rows
            Dim bd As New gtypUriBd
            bd.Initialize()
            ' The base charge part is filled first, with the prefix removed: column KIHON_TANKA
            ' goes into KihonLine.TANKA. The line itself is then filled with prefix "", where only
            ' columns without the prefix find fields.
            bd.KihonLine = CType(SetFields(dr, bd.KihonLine, "KIHON_"), gtypUriBd2)
            PO_UriHd.Bd.Add(CType(SetFields(dr, bd, ""), gtypUriBd))
        Next
        Return 0
    End Function

    '============================================================================================
    '[機能]      受注ヘッダをロックし、読んだ時のカウンタ PI_Cnter と照合する
    '[戻り値]    C_NORMAL  C_ERR_BUNFU:他で更新済み  C_ERR_UPDAFTRDEL:削除済み  C_ERROR:ロック失敗
    '============================================================================================
    Public Function Lock_D06_JYU_HD(ByVal PI_KaiCd As String, ByVal PI_JDataNo As Integer, ByRef PO_ErrMsg As String, ByVal PI_Cnter As Integer) As Integer
        PO_ErrMsg = ""
        Dim ds As New DataSet
        ' UPDLOCK holds the header row until the surrounding transaction ends. The call therefore
        ' has to run inside the caller's transaction, before the updates it protects. Inv means
        ' the header no longer exists.
        Select Case m_Com01.ExecuteAdapter("SELECT CNTER FROM D06_JYU_HD WITH (UPDLOCK) WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1", ds, "", PI_KaiCd, PI_JDataNo)
            Case Com01Def.Com01Err.Success
                ' A differing counter means the header changed since PI_Cnter was read.
                If CInt(ds.Tables(0).Rows(0)("CNTER")) = PI_Cnter Then Return C_NORMAL
                PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。(受注データNo＝" & PI_JDataNo & ")"
                Return C_ERR_BUNFU
            Case Com01Def.Com01Err.Inv
                PO_ErrMsg = "他の端末または他の処理により削除されています。(受注データNo＝" & PI_JDataNo & ")"
                Return C_ERR_UPDAFTRDEL
            ' A lock failure gets its own message but still returns C_ERROR through the line after
            ' Select.
            Case Com01Def.Com01Err.LockErr
                PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。(受注データNo＝" & PI_JDataNo & ")"
            Case Else
                PO_ErrMsg = "受注ヘッダのロックに失敗しました。(受注データNo＝" & PI_JDataNo & ")"
        End Select
        Return C_ERROR
    End Function

    ' 受注ヘッダのカウンタを進める
    Public Function Update_D06_JYU_HD(ByVal PI_KaiCd As String, ByVal PI_JDataNo As Integer, ByRef PO_ErrMsg As String) As Integer
        ' Raising CNTER makes any other process still holding the old value fail in
        ' Lock_D06_JYU_HD.
        Return RunResult(m_Com01.RunSql("UPDATE D06_JYU_HD SET CNTER = CNTER + 1 WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1", 0, PI_KaiCd, PI_JDataNo), "受注ヘッダ", PO_ErrMsg)
    End Function

    ' 受注ボディ (基本料行も) の出荷フラグを更新する
    Public Function Update_D07_JYU_BD(ByVal PI_KaiCd As String, ByVal PI_JDataNo As Integer, ByVal PI_JMeiSeq As Integer, ByVal PI_SyukkaFl As FKDef.genmSyukkaFl,
                                      ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        ' Values follow @p0 to @p4 in order; the flag enum is sent as an Integer.
        Return RunResult(m_Com01.RunSql("UPDATE D07_JYU_BD SET SYUKKA_FL = @p3, MNT_YMD = @p4, CNTER = CNTER + 1 WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1 AND JMEI_SEQ = @p2",
                                        0, PI_KaiCd, PI_JDataNo, PI_JMeiSeq, CInt(PI_SyukkaFl), PI_MntYmd), "受注ボディ", PO_ErrMsg)
    End Function

    ' 出荷データの出庫を倉庫別商品の入出庫 (数量マイナス) に書く
    Public Function Insert_R31_SOUKO_HIN_Syukka(ByVal PI_KaiCd As String, ByVal PI_SyukkaDataNo As Integer, ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        ' One stock row is built from the shipment: DATA_NO is SYUKKA_DATA_NO, YMD is START_YMD,
        ' and SUR is -SYUKKA_SUR, so shipping 5 writes -5. Delete_SyukkaUri_Jyu later finds these
        ' rows through D08_SYUKKA.
        Return RunResult(m_Com01.RunSql("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, DENKU_CD, DATA_NO, SOUKO_CD, HIN_CD, KIKAKU, YMD, SUR, TRK_YMD, INPMAN) " &
                                        "SELECT KAISYA_CD, DENKU_CD, SYUKKA_DATA_NO, SOUKO_CD, HIN_CD, KIKAKU, START_YMD, -SYUKKA_SUR, @p2, @p3 FROM D08_SYUKKA " &
                                        "WHERE KAISYA_CD = @p0 AND SYUKKA_DATA_NO = @p1", 0, PI_KaiCd, PI_SyukkaDataNo, PI_MntYmd, gstrInpMan), "倉庫別商品", PO_ErrMsg)
    End Function

    '============================================================================================
    '[機能]      出荷で作る売上伝票 1 件を採番して追加する (ヘッダ・明細・回収予定)。PI_CanCommit ならこの中で確定する。
    '            締日が請求先の請求締切日以前なら PO_SaiWrnMsg に請求済みの警告を足す (出荷で作る伝票ごと)
    '[戻り値]    C_NORMAL  C_ERROR (PO_ErrMsg)
    '============================================================================================
    Public Function InsertOneDenpyo_Syukka(ByRef PI_UriHd As gtypUriHd, ByVal PI_MntYmd As String, ByVal PI_CanCommit As Boolean,
                                           ByRef PO_ErrMsg As String, ByRef PO_SaiWrnMsg As String) As Integer
        PO_ErrMsg = ""
        ' Without PI_CanCommit, the work runs in the caller's transaction and nothing is committed
        ' or rolled back here.
        If PI_CanCommit AndAlso m_Com01.BeginTrans() <> Com01Def.Com01Err.Success Then
            PO_ErrMsg = "トランザクションの開始に失敗しました。"
            Return C_ERROR
        End If
        Dim intRtn As Integer = InsertDenpyo(PI_UriHd, PI_MntYmd, PO_ErrMsg, PO_SaiWrnMsg)
        If PI_CanCommit Then
            ' Every step of InsertDenpyo is committed or rolled back together, based only on its
            ' return value.
            If intRtn = C_NORMAL Then m_Com01.Commit() Else m_Com01.RollBack()
        End If
        Return intRtn
    End Function

    Private Function InsertDenpyo(ByRef PI_UriHd As gtypUriHd, ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String, ByRef PO_SaiWrnMsg As String) As Integer
        Dim hou As FKDef.genmSaibanHou, intMin, intMax As Integer
        ' Called first, with the header's own DATA_NO and DEN_NO as arguments, so the numbers it
        ' sets are the ones the header and body inserts then write. A non-zero result stops before
        ' any insert.
        If FK01_GetSaiban(True, "5", PI_UriHd.DEN_YMD, hou, PI_UriHd.DATA_NO, PI_UriHd.DEN_NO, PO_ErrMsg, intMin, intMax) <> 0 Then Return C_ERROR
        ' The three date columns all get PI_MntYmd, taking precedence over the struct's fields.
        Dim dicHd As New Dictionary(Of String, Object) From {{"TRK_YMD", PI_MntYmd}, {"MNT_YMD", PI_MntYmd}, {"CHG_YMD", PI_MntYmd}}
        If InsertStruct(m_Com01, "D11_URI_HD", New Object() {PI_UriHd}, {""}, dicHd) <> Com01Def.Com01Err.Success Then
            PO_ErrMsg = "売上ヘッダの追加に失敗しました。"
            Return C_ERROR
        End If
        For Each bd As gtypUriBd In PI_UriHd.Bd
            Dim dicBd As New Dictionary(Of String, Object) From {{"KAISYA_CD", PI_UriHd.KAISYA_CD}, {"DATA_NO", PI_UriHd.DATA_NO}, {"CHG_YMD", PI_MntYmd}}
            ' The two sources are tried in order. A column such as KIHON_KIN starts with "KIHON_"
            ' and finds KihonLine.KIN; plain KIN does not, so it falls to the line's own KIN.
            ' dicBd forces each body row's KAISYA_CD and DATA_NO to the header's values.
            If InsertStruct(m_Com01, "D12_URI_BD", New Object() {bd.KihonLine, bd}, {"KIHON_", ""}, dicBd) <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "売上ボディの追加に失敗しました。"
                Return C_ERROR
            End If
        Next
        '回収予定 (都度締の掛売上だけ作り直す)
        Dim vals As Object() = {PI_UriHd.KAISYA_CD, PI_UriHd.DATA_NO, PI_UriHd.SEQSK_CD, PI_UriHd.KaisyuMstRec.KAISYU_CD, PI_UriHd.KaisyuMstRec.GYO_NO,
                                CInt(PI_UriHd.KaisyuMstRec.KAISYU_SYU_FL_1), PI_UriHd.SIME_YMD, PI_UriHd.GokeiKin_for_KaisyuYoteiData, PI_MntYmd, gstrInpMan}
        ' The DELETE always runs; AndAlso runs the INSERT only for ReMake. With DeleteOnly the
        ' slip ends up with no collection row.
        If m_Com01.RunSql("DELETE FROM R13_KAISYU_YOTEI WHERE KAISYA_CD = @p0 AND DATA_NO = @p1", 0, vals) <> Com01Def.Com01Err.Success _
            OrElse (PI_UriHd.AutoMake_KaisyuYoteiData = enmAutoMakeKaisyuYotei.ReMake AndAlso
                    m_Com01.RunSql("INSERT INTO R13_KAISYU_YOTEI (KAISYA_CD, DATA_NO, SEQSK_CD, KAISYU_CD, GYO_NO, KAISYU_SYU_FL, KAISYU_YMD, KAISYU_KIN, TRK_YMD, INPMAN) " &
                                   "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", 0, vals) <> Com01Def.Com01Err.Success) Then
            PO_ErrMsg = "回収予定データの作成に失敗しました。"
            Return C_ERROR
        End If
        '請求済みの警告
        Dim ds As New DataSet
        ' Dates are "yyyyMMdd" strings, so >= compares them as dates. SIME_YMD goes through
        ' Com06_99toDD before the comparison. A non-empty billing close date on or after that day
        ' means the slip falls in a period that was already billed.
        If m_Com01.ExecuteAdapter("SELECT SEIQ_SIM_YMD FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND TOKSK_CD = @p1 AND SEIQ_SIM_YMD <> '' AND SEIQ_SIM_YMD >= @p2",
                                  ds, "", PI_UriHd.KAISYA_CD, PI_UriHd.SEQSK_CD, Com06_99toDD(PI_UriHd.SIME_YMD)) = Com01Def.Com01Err.Success Then
            ' Messages add up across calls, separated by a line break, so one warning text can
            ' cover several slips.
            PO_SaiWrnMsg &= If(PO_SaiWrnMsg <> "", vbCrLf, "") & Com06.ToYMDFormat(CStr(ds.Tables(0).Rows(0)(0)), Com06.FORMAT_DATE_TYPE.SLASH_YMD) & "の請求締切済みです。" & vbCrLf &
                           "（売上伝票No＝" & PI_UriHd.DEN_NO & "　再度請求締切処理を行って下さい。）"
        End If
        Return C_NORMAL
    End Function

    ' 受注 PI_JDataNo から作った売上伝票 (ヘッダ・明細) の一覧。C_NORMAL / C_ERROR (PO_ErrMsg)
    Public Function GetDenpyoList_Jyu(ByVal PI_JDataNo As Integer, ByRef PO_List As List(Of gtypUriHd), ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        PO_List = New List(Of gtypUriHd)
        Dim ds As New DataSet
        ' DATA_NO order makes the list follow slip creation numbers. An empty result still goes on
        ' to an empty loop.
        If m_Com01.ExecuteAdapter("SELECT DATA_NO FROM D11_URI_HD WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1 ORDER BY DATA_NO", ds, "", gstrKaiCd, PI_JDataNo) < 0 Then
            PO_ErrMsg = "売上データの読み込みに失敗しました。"
            Return C_ERROR
        End If
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim hd As New gtypUriHd
            ' Each slip costs two more queries. Any non-zero result, including 15, ends with
            ' C_ERROR, and slips already added stay in PO_List.
            If GetOneDenpyo(CInt(dr(0)), 0, hd, PO_ErrMsg) <> 0 Then Return C_ERROR
            PO_List.Add(hd)
        Next
        Return C_NORMAL
    End Function

    ' 受注 PI_JDataNo から作った売上データ (回収予定も) と出荷データ (倉庫別商品の出庫も) を削除する。C_NORMAL / C_ERROR (PO_ErrMsg)
    Public Function Delete_SyukkaUri_Jyu(ByVal PI_KaiCd As String, ByVal PI_JDataNo As Integer, ByRef PO_ErrMsg As String) As Integer
        ' The sub-query reads the headers, so collection and body rows must be deleted before the
        ' headers. Likewise the stock rows must go before D08_SYUKKA, whose sub-query finds them.
        Dim strUri As String = "IN (SELECT DATA_NO FROM D11_URI_HD WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1)"
        For Each strSql As String In {"DELETE FROM R13_KAISYU_YOTEI WHERE KAISYA_CD = @p0 AND DATA_NO " & strUri,
                                      "DELETE FROM D12_URI_BD WHERE KAISYA_CD = @p0 AND DATA_NO " & strUri,
                                      "DELETE FROM D11_URI_HD WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1",
                                      "DELETE FROM R31_SOUKO_HIN WHERE KAISYA_CD = @p0 AND DENKU_CD = 'B10' AND DATA_NO IN (SELECT SYUKKA_DATA_NO FROM D08_SYUKKA WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1)",
                                      "DELETE FROM D08_SYUKKA WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1"}
            ' Stops at the first failure. There is no transaction here, so earlier deletes stay
            ' unless the caller rolls back its own transaction.
            If RunResult(m_Com01.RunSql(strSql, 0, PI_KaiCd, PI_JDataNo), "売上・出荷データ", PO_ErrMsg) <> C_NORMAL Then Return C_ERROR
        Next
        Return C_NORMAL
    End Function

    ' 更新系SQLの結果を C_NORMAL / C_ERROR にする
    Private Function RunResult(ByVal PI_Rtn As Com01Def.Com01Err, ByVal PI_TableJpn As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' A lock failure gets a different message from other failures; both return C_ERROR.
        If PI_Rtn = Com01Def.Com01Err.Success Then Return C_NORMAL
        PO_ErrMsg = If(PI_Rtn = Com01Def.Com01Err.LockErr, "他の端末または他の処理で処理中のため更新できません。", "更新に失敗しました。") & "(" & PI_TableJpn & ")"
        Return C_ERROR
    End Function

    ' 表 PI_Table に 1 行追加する。列の値は PI_Extra (列名→値)、無ければ PI_Objs(i) の同名 (PI_Prefix(i) を除いた名前) のフィールド
    Friend Shared Function InsertStruct(ByVal PI_Com01 As Com01, ByVal PI_Table As String, ByVal PI_Objs As Object(), ByVal PI_Prefix As String(),
                                        ByVal PI_Extra As Dictionary(Of String, Object)) As Com01Def.Com01Err
        Dim ds As New DataSet
        ' WHERE 1 = 0 returns no rows but gives the table's columns. That column list decides
        ' which values go into the INSERT.
        If PI_Com01.ExecuteAdapter("SELECT * FROM " & PI_Table & " WHERE 1 = 0", ds, "T") < 0 Then Return Com01Def.Com01Err.Err
        Dim lstCol As New List(Of String), lstVal As New List(Of Object)
        For Each col As DataColumn In ds.Tables(0).Columns
            ' Column names are upper-cased and GetField matches by exact name, so struct fields
            ' must be upper case to be found.
            Dim strNm As String = col.ColumnName.ToUpper()
            Dim v As Object = Nothing
            ' PI_Extra entries win over struct fields of the same name.
            If PI_Extra.ContainsKey(strNm) Then
                v = PI_Extra(strNm)
            Else
                For i As Integer = 0 To PI_Objs.Length - 1
                    ' Objects are tried in order, and the first whose prefix matches and has the
                    ' field supplies the value. The prefix "" matches every name.
                    Dim fi As Reflection.FieldInfo = If(strNm.StartsWith(PI_Prefix(i)), PI_Objs(i).GetType().GetField(strNm.Substring(PI_Prefix(i).Length)), Nothing)
                    If fi IsNot Nothing Then v = fi.GetValue(PI_Objs(i)) : Exit For
                Next
            End If
            ' Columns with no value, or whose field holds Nothing, are left out, so the database
            ' gives them their default.
            If v Is Nothing Then Continue For
            lstCol.Add(strNm)
            ' Enums are sent as Integer, not as the enum type.
            lstVal.Add(If(v.GetType().IsEnum, CInt(v), v))
        Next
        Dim lstPrm As New List(Of String)
        For i As Integer = 0 To lstCol.Count - 1
            ' Placeholders are numbered in column order, so @pN always matches lstVal(N).
            lstPrm.Add("@p" & i)
        Next
        Return PI_Com01.RunSql("INSERT INTO " & PI_Table & " (" & String.Join(", ", lstCol) & ") VALUES (" & String.Join(", ", lstPrm) & ")", 0, lstVal.ToArray())
    End Function

    ' 構造体の各フィールドに同名 (PI_Prefix 付き) の列の値を入れたものを返す
    Private Shared Function SetFields(ByVal PI_Dr As DataRow, ByVal PO_Obj As ValueType, ByVal PI_Prefix As String) As Object
        ' PO_Obj is a boxed struct, so SetValue changes that box; the caller must use the returned
        ' object.
        For Each col As DataColumn In PI_Dr.Table.Columns
            Dim strNm As String = col.ColumnName.ToUpper()
            Dim fi As Reflection.FieldInfo = If(strNm.StartsWith(PI_Prefix), PO_Obj.GetType().GetField(strNm.Substring(PI_Prefix.Length)), Nothing)
            If fi Is Nothing Then Continue For
            Dim v As Object = PI_Dr(col)
            ' Enum fields are built from the column's Integer value. Other fields are converted to
            ' the field's type with Convert.ChangeType.
            fi.SetValue(PO_Obj, If(fi.FieldType.IsEnum, [Enum].ToObject(fi.FieldType, CInt(v)), Convert.ChangeType(v, fi.FieldType)))
        Next
        Return PO_Obj
    End Function

End Class
