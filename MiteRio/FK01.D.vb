' (D の FK01.M32.vb にも同じ行がある: マージでは一方を残す)
Partial Public Module FK01

    Public gstrInpYaku As FKDef.genmYaku = FKDef.genmYaku.JigyouOnly             '入力者の役割 (他事業所のデータを扱えるか)

End Module
