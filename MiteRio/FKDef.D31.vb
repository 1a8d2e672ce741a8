Partial Public Class FKDef

    ' 入力担当者の初期値 0:ログオン担当者 1:取引先の担当者
    Public Enum genmInpTanKbn As Integer
        Login = 0
        Torihikisaki = 1
    End Enum

    ' 使用する・しない (運用設定)
    Public Enum genmKyokaKbn As Integer
        ''' <summary>
        ''' 0 and 1 are the stored values for off and on.
        ''' </summary>
        Nasi = 0
        Ari = 1
    End Enum

End Class
