Partial Public Class FKDef

    ' 赤黒転記区分 (転記済み売上の削除前に赤伝を発行するか)
    Public Enum genmAkakuroTenkiKbn As Integer
        Nasi = 0
        ''' <summary>
        ''' 1 issues a red slip before the sale is removed.
        ''' </summary>
        Ari = 1
    End Enum

End Class
