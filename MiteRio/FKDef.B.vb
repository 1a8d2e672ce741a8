''' <summary>
''' 売上・出荷・採番・消費税の区分 (テーブルに保存される値)。
''' </summary>
Partial Public Class FKDef

    ' 消費税処理区分 0:請求時外税 1:伝票外税 2:伝票内税 3:伝票明細外税 4:行外税 5:稼動明細外税
    Public Enum genmTaxProcFl As Integer
        SeiqSoto = 0
        DenSoto = 1
        DenUti = 2
        DenMeisaiSoto = 3
        GyoSoto = 4
        KadoMeisaiSoto = 5
        Nasi = 9
    End Enum

    ' 消費税端数区分 0:切捨 1:切上 2:四捨五入
    Public Enum genmTaxHsuFl As Integer
        Kirisute = 0
        Kiriage = 1
        Sisyagonyu = 2
    End Enum

    ' 現金掛区分
    Public Enum genmGenKakeFl As Integer
        Kake = 1
        Cash = 2
    End Enum

    ' 締区分 (0:月締 2:都度締)
    Public Enum genmSimeType As Integer
        Tuki = 0
        Tudo = 2
    End Enum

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
