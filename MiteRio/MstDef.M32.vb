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
        ''' <summary>
        ''' This says what to do with the record when saving; Initialize sets None.
        ''' </summary>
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
            ' VAL is kept as text, so the Integer overload of GetValListNm also compares through
            ' CStr.
            VAL = CStr(PI_Val) : NM = PI_Nm
        End Sub
    End Structure

    ' 区分値の名称。リストに無い値は ""
    Public Shared Function GetValListNm(ByRef PI_List As List(Of gtypValNm), ByVal PI_Val As String) As String
        For Each typ As gtypValNm In PI_List
            ' Only PI_Val is trimmed, not the list values, and the comparison is exact. " 1 "
            ' finds VAL "1", while VAL " 1" is never found. On duplicate values, the first entry
            ' wins.
            If typ.VAL = Trim(PI_Val) Then Return typ.NM
        Next
        Return ""
    End Function
    Public Shared Function GetValListNm(ByRef PI_List As List(Of gtypValNm), ByVal PI_Val As Integer) As String
        ' For example, 2 is looked up as "2".
        Return GetValListNm(PI_List, CStr(PI_Val))
    End Function

    ' 大文字・小文字だけが違う同じコードがマスタ PI_Table にあれば -100 (無ければ 0、読込エラーは -255)
    Public Shared Function CheckCd_Lower(ByVal PI_Com01 As Com01, ByVal PI_Table As String, ByVal PI_CdCol As String, ByVal PI_Cd As String,
                                         ByVal PI_MstNm As String, ByVal PI_CdNm As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        Dim ds As New DataSet
        ' This finds codes equal to PI_Cd ignoring case, minus the exact same code. With "T32B"
        ' stored, PI_Cd "t32b" returns -100 and "T32B" returns 0, so re-saving an existing record
        ' is not flagged.
        Select Case PI_Com01.ExecuteAdapter("SELECT " & PI_CdCol & " FROM " & PI_Table & " WHERE lower(" & PI_CdCol & ") = lower(@p1) AND " & PI_CdCol & " <> @p1 AND KAISYA_CD = @p0", ds, "", gstrKaiCd, PI_Cd)
            Case Com01Def.Com01Err.Inv
                Return 0
            Case Com01Def.Com01Err.Ok
                PO_ErrMsg = "大文字・小文字違いの同じコード[" & PI_Cd & "]が登録済みです。"
                Return -100
            ' Any read failure returns -255 with the master name and code in the message.
            Case Else
                PO_ErrMsg = PI_MstNm & "のチェックに失敗しました。(" & PI_CdNm & "[" & PI_Cd & "])"
                Return -255
        End Select
    End Function

End Class
