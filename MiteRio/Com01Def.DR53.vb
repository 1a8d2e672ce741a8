Partial Public Class Com01Def

    ''' <summary>
    ''' Same -255 value that the master classes and file helpers return on error.
    ''' </summary>
    Public Const RTN_ERR As Integer = -255

End Class
