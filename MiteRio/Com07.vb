''' <summary>
''' 端数処理と消費税の計算。
''' </summary>
Public Module Com07

    ' 端数処理区分 (値は得意先マスタの金額・消費税端数区分と同じ 0:切捨 1:切上 2:四捨五入)
    Public Enum Com07_RoundKbn As Integer
        Down = 0
        Up = 1
        UpDown = 2
    End Enum

    ' 税区分
    Public Enum Com07_Zeikbn As Integer
        Soto = 1        '外税
    End Enum

    '============================================================================================
    '[機能]      PI_Value を小数 PI_Keta 桁で端数処理する
    '[引数]      PI_AbsFl : True → 負数は絶対値で端数処理する (-1.5 の四捨五入は -2、切捨は -1)
    '                       False → 数直線上で端数処理する (-1.5 の四捨五入は -1、切捨は -2)
    '============================================================================================
    Public Function COM07_RoundDecimal(ByVal PI_Value As Decimal, ByVal PI_Keta As Integer, ByVal PI_RoundKbn As Com07_RoundKbn, ByVal PI_AbsFl As Boolean) As Decimal
        ' With 2 digits, decPow is 100, so 1.234 is scaled to 123.4 before rounding.
        Dim decPow As Decimal = CDec(10 ^ PI_Keta)
        ' With PI_AbsFl set, a negative value is flipped positive and flipped back after rounding:
        ' -1.5 half-up becomes 1.5, then 2, then -2; without the flag, Floor(-1.5 + 0.5) gives -1.
        Dim decSign As Decimal = If(PI_AbsFl AndAlso PI_Value < 0, -1D, 1D)
        Dim decVal As Decimal = PI_Value * decPow * decSign
        Select Case PI_RoundKbn
            Case Com07_RoundKbn.Up
                decVal = Math.Ceiling(decVal)
            Case Com07_RoundKbn.UpDown
                ' Half-up rounding done as Floor(x + 0.5).
                decVal = Math.Floor(decVal + 0.5D)
            Case Else
                decVal = Math.Floor(decVal)
        End Select
        Return decVal * decSign / decPow
    End Function

    '============================================================================================
    '[機能]      金額と税率から税抜額と消費税を求める (消費税は整数に端数処理)
    '============================================================================================
    Public Sub COM07_CalcZeiOff(ByVal PI_Kin As Decimal, ByVal PI_Zeirit As Integer, ByVal PI_ZeiKbn As Com07_Zeikbn, ByVal PI_HsuFl As Com07_RoundKbn,
                                ByRef PO_Zeioff As Decimal, ByRef PO_Zei As Decimal)
        '外税: 金額が税抜額
        PO_Zeioff = PI_Kin
        ' Tax is rounded to a whole amount by magnitude, so negative amounts round the same as
        ' positive ones; example: 1,055 at 10% is 105.5, giving 105 for Down and 106 for Up or
        ' UpDown.
        PO_Zei = COM07_RoundDecimal(PI_Kin * PI_Zeirit / 100D, 0, PI_HsuFl, True)
    End Sub

End Module
