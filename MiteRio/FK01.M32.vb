''' <summary>
''' 得意先登録 (M32)・得意先マスタインポート (F01)・商品登録 (M52) が読む運用設定・画面色。
''' </summary>
Partial Public Module FK01

    Public gstrInpYaku As FKDef.genmYaku = FKDef.genmYaku.JigyouOnly             '入力者の役割 (他事業所のデータを扱えるか)
    Public gunyKAIKEI_SOFT As FKDef.genmKaikeiSoft = FKDef.genmKaikeiSoft.Nasi   '会計ソフト
    Public gunyZEI_KEISAN_TOKSK As FKDef.genmZeiKeisan = FKDef.genmZeiKeisan.Seiq  '得意先の税計算の初期値
    Public gunyHOSYO_SEQ_KBN_INI As FKDef.genmHosyoSeqFl = FKDef.genmHosyoSeqFl.Syu  '保証請求区分の初期値

    ' FB 振替依頼 (自動引落) の入金オプション
    Public Enum EN_FB_HIKI_NYUKIN_OPTION As Integer
        NO_USE = 0
        USE = 1
    End Enum
    Public gunyFB_HIKI_NYUKIN_OPTION As EN_FB_HIKI_NYUKIN_OPTION = EN_FB_HIKI_NYUKIN_OPTION.NO_USE

    Public gunyGENKA_HOU As FKDef.genmGenkaHou = FKDef.genmGenkaHou.HyojunGenka    '販売原価計算法の初期値
    Public gunyTANA_HOU As FKDef.genmTanaHou = FKDef.genmTanaHou.HyojunGenka      '棚卸評価法の初期値
    Public gunyKAZEI_URI_CD As String = ""      '課税区分 (売上) の初期値
    Public gunyKAZEI_SIR_CD As String = ""      '課税区分 (仕入) の初期値
    Public gstrHIN_BNR1 As String = "商品分類１"  '商品分類の名称
    Public gstrHIN_BNR2 As String = "商品分類２"
    Public gstrHIN_BNR3 As String = "商品分類３"

    ' 削除の権限 (FK01_GetKengen の権限のビット 8)
    Public Function FK01_Kengen_CanDel(ByVal PI_Kengen As Integer) As Boolean
        Return (PI_Kengen And 8) <> 0
    End Function

    Public gcolorChangeRow As Color = Color.Yellow                      '変更した行の行見出し
    Public gcolorModeNew As Color = Color.FromArgb(255, 192, 192)       'モード表示「新規」

End Module
