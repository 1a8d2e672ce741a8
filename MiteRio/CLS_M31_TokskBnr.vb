''' <summary>
''' 得意先分類マスタ (M31_TOKSK_BNR)。
''' </summary>
Public Class CLS_M31_TokskBnr
    Inherits CLS_BnrMst

    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        m_strTable = "M31_TOKSK_BNR" : m_strCdCol = "TOKSK_BNR_CD" : m_strNmCol = "TOKSK_BNR_NM" : m_strMstNm = "得意先分類マスタ"
    End Sub

    ' PI_Opt は読込の追加条件 (この画面は "")
    Public Function GetTokskBnr(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
    Public Function GetOneTokskBnr(ByVal PI_Cd As String, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        Return FncGetOne(PI_Cd, PO_Bnr, PO_ErrMsg)
    End Function

End Class
