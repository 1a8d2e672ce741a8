''' <summary>
''' 担当者マスタ (M29_TANTO)。戻り値は 0:正常、15:データ無し、-255:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M29_Tanto

    Public m_Com01 As Com01

    Public Structure gtypTanto
        Public CD As String
    End Structure

    Public Sub New(ByRef PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    ' 担当者のコードをコード順に PO_List へ
    Public Function GetTanto(ByRef PO_List As List(Of gtypTanto), ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' The list is emptied before reading, so every 15 or -255 return comes with an empty list.
        PO_List.Clear()
        Dim ds As New DataSet
        ' Staff are limited to the company in gstrKaiCd through @p0. Inv becomes 15, Ok copies
        ' TAN_CD of each row in TAN_CD order, and anything else is -255.
        Select Case m_Com01.ExecuteAdapter("SELECT TAN_CD FROM M29_TANTO WHERE KAISYA_CD = @p0 ORDER BY TAN_CD", ds, "", gstrKaiCd)
            Case Com01Def.Com01Err.Inv
                Return 15
            Case Com01Def.Com01Err.Ok
                For Each dr As DataRow In ds.Tables(0).Rows
                    PO_List.Add(New gtypTanto With {.CD = CStr(dr(0))})
                Next
                Return 0
            Case Else
                PO_ErrMsg = "担当者マスタの読み込みに失敗しました。"
                Return -255
        End Select
    End Function

End Class
