''' <summary>
''' 回収方法マスタ (M23_KAISYU)。１つの回収方法コードに金額範囲ごとの行 (GYO_NO) がある。
''' 戻り値は 0:正常、15:データ無し、-255:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M23_Kaisyu

    Public m_Com01 As Com01

    Public Structure gtypKaisyu
        Public KAISYU_CD As String
        Public GYO_NO As Integer
        Public KAISYU_NM As String
        Public KIN_TO As Decimal                            'この行の金額の上限
        Public KAISYU_SYU_FL_1 As FKDef.genmKaisyuSyuFl     '回収種別
    End Structure

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then Throw New Exception("CLS_M23_Kaisyu初期化エラー  PI_Com01がNothingです")
        m_Com01 = PI_Com01
    End Sub

    ' 回収方法の行をコード・行順に PO_List へ。PI_Cd = "" は全コード、PI_GyoNo = 0 は全行
    Public Function GetKaisyu(ByRef PO_List As List(Of gtypKaisyu), ByRef PO_ErrMsg As String, ByVal PI_Cd As String, ByVal PI_GyoNo As Integer) As Integer
        PO_ErrMsg = ""
        ' A Nothing list is replaced rather than failing. The list is then emptied, so 15 and -255
        ' leave it empty.
        If PO_List Is Nothing Then PO_List = New List(Of gtypKaisyu)
        PO_List.Clear()
        Dim strSql As String = "SELECT KAISYU_CD, GYO_NO, KAISYU_NM, KIN_TO, KAISYU_SYU_FL_1 FROM M23_KAISYU WHERE KAISYA_CD = @p0"
        ' Each filter is added only when it is set. For example, PI_Cd "K1" with PI_GyoNo 0 adds
        ' only the KAISYU_CD = @p1 condition.
        If PI_Cd <> "" Then strSql &= " AND KAISYU_CD = @p1"
        If PI_GyoNo <> 0 Then strSql &= " AND GYO_NO = @p2"
        Dim ds As New DataSet
        ' Both filter values are always bound as @p1 and @p2, even when their conditions were left
        ' out of the SQL, which keeps the placeholder numbers fixed.
        Select Case m_Com01.ExecuteAdapter(strSql & " ORDER BY KAISYU_CD, GYO_NO", ds, "", gstrKaiCd, PI_Cd, PI_GyoNo)
            Case Com01Def.Com01Err.Inv
                Return 15
            Case Com01Def.Com01Err.Ok
                For Each dr As DataRow In ds.Tables(0).Rows
                    ' KAISYU_SYU_FL_1 is read as an Integer and cast to the enum, so a stored
                    ' number without a named member still loads.
                    PO_List.Add(New gtypKaisyu With {.KAISYU_CD = CStr(dr("KAISYU_CD")), .GYO_NO = CInt(dr("GYO_NO")), .KAISYU_NM = CStr(dr("KAISYU_NM")),
                                                     .KIN_TO = CDec(dr("KIN_TO")), .KAISYU_SYU_FL_1 = CType(CInt(dr("KAISYU_SYU_FL_1")), FKDef.genmKaisyuSyuFl)})
                Next
                Return 0
            Case Else
                PO_ErrMsg = "回収方法マスタの読み込みに失敗しました。"
                Return -255
        End Select
    End Function

End Class
