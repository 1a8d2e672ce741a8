''' <summary>
''' 得意先マスタ (M32_TOKSK) の区分。値はテーブルに保存される値。
''' </summary>
Partial Public Class FKDef

    ' 締切形式 0:月締 2:都度請求
    Public Enum genmSimeType As Integer
        Tuki = 0
        Tudo = 2
    End Enum

    ' 税処理区分 (得意先は 0/4/9、伝票はその他も)
    Public Enum genmTaxProcFl As Integer
        SeiqSoto = 0
        DenSoto = 1
        DenUti = 2
        DenMeisaiSoto = 3
        GyoSoto = 4
        KadoMeisaiSoto = 5
        Nasi = 9
    End Enum

    ' 税端数区分 0:切捨 1:切上 2:四捨五入
    Public Enum genmTaxHsuFl As Integer
        Kirisute = 0
        Kiriage = 1
        Sisyagonyu = 2
    End Enum

    ' 現掛区分 1:掛売上 2:現金売上
    Public Enum genmGenKakeFl As Integer
        Kake = 1
        Cash = 2
    End Enum

    ' 請求書種類 0:不要 1:標準
    Public Enum genmSekPrnFl As Integer
        Fuyo = 0
        Hyojun = 1
    End Enum

    ' 納品書・納品請求書・引取書・検収報告書の種類 0:不要 1:標準
    Public Enum genmNhnPrnFl As Integer
        Fuyo = 0
        Hyojun = 1
    End Enum
    Public Enum genmNhnSeqPrnFl As Integer
        Fuyo = 0
        Hyojun = 1
    End Enum
    Public Enum genmHikitoriPrnFl As Integer
        Fuyo = 0
        Hyojun = 1
    End Enum
    Public Enum genmKensyuPrnFl As Integer
        Fuyo = 0
        Hyojun = 1
    End Enum

    ' 得意先種別 0:通常 1:自社
    Public Enum genmTokskSyubetu As Integer
        Normal = 0
        Jisya = 1
    End Enum

    ' 手数料負担区分 0:当方 1:先方
    Public Enum genmTesuuryoFl As Integer
        Touhou = 0
        Senpou = 1
    End Enum

    ' 引落口座種別 1:普通 2:当座
    Public Enum genmKozaSyu As Integer
        Futuu = 1
        Touza = 2
    End Enum

    ' 保証請求区分 0:出庫時 1:入庫時
    Public Enum genmHosyoSeqFl As Integer
        inValid = -1
        Syu = 0
        Nyu = 1
    End Enum

    ' 使用区分 0:使用しない 1:使用する 2:売上停止
    Public Enum genmSiyoKbn As Integer
        SiyoOff = 0
        SiyoOn = 1
        UriTeisi = 2
    End Enum

    ' 請求先として使用 0:使用しない(子) 1:使用する(親)
    Public Enum genmOyaFl As Integer
        Ko = 0
        Oya = 1
    End Enum

    ' 会計ソフト
    Public Enum genmKaikeiSoft As Integer
        Nasi = 0
        Yayoi = 1
        Bugyo_i = 2
        Daijin = 3
    End Enum

    ' 回収種別
    Public Enum genmKaisyuSyuFl As Integer
        Genkin = 0
        Furikomi = 1
        Tegata = 2
        Koufuri = 3
        Sousai = 4
    End Enum

    ' 役割 (他事業所のデータを扱えるか)
    Public Enum genmYaku As Integer
        JigyouOnly = 0
        OtherJigyoOK = 1
    End Enum

    ' 得意先の税計算の初期値 0:請求時 1:行毎外税 2:なし
    Public Enum genmZeiKeisan As Integer
        Seiq = 0
        GyoSoto = 1
        Nasi = 2
    End Enum

End Class
