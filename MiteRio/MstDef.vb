''' <summary>
''' マスタ共通の区分の定義。
''' </summary>
Public Class MstDef

    ' 使用区分による検索条件
    Public Enum defFindSiyoKbn As Integer
        ''' <summary>
        ''' Lookups such as GetOneToksk take this to say whether the usage flag filters results.
        ''' </summary>
        All = 0
        SiyoOn = 1
    End Enum

    ' 更新指示
    Public Enum defKousin As Integer
        None = 0
        Skip = 1
        Add = 2
        Upd = 3
        Del = 4
    End Enum

End Class
