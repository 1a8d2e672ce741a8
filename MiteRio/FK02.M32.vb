' 請求先 (請求先として使用する得意先) の検索
Partial Public Module FK02

    ' 0:有り (gusrFK02_Toksk、gusrFK02_Seqsk) 15:無し -255:エラー
    Public Function FK02_Search_Seqsk(ByVal PI_Cd As String, ByVal PI_Sansyo As Boolean, ByVal PI_Siyo As FK02Siyokbn, ByVal PI_JigyouCd As String) As Integer
        ' Both result records are reset first, so a caller that gets 15 or -255 sees initialized
        ' records rather than the result of an earlier search.
        gusrFK02_Toksk.Initialize()
        gusrFK02_Seqsk.Initialize()
        Dim dr As DataRow = Nothing
        ' Only parent customers (OYA_FL = 1) of the logged-in company are searched, and with
        ' SiyoOn only those with SIYO_KBN = 1; rows whose JIGYOU_CD equals PI_JigyouCd (Nothing is
        ' passed as "") sort ahead of the rest, then by code.
        Dim rtn As Integer = FncSearch("請求先", {"請求先コード", "請求先名１", "請求先名２"},
            "SELECT TOKSK_CD, TOKSK_NM1, TOKSK_NM2, TOKSK_RM, KEISYO_NM, EIG_TNT_CD, GOTANTOU, JIGYOU_CD, HIKITORI_PRN_FL, TAX_PROC_FL FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND OYA_FL = 1" &
            If(PI_Siyo = FK02Siyokbn.SiyoOn, " AND SIYO_KBN = 1", ""),
            "TOKSK_CD", "CASE WHEN JIGYOU_CD = @p1 THEN 0 ELSE 1 END, TOKSK_CD", PI_Cd, PI_Sansyo, PI_Cd, dr, FK01.gstrKaiCd, If(PI_JigyouCd, ""))
        If rtn = 0 Then SetRec(dr, gusrFK02_Toksk)
        ' The billing record takes only TAX_PROC_FL from the found row.
        If rtn = 0 Then gusrFK02_Seqsk = New gtypSeqsk_Rec With {.TAX_PROC_FL = CType(dr("TAX_PROC_FL"), FKDef.genmTaxProcFl)}
        Return rtn
    End Function

End Module
