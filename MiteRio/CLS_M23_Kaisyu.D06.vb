''' <summary>
''' 回収方法マスタ: 金額に合う行を選ぶ (都度締の回収予定の作成に使う)。
''' </summary>
Partial Public Class CLS_M23_Kaisyu

    Partial Public Structure gtypKaisyu
        Public Sub Initialize()
            KAISYU_CD = "" : GYO_NO = 0 : KAISYU_NM = "" : KIN_TO = 0 : KAISYU_SYU_FL_1 = 0
        End Sub
    End Structure

    ' 回収方法 PI_Cd の行のうち、金額の上限 KIN_TO が PI_Kin 以上の最初の行。0:有り 15:無し -255:エラー
    Public Function GetOneKaisyu(ByVal PI_Cd As String, ByVal PI_Kin As Decimal, ByRef PO_Rec As gtypKaisyu, ByRef PO_ErrMsg As String) As Integer
        Dim lst As New List(Of gtypKaisyu)
        ' A 15 or -255 from GetKaisyu, with its message, is returned unchanged.
        Dim intRtn As Integer = GetKaisyu(lst, PO_ErrMsg, PI_Cd, 0)
        If intRtn <> 0 Then Return intRtn
        For Each rec As gtypKaisyu In lst
            ' Rows come in GYO_NO order, so the first upper limit that reaches the amount wins.
            ' Limits 10000 and 50000 with amount 30000 pick the 50000 row, and an amount above
            ' every limit gives 15.
            If rec.KIN_TO >= PI_Kin Then
                PO_Rec = rec
                Return 0
            End If
        Next
        Return 15
    End Function

End Class
