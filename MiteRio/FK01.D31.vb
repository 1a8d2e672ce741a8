Partial Public Module FK01

    ''' <summary>
    ''' Both fields keep these initial values until other code assigns them.
    ''' </summary>
    Public gunyINP_TAN_KBN As FKDef.genmInpTanKbn = FKDef.genmInpTanKbn.Login     '運用設定 伝票の担当者の初期値
    Public gunyUSE_SOUKO As FKDef.genmKyokaKbn = FKDef.genmKyokaKbn.Nasi          '運用設定 倉庫を使う

End Module
