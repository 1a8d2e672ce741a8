''' <summary>
''' 受注入力 (D06) の出荷処理が使う値: 出荷する受注の得意先と締日の情報、データクラス、売上計上の設定。
''' </summary>
Partial Public Module MDL_Main

    ''' <summary>
    ''' These are declared without New, so each stays Nothing until something assigns it.
    ''' </summary>
    Public g_clsUri As CLS_D11_Uri
    Public g_clsSyukka As CLS_D08_Syukka
    Public g_clsJyu As CLS_D06_Jyu
    Public g_clsTok As CLS_M32_Toksk
    Public g_clsKaisyu As CLS_M23_Kaisyu
    Public g_Toksk As CLS_M32_Toksk.gtypToksk               '受注の請求先
    Public g_SimeYmdChkArgs As FK01.gtypSimeYmdChkArgs      '請求先の締日チェック用引数
    ''' <summary>
    ''' This is a DataTable of tax rates per 課税区分; it is Nothing until filled.
    ''' </summary>
    Public g_Kazei As DataTable                             '課税区分ごとの税率 (FK14_ReadKazei)
    Public g_UriAraikaeFl_Rental As Boolean = True          'レンタルの売上を出荷時に計上する
    Public g_UriAraikaeFl_Hanbai As Boolean = True          '販売の売上を出荷時に計上する
    Public g_sHinSyuCd_Zei As String = ""                   '消費税行の品種コード (消費税の商品の品種)

End Module
