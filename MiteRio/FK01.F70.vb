Partial Public Module FK01

    Public gstrHIN_BNR1 As String = "商品分類１"      '運用設定 商品分類１の名称
    Public gstrHIN_BNR2 As String = "商品分類２"      '運用設定 商品分類２の名称

End Module
