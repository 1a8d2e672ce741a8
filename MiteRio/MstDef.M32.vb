''' <summary>
''' マスタ共通の構造体と、区分値の名称リスト。
''' </summary>
Partial Public Class MstDef

    ' 分類マスタ (得意先分類・敬称など、コードと名称だけのマスタ) の１件
    Public Structure gtypBnr
        Public CD As String
        Public NM As String
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public INPMAN As String
        Public CNTER As Integer
        Public KousinSiji As defKousin

        Public Sub Initialize()
            CD = "" : NM = "" : TRK_YMD = "" : MNT_YMD = "" : INPMAN = ""
            CNTER = 0
            KousinSiji = defKousin.None
        End Sub
    End Structure

    ' 登録前チェックのエラー１件
    Public Structure gtypMstErrCheck
        Public ErrMsg As String
    End Structure

    ' 区分値とその名称 (画面のリストと一覧の名称列に使う)
    Public Structure gtypValNm
        Public VAL As String
        Public NM As String
        Public Sub New(ByVal PI_Val As Object, ByVal PI_Nm As String)
            VAL = CStr(PI_Val) : NM = PI_Nm
        End Sub
    End Structure

    ' 区分値の名称。リストに無い値は ""
    Public Shared Function GetValListNm(ByRef PI_List As List(Of gtypValNm), ByVal PI_Val As String) As String
        For Each typ As gtypValNm In PI_List
            If typ.VAL = Trim(PI_Val) Then Return typ.NM
        Next
        Return ""
    End Function
    Public Shared Function GetValListNm(ByRef PI_List As List(Of gtypValNm), ByVal PI_Val As Integer) As String
        Return GetValListNm(PI_List, CStr(PI_Val))
    End Function

End Class
