' 数値入力の桁数 (整数部・小数部)
Partial Public Class Ctl_GcColorNum

    ''' <summary>
    ''' Reads and writes the GcNumber integer-part MaxDigits directly, so no separate value is
    ''' stored here.
    ''' </summary>
    Public Property orgInputIntKeta As Integer
        Get
            Return Me.Fields.IntegerPart.MaxDigits
        End Get
        Set(ByVal value As Integer)
            Me.Fields.IntegerPart.MaxDigits = value
        End Set
    End Property
    Public Property orgInputDecKeta As Integer
        Get
            Return Me.Fields.DecimalPart.MaxDigits
        End Get
        Set(ByVal value As Integer)
            Me.Fields.DecimalPart.MaxDigits = value
        End Set
    End Property

    ' 整数部・小数部の桁数を決める (PI_Format は書式、"" は既定)
    Public Sub SetInputFields(ByVal PI_IntKeta As Integer, ByVal PI_DecKeta As Integer, ByVal PI_Format As String)
        ' Both counts go straight to MaxDigits through the orgInput*Keta properties.
        orgInputIntKeta = PI_IntKeta
        orgInputDecKeta = PI_DecKeta
    End Sub

End Class
