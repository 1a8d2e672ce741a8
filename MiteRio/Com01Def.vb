''' <summary>
''' Com01 の戻り値の定義。0 が正常、Inv はデータ無し (0 以上)、負の値はエラー。
''' </summary>
Public Class Com01Def

    Public Const RTN_OK As Integer = 0

    Public Enum Com01Err As Integer
        Success = 0
        Ok = 0
        Noraml = 0
        Inv = 1
        Err = -1
        LockErr = -2
        PrKeyErr = -3
    End Enum

End Class
