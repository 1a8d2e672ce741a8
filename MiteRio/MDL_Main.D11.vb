''' <summary>
''' 画面をまたいで持つ値 (売上伝票の複写の設定)。
''' </summary>
Partial Public Module MDL_Main

    ' 複写元と複写先の得意先・税処理区分
    Public Structure gtypCopySetting
        ''' <summary>
        ''' Old_ is the copied slip's 得意先 and 請求先; New_ is the target 得意先 and its names.
        ''' </summary>
        Public Old_TOKSK_CD, Old_SEQSK_CD, New_TOKSK_CD, New_TOKSK_NM1, New_TOKSK_NM2 As String
        Public Old_TAX_PROC_FL, New_TAX_PROC_FL As FKDef.genmTaxProcFl
    End Structure

    Public g_CopySetting As gtypCopySetting

End Module
