''' <summary>
''' 検収 (DR 系) 業務の共通定義。
''' </summary>
Public Module DR_COM01

    ' 履歴テーブル (_LOG) のログ区分 LOG_FL (現在のデータは 0)
    Public Enum enumLogFL As Integer
        Insert = 1      '新規
        Update = 2      '修正後
        Delete = 3      '削除前
    End Enum

    ' 受注明細の行種別 GYO_SYU_FL
    Public Enum enumGyoSyuFL As Integer
        syouhin = 0     '商品
    End Enum

End Module
