''' <summary>
''' 業務共通の区分の定義。値はテーブルに保存される値。
''' </summary>
Public Class FKDef

    ' 得意先単価種類 (どの商品単価に掛率を掛けるか)
    Public Enum genmTokskTkaSyurui As Integer
        HyojunUri = 0
        UriTka1 = 1
        UriTka2 = 2
        UriTka3 = 3
        UriTka4 = 4
        UriGenTka = 5
    End Enum

    ' 金額端数区分 0:切捨 1:切上 2:四捨五入
    Public Enum genmKngHsuFl As Integer
        Kirisute = 0
        Kiriage = 1
        Sisyagonyu = 2
    End Enum

    ' 単品管理の検索条件
    Public Enum genmFindTapinFl As Integer
        All = -1
    End Enum

End Class
