''' <summary>
''' 仕入先マスタ (M42_SIRSK)。戻り値は 0:正常、15:データ無し、-255:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M42_Sirsk

    ''' <summary>
    ''' Connection handed in by the constructor; both GetSirsk and CheckCd_Lower run their SQL
    ''' through it.
    ''' </summary>
    Public m_Com01 As Com01

    Public Structure gtypSirsk
        Public CD As String
    End Structure

    Public Sub New(ByRef PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    ' 仕入先のコードをコード順に PO_List へ
    Public Function GetSirsk(ByRef PO_List As List(Of gtypSirsk), ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' Cleared first so that when 15 or -255 is returned the caller holds an empty list rather
        ' than codes from an earlier call.
        PO_List.Clear()
        Dim ds As New DataSet
        ' gstrKaiCd binds to @p0, so only the current company's suppliers are read; with no table
        ' name given, the rows go into the fresh DataSet's only table, which is why the loop can
        ' read Tables(0).
        Select Case m_Com01.ExecuteAdapter("SELECT SIRSK_CD FROM M42_SIRSK WHERE KAISYA_CD = @p0 ORDER BY SIRSK_CD", ds, "", gstrKaiCd)
            Case Com01Def.Com01Err.Inv
                Return 15
            Case Com01Def.Com01Err.Ok
                For Each dr As DataRow In ds.Tables(0).Rows
                    PO_List.Add(New gtypSirsk With {.CD = CStr(dr(0))})
                Next
                Return 0
            Case Else
                PO_ErrMsg = "仕入先マスタの読み込みに失敗しました。"
                Return -255
        End Select
    End Function

    ' 大文字・小文字だけが違う同じコードの仕入先があれば -100
    Public Function CheckCd_Lower(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        ' Same shared check as the other masters, pointed at this table, column and display names.
        Return MstDef.CheckCd_Lower(m_Com01, "M42_SIRSK", "SIRSK_CD", PI_Cd, "仕入先マスタ", "仕入先コード", PO_ErrMsg)
    End Function

End Class
