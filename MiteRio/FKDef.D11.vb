''' <summary>
''' 売上・出荷・採番・消費税の区分 (テーブルに保存される値)。
''' </summary>
Partial Public Class FKDef

    ' 転送(転記)フラグ
    Public Enum genmTensoFl As Integer
        Mi = 0
        Sumi = 1
    End Enum

    ' 計上フラグ
    Public Enum genmKeijoFl As Integer
        Sumi = 1
    End Enum

    ' 品種分類 (101 以上がレンタル)
    Public Enum genmHinSyuBnr As Integer
        Rent_Ikkatu = 101
        Rent_HigimeIkkatu = 102
        Rent_Higime = 111
        Rent_TukigimeHiwariNew = 121
        Rent_TukigimeOnly = 141
    End Enum

    ' 行種別フラグ (0:明細行 1:基本料行)
    Public Enum genmGyoSyuFl As Integer
        KihonLine = 1
    End Enum

    ' 出荷フラグ (1:出荷済)
    Public Enum genmSyukkaFl As Integer
        All = 1
    End Enum

    ' 遊休期間有効区分
    Public Enum genmIdleValidKbn As Integer
        Mukou = 0
        Yukou = 1
    End Enum

    ' 採番方法 (0:自動 1:入力)
    Public Enum genmSaibanHou As Integer
        Nyuryoku = 1
    End Enum

End Class
