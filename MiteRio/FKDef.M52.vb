' 商品マスタ (M52_HIN) の区分
Partial Public Class FKDef

    ' 販売原価計算法
    Public Enum genmGenkaHou As Integer
        HyojunGenka = 0
        IdouHeikin = 1
        SaisyuSiire = 2
    End Enum

    ' 棚卸評価法
    Public Enum genmTanaHou As Integer
        ''' <summary>
        ''' Here 1 is SaisyuSiire and 2 IdouHeikin, the reverse of genmGenkaHou.
        ''' </summary>
        HyojunGenka = 0
        SaisyuSiire = 1
        IdouHeikin = 2
        ZaikoTanka = 3
    End Enum

End Class
