' 業務共通の区分 (検収・伝票の共通部分)
Partial Public Class FKDef

    ' 履歴テーブルのログ区分 LOG_FL (現在のデータは 0)
    Public Enum genmLogKbn As Integer
        Insert = 1      '新規
        Update = 2      '修正後
        Delete = 3      '削除前
    End Enum

    ' リース止め赤伝区分 LEASE_END_AKA_FL
    Public Enum genmAkaLastLease As Integer
        None = 0        '対象外
    End Enum

    ' 在庫要否区分
    Public Enum genmZaikoYouhi As Integer
        Need = 1        '要
    End Enum

End Class
