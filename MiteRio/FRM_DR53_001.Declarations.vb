Option Explicit On

Imports MiteRio.FKDef

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

#Region "定数定義"
    ''' <summary>
    ''' 画面モード
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode
        ''' <summary>
        ''' InitErr is 0, the default of any enum variable, so a mode that has never been assigned
        ''' reads as the init-error state. Renumbering these values changes that default.
        ''' </summary>
        InitErr = 0
        KeyInp = 1
        RirekiDsp = 2
        QuickDsp = 3
    End Enum

    ''' <summary>
    ''' バックグラウンド起動結果
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum bgKickResult
        ''' <summary>
        ''' Ok is 0, the default value, so a result variable that is never assigned reads as success
        ''' rather than failure.
        ''' </summary>
        Ok = 0
        Err = 1
    End Enum

    ''' <summary>
    ''' バックグラウンド起動種別
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum bgKickType
        ''' <summary>
        ''' Empty is the only member and is 0, the default. Initialize sets it, so every kick record
        ''' starts as Empty until a real kind is added and assigned.
        ''' </summary>
        Empty = 0
    End Enum

    ''' <summary>
    ''' spdMeisaiの列位置を定めるEnum
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum fldId
        ''' <summary>
        ''' Each member's implicit value is its column index in spdMeisai, counting from 0 in
        ''' declaration order. Inserting, removing or reordering a member shifts the index of every
        ''' later column.
        ''' </summary>
        HIN_CD = 0
        HIN_NM1
        KIKAKU
        SIRSK_RM
        JYU_NO
        JYU_LINE_NO
        LEASE_END_YMD
        LEASE_END_AKA_FL
        SUR
        BIKOU
        ''' <summary>
        ''' Each _Btn member sits directly before the _SUR column it is paired with. SEIBI_SUMI_SUR
        ''' breaks the pattern by sitting between ZENSON_SUR and SEIBI_Btn. Moving one member of a
        ''' pair breaks the adjacency for all later pairs.
        ''' </summary>
        MESSON_Btn
        MESSON_SUR
        ZENSON_Btn
        ZENSON_SUR
        SEIBI_SUMI_SUR
        SEIBI_Btn
        SEIBI_SUR
        SYANAI_SEIBI_1_Btn
        SYANAI_SEIBI_1_SUR
        SYANAI_SEIBI_2_Btn
        SYANAI_SEIBI_2_SUR
        SYANAI_SEIBI_3_Btn
        ''' <summary>
        ''' This last visible column is 22, so Count_Dsp follows as 23. SpdHideFldLstIdx is fixed at
        ''' 23, and Count_All follows it as 24. If a visible column is added, Count_Dsp becomes 24,
        ''' equal to Count_All, while SpdHideFldLstIdx stays at 23. The fixed value has to be raised
        ''' along with the column list.
        ''' </summary>
        SYANAI_SEIBI_3_SUR

        ''' <summary>「画面上で非表示となっている項目（フィールド）」を除く画面表示項目数と同じ値</summary>
        Count_Dsp
        ''' <summary>「画面上で非表示としている項目（フィールド）」を Structure:typBd で管理するための配列 lstSpdHideFldのINDEX番号</summary>
        SpdHideFldLstIdx = 23
        ''' <summary>Structure:typBd の全項目数</summary>
        Count_All

        ' 001.4 (SetSpdInfo ほか) で使う名前 (同じ値の別名。2 の Kikaku は KIKAKU と同じ名前)
        DenpyoKbn = 0 : Seihokbn_Naiyo = 1 : HonsyaHinban = 3 : HIKAZU = 4 : Hinmei = 5 : HIYMD = 6
        MakerHinban = 7 : MakerMei = 8 : SiireTK = 9 : Sire_HKSS_Kikaku = 10 : SiireHinban = 11 : Rev = 12
        Sire_HKSS_Kikaku_RevNo = 13 : EGW = 14 : EGW_Kikaku = 15 : EGW_RevNo = 16 : MSDS_Kikaku = 17 : MSDS_RevNo = 18
        HAS_Kikaku = 19 : HAS_RevNo = 20 : DS_Kikaku = 21 : DS_RevNo = 22
        CanVisibleFldCnt = 23 : FLGFLD = 23 : MaxCnt = 24
    End Enum
#End Region

#Region "デリゲート定義"
    ''' <summary>バックグラウンド起動後イベント用デリゲート</summary>
    Public Delegate Sub AfterBgwKickEventHandler(ByRef sender As Object)
#End Region

#Region "メンバー定数定義"

    ''' <summary>整備品データ構造体</summary>
    Public Structure typBd_Seibi
        ''' <summary>検収データ番号 KENSYU_DATA_NO</summary>
        Dim KENSYU_DATA_NO As Integer
        ''' <summary>検収明細SEQ KENSYU_MEI_SEQ</summary>
        Dim KENSYU_MEI_SEQ As Integer
        ''' <summary>検収行番号 KENSYU_LINE_NO</summary>
        Dim KENSYU_LINE_NO As Integer
        ''' <summary>品名コード HIN_CD</summary>
        Dim HIN_CD As String
        ''' <summary>品名 HIN_NM</summary>
        Dim HIN_NM As String
        ''' <summary>数量 SUR</summary>
        Dim SUR As Decimal
        ''' <summary>単位名 TANI_NM</summary>
        Dim TANI_NM As String
        ''' <summary>単価 TANKA</summary>
        Dim TANKA As Decimal
        ''' <summary>原単価 GENTANKA</summary>
        Dim GENTANKA As Decimal
        ''' <summary>備考 BIKOU</summary>
        Dim BIKOU As String
        ''' <summary>仕入先コード SIRSK_CD</summary>
        Dim SIRSK_CD As String
        ''' <summary>登録年月日 TRK_YMD</summary>
        Dim TRK_YMD As String
        ''' <summary>更新年月日 MNT_YMD</summary>
        Dim MNT_YMD As String
        ''' <summary>変更年月日 CHG_YMD</summary>
        Dim CHG_YMD As String
        ''' <summary>入力担当者コード INPMAN</summary>
        Dim INPMAN As String
        ''' <summary>カウンター CNTER</summary>
        Dim CNTER As Integer
        ''' <summary>仕入先略称 SIRSK_RM</summary>
        Dim SIRSK_RM As String
        ''' <summary>行位置</summary>
        Dim nRowPos As Integer
        ''' <summary>列位置</summary>
        Dim nColPos As Integer

        ''' <summary>
        ''' A new structure leaves its strings as Nothing, and this resets them to "". Being a value
        ''' type, an element read from a List is a copy, so calling Initialize on it leaves the
        ''' list's own item unchanged.
        ''' </summary>
        Public Sub Initialize()
            KENSYU_DATA_NO = 0
            KENSYU_MEI_SEQ = 0
            KENSYU_LINE_NO = 0
            HIN_CD = ""
            HIN_NM = ""
            SUR = 0
            TANI_NM = ""
            TANKA = 0
            GENTANKA = 0
            BIKOU = ""
            SIRSK_CD = ""
            TRK_YMD = ""
            MNT_YMD = ""
            CHG_YMD = ""
            INPMAN = ""
            CNTER = 0
            SIRSK_RM = ""
            ' Zero is also the first row and column index in the spread. A reset entry therefore
            ' points at cell 0,0 and cannot be told apart from a real position there.
            nRowPos = 0
            nColPos = 0
        End Sub
    End Structure

    ''' <summary>バックグラウンド起動情報構造体</summary>
    Private Structure typBgKickInfo
        ''' <summary>起動種別</summary>
        Dim TaskType As bgKickType
        ''' <summary>対象プログラムID</summary>
        Dim TagerPdId As String
        ''' <summary>実行ファイルフルパス</summary>
        Dim ExeFullPath As String
        ''' <summary>実行コマンドライン</summary>
        Dim ExeCmdLine As String
        ''' <summary>登録成否</summary>
        Dim IsEntryOk As Boolean
        ''' <summary>起動成否</summary>
        Dim IsKickOk As Boolean
        ''' <summary>エラーメッセージ</summary>
        Dim ErrMsg As String

        ''' <summary>
        ''' Resets every field, including the strings, which would otherwise be Nothing.
        ''' </summary>
        Public Sub Initialize()
            TaskType = bgKickType.Empty
            TagerPdId = ""
            ExeFullPath = ""
            ExeCmdLine = ""
            ' Both flags start False, so a record that was never registered or launched reads as
            ' failed, not succeeded.
            IsEntryOk = False
            IsKickOk = False
            ErrMsg = ""
        End Sub
    End Structure

    ''' <summary>画面データ行毎用データ構造体</summary>
    Private Structure typBd
        ''' <summary>検収データ番号 KENSYU_DATA_NO</summary>
        Dim KENSYU_DATA_NO As Integer
        ''' <summary>検収明細SEQ KENSYU_MEI_SEQ</summary>
        Dim KENSYU_MEI_SEQ As Integer
        ''' <summary>受領データ番号 JDATA_NO</summary>
        Dim JDATA_NO As Integer
        ''' <summary>受領明細SEQ JMEI_SEQ</summary>
        Dim JMEI_SEQ As Integer

        ''' <summary>品名コード HIN_CD</summary>
        Dim HIN_CD As String
        ''' <summary>品名１ HIN_NM</summary>
        Dim HIN_NM As String
        ''' <summary>規格 KIKAKU </summary>
        Dim KIKAKU As String
        ''' <summary>仕入先コード SIRSK_CD</summary>
        Dim SIRSK_CD As String
        ''' <summary>仕入先略称 SIRSK_RM</summary>
        Dim SIRSK_RM As String
        ''' <summary>数量 SUR</summary>
        Dim SUR As Decimal
        ''' <summary>整備済数量 SEIBI_SUMI_SUR</summary>
        Dim SEIBI_SUMI_SUR As Decimal
        ''' <summary>リース終了予定日 LEASE_END_YMD</summary>
        Dim LEASE_END_YMD As String
        ''' <summary>備考 BIKOU</summary>
        Dim BIKOU As String
        ''' <summary>メッソン数量 MESSON_SUR</summary>
        Dim MESSON_SUR As Decimal
        ''' <summary>メッソン品名コード MESSON_HIN_CD</summary>
        Dim MESSON_HIN_CD As String
        ''' <summary>メッソン品名１ MESSON_HIN_NM</summary>
        Dim MESSON_HIN_NM As String
        ''' <summary>メッソン単価 MESSON_TANKA</summary>
        Dim MESSON_TANKA As Decimal
        ''' <summary>メッソン原単価 MESSON_GENTANKA</summary>
        Dim MESSON_GENTANKA As Decimal
        ''' <summary>メッソン備考 MESSON_BIKOU</summary>
        Dim MESSON_BIKOU As String
        ''' <summary>メッソン仕入先コード MESSON_SIRSK_CD</summary>
        Dim MESSON_SIRSK_CD As String
        ''' <summary>メッソン仕入先名 MESSON_SIRSK_RM</summary>
        Dim MESSON_SIRSK_RM As String
        ''' <summary>前回メッソン数量 ZENSON_SUR</summary>
        Dim ZENSON_SUR As Decimal
        ''' <summary>前回メッソン品名コード ZENSON_HIN_CD</summary>
        Dim ZENSON_HIN_CD As String
        ''' <summary>前回メッソン品名１ ZENSON_HIN_NM</summary>
        Dim ZENSON_HIN_NM As String
        ''' <summary>前回メッソン単価 ZENSON_TANKA</summary>
        Dim ZENSON_TANKA As Decimal
        ''' <summary>前回メッソン原単価 ZENSON_GENTANKA</summary>
        Dim ZENSON_GENTANKA As Decimal
        ''' <summary>前回メッソン備考 ZENSON_BIKOU</summary>
        Dim ZENSON_BIKOU As String
        ''' <summary>前回メッソン仕入先コード ZENSON_SIRSK_CD</summary>
        Dim ZENSON_SIRSK_CD As String
        ''' <summary>前回メッソン仕入先名 ZENSON_SIRSK_RM</summary>
        Dim ZENSON_SIRSK_RM As String
        ''' <summary>社内整備品１数量 SYANAI_SEIBI_1_SUR</summary>
        Dim SYANAI_SEIBI_1_SUR As Decimal
        ''' <summary>社内整備品１備考 SYANAI_SEIBI_1_BIKOU</summary>
        Dim SYANAI_SEIBI_1_BIKOU As String
        ''' <summary>社内整備品２数量 SYANAI_SEIBI_2_SUR</summary>
        Dim SYANAI_SEIBI_2_SUR As Decimal
        ''' <summary>社内整備品２備考 SYANAI_SEIBI_2_BIKOU</summary>
        Dim SYANAI_SEIBI_2_BIKOU As String
        ''' <summary>社内整備品３数量 SYANAI_SEIBI_3_SUR</summary>
        Dim SYANAI_SEIBI_3_SUR As Decimal
        ''' <summary>社内整備品３備考 SYANAI_SEIBI_3_BIKOU</summary>
        Dim SYANAI_SEIBI_3_BIKOU As String

        ''' <summary>RM朱色(1=朱色で表示) LEASE_END_AKA_FL</summary>
        ''' <remarks>2017/01/05 空文字表示対応</remarks>
        Dim LEASE_END_AKA_FL As Integer

        ''' <summary>品名マスタからコピーしたメンテナンス対象品区分 Hin_SEIBI_BNR_CD</summary>
        Dim Hin_SEIBI_BNR_CD As String
        ''' <summary>品名マスタからコピーしたメンテナンス対象品区分名 Hin_SEIBI_BNR_NM</summary>
        Dim Hin_SEIBI_BNR_NM As String
        ''' <summary>画面上の整備品前回ガード項目用。SpreadにBndしない</summary>
        Dim SumSeibiSur As Decimal
        ''' <summary>画面上の整備品情報</summary>
        Dim Bd_Seibi As List(Of typBd_Seibi)

        ''' <summary>
        ''' Unlike the numeric data numbers above, these are held as strings, so no numeric range
        ''' applies to them.
        ''' </summary>
        Dim JYU_NO As String      '--▼20170202
        Dim JYU_LINE_NO As String    '--▲20170202
    End Structure

    ''' <summary>画面項目ヘッダー行用データ構造体</summary>
    Private Structure typHd
        ''' <summary>会社コード KAISYA_CD</summary>
        Dim KAISYA_CD As String
        ''' <summary>検収データ番号 KENSYU_DATA_NO</summary>
        Dim KENSYU_DATA_NO As Integer
        ''' <summary>作業日報No KENSYU_NO</summary>
        Dim KENSYU_NO As String
        ''' <summary>得意先コード TOKSK_CD</summary>
        Dim TOKSK_CD As String
        ''' <summary>得意先略称 TOKSK_NM1</summary>
        Dim TOKSK_NM1 As String
        ''' <summary>得意先副略称 TOKSK_NM2</summary>
        Dim TOKSK_NM2 As String
        ''' <summary>月締区分 SIME_TYPE</summary>
        Dim SIME_TYPE As genmSimeType
        ''' <summary>現場コード GENBA_CD</summary>
        Dim GENBA_CD As String
        ''' <summary>現場名1 GENBA_NM1</summary>
        Dim GENBA_NM1 As String
        ''' <summary>現場名2 GENBA_NM2</summary>
        Dim GENBA_NM2 As String
        ''' <summary>倉庫コード SOUKO_CD</summary>
        Dim SOUKO_CD As String
        ''' <summary>倉庫略称 SOUKO_RM</summary>
        Dim SOUKO_RM As String
        ''' <summary>返却日 HENK_YMD</summary>
        Dim HENK_YMD As String
        ''' <summary>検収日 KENSYU_YMD</summary>
        Dim KENSYU_YMD As String
        ''' <summary>リース終了予定日 LEASE_END_YMD</summary>
        Dim LEASE_END_YMD As String
        ''' <summary>担当者コード TAN_CD</summary>
        Dim TAN_CD As String
        ''' <summary>担当者名 TAN_RM</summary>
        Dim TAN_RM As String
        ''' <summary>部課コード BUKA_CD</summary>
        Dim BUKA_CD As String
        ''' <summary>事業所コード JIGYOU_CD</summary>
        Dim JIGYOU_CD As String
        ''' <summary>事業所名 JIGYOU_RM</summary>
        Dim JIGYOU_RM As String
        ''' <summary>販売品目コード1 HANBAI_1_HIN_CD</summary>
        Dim HANBAI_1_HIN_CD As String
        ''' <summary>販売品目名1 HANBAI_1_HIN_NM1</summary>
        Dim HANBAI_1_HIN_NM1 As String
        ''' <summary>販売数量1 HANBAI_1_SUR</summary>
        Dim HANBAI_1_SUR As Decimal
        ''' <summary>販売単価1 HANBAI_1_TANKA</summary>
        Dim HANBAI_1_TANKA As Decimal
        ''' <summary>販売原単価1 HANBAI_1_GENTANKA</summary>
        Dim HANBAI_1_GENTANKA As Decimal
        ''' <summary>販売仕入先コード1 HANBAI_1_SIRSK_CD</summary>
        Dim HANBAI_1_SIRSK_CD As String
        ''' <summary>販売仕入先名1 HANBAI_1_SIRSK_RM</summary>
        Dim HANBAI_1_SIRSK_RM As String
        ''' <summary>販売備考1 HANBAI_1_BIKOU</summary>
        Dim HANBAI_1_BIKOU As String
        ''' <summary>販売品目コード2 HANBAI_2_HIN_CD</summary>
        Dim HANBAI_2_HIN_CD As String
        ''' <summary>販売品目名2 HANBAI_2_HIN_NM1</summary>
        Dim HANBAI_2_HIN_NM1 As String
        ''' <summary>販売数量2 HANBAI_2_SUR</summary>
        Dim HANBAI_2_SUR As Decimal
        ''' <summary>販売単価2 HANBAI_2_TANKA</summary>
        Dim HANBAI_2_TANKA As Decimal
        ''' <summary>販売原単価2 HANBAI_2_GENTANKA</summary>
        Dim HANBAI_2_GENTANKA As Decimal
        ''' <summary>販売仕入先コード2 HANBAI_2_SIRSK_CD</summary>
        Dim HANBAI_2_SIRSK_CD As String
        ''' <summary>販売仕入先名2 HANBAI_2_SIRSK_RM</summary>
        Dim HANBAI_2_SIRSK_RM As String
        ''' <summary>販売備考2 HANBAI_2_BIKOU</summary>
        Dim HANBAI_2_BIKOU As String
        ''' <summary>販売品目コード3 HANBAI_3_HIN_CD</summary>
        Dim HANBAI_3_HIN_CD As String
        ''' <summary>販売品目名3 HANBAI_3_HIN_NM1</summary>
        Dim HANBAI_3_HIN_NM1 As String
        ''' <summary>販売数量3 HANBAI_3_SUR</summary>
        Dim HANBAI_3_SUR As Decimal
        ''' <summary>販売単価3 HANBAI_3_TANKA</summary>
        Dim HANBAI_3_TANKA As Decimal
        ''' <summary>販売原単価3 HANBAI_3_GENTANKA</summary>
        Dim HANBAI_3_GENTANKA As Decimal
        ''' <summary>販売仕入先コード3 HANBAI_3_SIRSK_CD</summary>
        Dim HANBAI_3_SIRSK_CD As String
        ''' <summary>販売仕入先名3 HANBAI_3_SIRSK_RM</summary>
        Dim HANBAI_3_SIRSK_RM As String
        ''' <summary>販売備考3 HANBAI_3_BIKOU</summary>
        Dim HANBAI_3_BIKOU As String
        ''' <summary>メモ MEMO</summary>
        Dim MEMO As String
        ''' <summary>伝票発行済フラグ DENHA_FL</summary>
        Dim DENHA_FL As Integer
        ''' <summary>検収ログ区分 LOG_FL</summary>
        Dim LOG_FL As genmLogKbn
        ''' <summary>最終更新プログラムID MNT_PG_ID</summary>
        Dim MNT_PG_ID As String
        ''' <summary>最終更新パソコン名 MNT_PC_NM</summary>
        Dim MNT_PC_NM As String
        ''' <summary>更新年月日 MNT_YMD </summary>
        Dim MNT_YMD As String
        ''' <summary>入力担当者コード INPMAN</summary>
        Dim INPMAN As String
        ''' <summary>入力担当者名 INPMAN_RM</summary>
        Dim INPMAN_RM As String
        ''' <summary>カウンター CNTER</summary>
        Dim CNTER As Integer

        ''' <summary>画面項目明細行用データ構造体を配列管理</summary>
        Dim Bd As List(Of typBd)
    End Structure

    ''' <summary>
    ''' 整備品のコントロールブレーク時にスレッドリセットするための対象品Cd(検収データ毎に異なっていればリセットされる)の保存域
    ''' </summary>
    Private Structure typSpdHideFld   'MOD 2014/11/21
        ''' <summary>検収ヘッダ内で最初に現れる明細SEQ No が必ず設定されている</summary>
        Dim KENSYU_MEI_SEQ As Integer
        ''' <summary>受領データ番号 JDATA_NO</summary>
        Dim JDATA_NO As Integer
        ''' <summary>受領明細SEQ JMEI_SEQ</summary>
        Dim JMEI_SEQ As Integer
        ''' <summary>得意先仕入先SEQを修得する引数</summary>
        Dim SIRSK_CD As String
        ''' <summary>メッソンの品名コード(単独設定)</summary>
        Dim MESSON_HIN_CD As String

        '---単独設定---'
        ''' <summary>メッソン品名１ MESSON_HIN_NM</summary>
        Dim MESSON_HIN_NM As String
        ''' <summary>メッソン単価 MESSON_TANKA</summary>
        Dim MESSON_TANKA As Decimal
        ''' <summary>メッソン原単価 MESSON_GENTANKA</summary>
        Dim MESSON_GENTANKA As Decimal
        ''' <summary>メッソン備考 MESSON_BIKOU</summary>
        Dim MESSON_BIKOU As String
        ''' <summary>メッソン仕入先コード MESSON_SIRSK_CD</summary>
        Dim MESSON_SIRSK_CD As String
        ''' <summary>メッソン仕入先名 MESSON_SIRSK_RM</summary>
        Dim MESSON_SIRSK_RM As String
        ''' <summary>前回メッソンの品名コード(単独設定)</summary>
        Dim ZENSON_HIN_CD As String
        ''' <summary>前回メッソン品名１ ZENSON_HIN_NM</summary>
        Dim ZENSON_HIN_NM As String
        ''' <summary>前回メッソン単価 ZENSON_TANKA</summary>
        Dim ZENSON_TANKA As Decimal
        ''' <summary>前回メッソン原単価 ZENSON_GENTANKA</summary>
        Dim ZENSON_GENTANKA As Decimal
        ''' <summary>前回メッソン備考 ZENSON_BIKOU</summary>
        Dim ZENSON_BIKOU As String
        ''' <summary>前回メッソン仕入先コード ZENSON_SIRSK_CD</summary>
        Dim ZENSON_SIRSK_CD As String
        ''' <summary>前回メッソン仕入先名 ZENSON_SIRSK_RM</summary>
        Dim ZENSON_SIRSK_RM As String
        ''' <summary>整備済数量の算出用 Spread非表示項目</summary>
        Dim lstSeibi As List(Of typBd_Seibi)
        ''' <summary>社内整備品１備考 SYANAI_SEIBI_1_BIKOU</summary>
        Dim SYANAI_SEIBI_1_BIKOU As String
        ''' <summary>社内整備品２備考 SYANAI_SEIBI_2_BIKOU</summary>
        Dim SYANAI_SEIBI_2_BIKOU As String
        ''' <summary>社内整備品３備考 SYANAI_SEIBI_3_BIKOU</summary>
        Dim SYANAI_SEIBI_3_BIKOU As String

        '<--- V2.3 2017/08/23 STEP2 480 --->
        ''' <summary>品名マスタからコピーした在庫要否区分 Hin_ZAIKO_YOUHI</summary>
        Dim Hin_ZAIKO_YOUHI As genmZaikoYouhi
        ''' <summary>品名マスタからコピーしたメンテナンス対象品区分 Hin_SEIBI_BNR_CD</summary>
        Dim Hin_SEIBI_BNR_CD As String
        ''' <summary>品名マスタからコピーしたメンテナンス対象品区分名 Hin_SEIBI_BNR_NM</summary>
        Dim Hin_SEIBI_BNR_NM As String
        '<--- V2.3 2017/08/23 STEP2 480 --->

        Public Sub Initialize()
            KENSYU_MEI_SEQ = 0
            SIRSK_CD = ""
            MESSON_HIN_CD = ""

            MESSON_HIN_NM = ""

            MESSON_TANKA = 0
            MESSON_GENTANKA = 0

            MESSON_BIKOU = ""
            MESSON_SIRSK_CD = ""
            MESSON_SIRSK_RM = ""

            ZENSON_HIN_CD = ""
            ZENSON_HIN_NM = ""

            ZENSON_TANKA = 0
            ZENSON_GENTANKA = 0

            ZENSON_BIKOU = ""
            ZENSON_SIRSK_CD = ""
            ZENSON_SIRSK_RM = ""

            ' Copying this structure copies only the reference to the list, so two copies would
            ' share one list. A fresh list here gives the reset value a list of its own, and
            ' changes to it do not reach earlier copies.
            lstSeibi = New List(Of typBd_Seibi)
            lstSeibi.Clear()

            SYANAI_SEIBI_1_BIKOU = ""
            SYANAI_SEIBI_2_BIKOU = ""
            SYANAI_SEIBI_3_BIKOU = ""

            '<--- V2.3 2017/08/23 STEP2 480 --->
            Hin_ZAIKO_YOUHI = genmZaikoYouhi.Need
            Hin_SEIBI_BNR_CD = ""
            Hin_SEIBI_BNR_NM = ""
            '<--- V2.3 2017/08/23 STEP2 480 --->
        End Sub
    End Structure
#End Region


End Class
