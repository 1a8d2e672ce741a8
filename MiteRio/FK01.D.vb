' 商品分類３の名称 (D の FK01.M32.vb の gstrHIN_BNR1～3 が main に来るまでの最小限。１・２は FK01.F70.vb)
Partial Public Module FK01

    Public gstrHIN_BNR3 As String = "商品分類３"

End Module
