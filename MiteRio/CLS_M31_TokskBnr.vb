''' <summary>
''' 得意先分類マスタ (M31_TOKSK_BNR)。
''' </summary>
Public Class CLS_M31_TokskBnr
    Inherits CLS_BnrMst

    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New(PI_Com01)
        ' Only the base-class fields are set here. GetTokskBnr later reads each row's code and
        ' name through m_strCdCol and m_strNmCol.
        m_strTable = "M31_TOKSK_BNR" : m_strCdCol = "TOKSK_BNR_CD" : m_strNmCol = "TOKSK_BNR_NM" : m_strMstNm = "得意先分類マスタ"
    End Sub

    ' PI_Opt は読込の追加条件 (この画面は "")
    Public Function GetTokskBnr(ByRef PO_Ds As DataSet, ByRef PI_Opt As String, ByRef PO_ErrMsg As String) As Integer
        ' PI_Opt is not passed on; FncGet always gets an empty condition.
        Return FncGet(PO_Ds, "", PO_ErrMsg)
    End Function
    ' 全件をリストに (取込のコードの確認用)
    Public Function GetTokskBnr(ByRef PO_List As List(Of MstDef.gtypBnr), ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        Dim intRtn As Integer = FncGet(ds, "", PO_ErrMsg)
        ' The list is cleared after FncGet but before the result check, so a negative result
        ' returns an empty list.
        PO_List.Clear()
        ' Only negative results stop here; any other result goes on to copy the rows of the first
        ' table.
        If intRtn < 0 Then Return intRtn
        For Each dr As DataRow In ds.Tables(0).Rows
            PO_List.Add(New MstDef.gtypBnr With {.CD = CStr(dr(m_strCdCol)), .NM = CStr(dr(m_strNmCol))})
        Next
        Return 0
    End Function
    Public Function GetOneTokskBnr(ByVal PI_Cd As String, ByRef PO_Bnr As MstDef.gtypBnr, ByRef PO_ErrMsg As String) As Integer
        Return FncGetOne(PI_Cd, PO_Bnr, PO_ErrMsg)
    End Function

End Class
