' 画面間で受け渡す値
Partial Public Module MDL_Main

    Public g_sMemo As String = ""               '検収更新履歴照会: 表示中の版のメモ (メモ画面 FRM_DR53_002 が表示)
    Public g_SeibiHin As FK02.gtypHin_Rec       '検収更新履歴照会: 整備品 (FK01.gstrSEIBI_HIN_CD の商品)

End Module
