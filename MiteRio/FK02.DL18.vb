' 請求先の検索結果 (FK02_Search_Seqsk)
Partial Public Module FK02

    Public Structure gtypSeqsk_Rec
        Public TAX_PROC_FL As FKDef.genmTaxProcFl
        Public Sub Initialize()
            ' Initialize puts SeiqSoto into TAX_PROC_FL as the reset value.
            TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto
        End Sub
    End Structure

    Public gusrFK02_Seqsk As gtypSeqsk_Rec

End Module
