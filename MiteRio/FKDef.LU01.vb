Partial Public Class FKDef

    ' 税込金額の算出方法 (Den: 伝票の一括税を配分 Gyou: 行ごとの税)
    Public Enum genmZeiSansyutu As Integer
        Den = 0
        Gyou = 1
    End Enum

End Class
