' 入金グループ (得意先マスタに登録されている入金グループの一覧)
Partial Public Module FK04

    ' 0 = 正常、-255 = エラー (PO_ErrMsg)。PI_Blank = True なら先頭に空白
    Public Function FK04_SetCombo_NyukinGrp(ByVal PI_Blank As Boolean, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Combo() As Object) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        ' DISTINCT over non-empty groups of the logged-in company, sorted, so each group appears
        ' once.
        If FK01.gcnnMain.ExecuteAdapter("SELECT DISTINCT NYUKIN_GRP_KBN FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND NYUKIN_GRP_KBN <> '' ORDER BY NYUKIN_GRP_KBN",
                                        ds, "M32", FK01.gstrKaiCd) < 0 Then
            PO_ErrMsg = "得意先マスタ (入金グループ) の読み込みに失敗しました。"
            Return -255
        End If
        ' Every argument must be a Ctl_GcColorCombo; each is cleared and gets the group as both
        ' text and tag. On failure the combos are not touched.
        For Each cbo As Ctl_GcColorCombo In PI_Combo
            cbo.Items.Clear()
            If PI_Blank Then cbo.AddList("", "")
            For Each dr As DataRow In ds.Tables(0).Rows
                cbo.AddList(CStr(dr(0)).Trim, CStr(dr(0)).Trim)
            Next
        Next
        Return 0
    End Function

End Module
