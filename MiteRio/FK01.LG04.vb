' 業務共通: プログラム名・会社略名 (起動時に読む)、規格の見出し
Partial Public Module FK01

    Public gstrKaiRyk As String = ""                '会社略名 (M02_KAISYA.KAISYA_RM)
    Public gstrKIKAKU_TITLE As String = "規格"       '運用設定 規格の見出し

    ' プログラム名 (C12_PROGRAM.PG_NM) と会社略名を読む (無ければ "")。0 = 正常、-255 = エラー (PO_ErrMsg)
    Public Function FK01_ReadPgNm(ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        If gcnnMain.ExecuteAdapter("SELECT IsNull((SELECT PG_NM FROM C12_PROGRAM WHERE KAISYA_CD = @p0 AND PG_ID = @p1), '') AS PG_NM, " &
                                   "IsNull((SELECT KAISYA_RM FROM M02_KAISYA WHERE KAISYA_CD = @p0), '') AS KAISYA_RM", ds, "C12", gstrKaiCd, gstrPgID) < 0 Then
            PO_ErrMsg = "プログラムマスタの読み込みに失敗しました。"
            Return -255
        End If
        gstrPgNm = CStr(ds.Tables(0).Rows(0)("PG_NM")).Trim
        gstrKaiRyk = CStr(ds.Tables(0).Rows(0)("KAISYA_RM")).Trim
        Return 0
    End Function

End Module
