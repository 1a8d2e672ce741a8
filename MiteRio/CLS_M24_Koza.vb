''' <summary>
''' 口座マスタ (M24_KOZA)。戻り値は 0:正常、15:データ無し、-255:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M24_Koza

    Public m_Com01 As Com01

    Public Structure gtypKoza
        Public CD As String
    End Structure

    Public Sub New(ByRef PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    ' 口座のコードをコード順に PO_List へ
    Public Function GetKoza(ByRef PO_List As List(Of gtypKoza), ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' The list is emptied first, so callers see no codes whenever 15 or -255 is returned.
        PO_List.Clear()
        Dim ds As New DataSet
        ' gstrKaiCd is bound to @p0, which limits accounts to one company. Inv becomes 15, and any
        ' result other than Ok or Inv becomes -255 with the message below.
        Select Case m_Com01.ExecuteAdapter("SELECT KOZA_CD FROM M24_KOZA WHERE KAISYA_CD = @p0 ORDER BY KOZA_CD", ds, "", gstrKaiCd)
            Case Com01Def.Com01Err.Inv
                Return 15
            Case Com01Def.Com01Err.Ok
                For Each dr As DataRow In ds.Tables(0).Rows
                    PO_List.Add(New gtypKoza With {.CD = CStr(dr(0))})
                Next
                Return 0
            Case Else
                PO_ErrMsg = "口座マスタの読み込みに失敗しました。"
                Return -255
        End Select
    End Function

End Class
