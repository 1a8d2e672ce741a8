' 業務共通の区分 (運用設定の値)
Partial Public Class FKDef

    ' 検索画面の初期事業所 (運用設定 KNSK_INIT_JIGYOU)
    Public Enum genmKnskInitJigyou As Integer
        Nasi = 0                '指定しない
        LoginJigyou = 1         'ログイン事業所
    End Enum

End Class
