''' <summary>
''' マスタ検索の共通処理。
''' </summary>
Partial Public Module FK02

    ' 使用区分による検索条件
    Public Enum FK02Siyokbn
        SiyoAll = 0
        SiyoOn = 1
    End Enum

End Module
