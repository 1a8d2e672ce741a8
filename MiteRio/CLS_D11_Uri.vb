''' <summary>
''' 売上データ (売上ヘッダ D11_URI_HD・売上ボディ D12_URI_BD) の構造と読み書き。
''' 日付は "yyyyMMdd"、締日の末日は "yyyyMM99"。基本料行は同じボディ行の KIHON_* 列に持つ。
''' </summary>
Public Class CLS_D11_Uri

    Private m_Com01 As Com01

    ' 更新指示
    Public Enum enmKouSiji As Integer
        Add = 1
    End Enum

    ' 回収予定データの自動作成
    Public Enum enmAutoMakeKaisyuYotei As Integer
        DeleteOnly = 0
        ReMake = 1
    End Enum

    ' 売上ヘッダ (と画面・出荷処理で持つ項目)
    Public Structure gtypUriHd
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
        Public Bd As List(Of gtypUriBd)

        Public Sub Initialize()
            DATA_NO = 0 : DEN_NO = 0 : JDATA_NO = 0 : KEIZOKU_FL = 0 : KEIZOKU_INIT_FL = 0 : CHECK_FL = 0 : DEN_FL = 0 : SEIQ_FL = 0
            TOKSK_KESSAN_FL = 0 : IMPORT_FL = 0 : CNTER = 0 : CNTER_Jyu = 0 : M32_CNTER = 0 : TAX_PROC_FL = 0 : GENKAKE_FL = 0 : KEIJO_FL = 0
            TENSO_FL = 0 : M32_KNG_HSU_FL = 0 : M32_TAX_HSU_FL = 0 : M32_SIME_TYPE = 0 : KousinSiji = 0 : AutoMake_KaisyuYoteiData = 0
            GokeiKin_for_KaisyuYoteiData = 0
            KAISYA_CD = "" : DEN_YMD = "" : START_YMD = "" : HENK_YMD = "" : SIME_YMD = "" : SIME_YMD_INIT = "" : SETL_YMD = "" : MON_SIMYMD = ""
            HAIT_YMD = "" : HAIT_TIME = "" : SEQSK_CD = "" : TOKSK_CD = "" : TOKSK_NM1 = "" : TOKSK_NM2 = "" : GENBA_CD = "" : GENBA_NM1 = ""
            GENBA_NM2 = "" : POST_NO = "" : ADR1 = "" : ADR2 = "" : TELNO = "" : GOTANTOU = "" : JYU_NO = "" : TOKSK_TNO = "" : TAN_CD = ""
            TAN_RM = "" : BUKA_CD = "" : JIGYOU_CD = "" : JIGYOU_RM = "" : KENMEI = "" : TEKI_CD = "" : TEKI_NM = "" : MEMO = ""
            ARAI_KESSAN_SETL_YMD = "" : KESSAN_SETL_YMD = "" : TRK_YMD = "" : MNT_YMD = "" : CHG_YMD = "" : INPMAN = "" : JyuStartYmd = ""
            Bd = New List(Of gtypUriBd)
        End Sub

        ' 明細リストごと複写する
        Public Function Clone() As gtypUriHd
            Dim c As gtypUriHd = Me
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

End Class
