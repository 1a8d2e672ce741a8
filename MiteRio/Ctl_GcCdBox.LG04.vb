' コードボックス: 商品分類１ (M51_HIN_BNR、分類区分 1) のマスタ引き
Partial Public Class Ctl_GcCdBox

    Private Function FncMst_HinBnr1(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        Dim dr As DataRow = Nothing
        Dim rtn As Integer = FK02.FncSearch(gstrHIN_BNR1, {gstrHIN_BNR1 & "コード", gstrHIN_BNR1 & "名"},
                                            "SELECT HIN_BNR_CD, HIN_BNR_NM FROM M51_HIN_BNR WHERE KAISYA_CD = @p0 AND HIN_BNR_KBN = '1'",
                                            "HIN_BNR_CD", "HIN_BNR_CD", Me.Text, PI_Sansyo, Me.Text, dr, gstrKaiCd)
        If rtn <> 0 Then Return rtn
        Me.Text = CStr(dr(0)).Trim
        PO_Rm = CStr(dr(1)).Trim : PO_Nm1 = PO_Rm
        Return 0
    End Function

End Class
