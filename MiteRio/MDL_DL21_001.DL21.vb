''' <summary>
''' DL21 のモジュール変数 (part 001 の MDL_DL21_001 が使い、宣言の無いもの)。
''' </summary>
Partial Module MDL_DL21_001
    Public m_Joken As Joken             '画面の条件と印刷設定
    Public m_dtDenpyo As DataTable      '伝票一覧 (GetData_Denpyo)
    Public m_dtMeisai As DataTable      '印刷明細 (GetData_Meisai)
    Public m_dtPrintOn As DataTable     '発行する伝票 (m_dtDenpyo の選択行)
End Module
