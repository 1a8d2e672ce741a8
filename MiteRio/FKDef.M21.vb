' 補助分類の区分
Partial Public Class FKDef

    ' 配返区分 (M37_HAIHEN.HAIHEN_FL) 0:配達 1:返却。Haihen は配達の区分 (一覧の出力が使う)
    Public Enum genmHaihenFl As Integer
        Haitatu = 0
        Haihen = 0
        Henkyaku = 1
    End Enum

End Class
