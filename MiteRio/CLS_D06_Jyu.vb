''' <summary>
''' 受注データ (受注ヘッダ D06_JYU_HD・受注ボディ D07_JYU_BD) の更新。
''' </summary>
Public Class CLS_D06_Jyu

    Private m_Com01 As Com01

    Public Sub New(ByVal PI_Com01 As Com01)
        m_Com01 = PI_Com01
    End Sub

    ' 明細行がすべて出荷済みなら受注ヘッダの全出荷済フラグを立てる (そうでなければ降ろす)。C_NORMAL / C_ERROR (PO_ErrMsg)
    Public Function Update_D06_JYU_HD_SyukkaAllFl(ByVal PI_KaiCd As String, ByVal PI_JDataNo As Integer, ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' One statement sets the flag to 0 if any normal line (GYO_SYU_FL 0, DENKU_CD not '490')
        ' has SYUKKA_FL other than All; otherwise it sets 1, including when no such line exists.
        ' @p2 fills both MNT_YMD and CHG_YMD. The values follow @p0 to @p3 in argument order, and
        ' any result other than Success is C_ERROR.
        If m_Com01.RunSql("UPDATE D06_JYU_HD SET MNT_YMD = @p2, CHG_YMD = @p2, SYUKKA_ALL_FL = CASE WHEN EXISTS (SELECT * FROM D07_JYU_BD AS B " &
                          "WHERE B.KAISYA_CD = @p0 AND B.JDATA_NO = @p1 AND B.GYO_SYU_FL = 0 AND B.DENKU_CD <> '490' AND B.SYUKKA_FL <> @p3) THEN 0 ELSE 1 END " &
                          "WHERE KAISYA_CD = @p0 AND JDATA_NO = @p1", 0, PI_KaiCd, PI_JDataNo, PI_MntYmd, CInt(FKDef.genmSyukkaFl.All)) = Com01Def.Com01Err.Success Then Return C_NORMAL
        PO_ErrMsg = "受注ヘッダの出荷済フラグの更新に失敗しました。(受注データNo＝" & PI_JDataNo & ")"
        Return C_ERROR
    End Function

End Class
