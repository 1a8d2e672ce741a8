' コードボックス: 得意先登録 (M32)・商品登録 (M52)・補助分類登録 (M21) が使う参照画面の選択イベント、名称、
' 得意先分類・請求先・回収方法・口座・仕入先・商品分類１・２のマスタ引き
Partial Public Class Ctl_GcCdBox

    ' 参照画面で選んだとき (sender はこのボックス、Cd は選んだコード)
    Public Event SansyoSelected(ByRef sender As Object, ByVal Cd As String)

    Public Property m_SeqSansyoGamen As Boolean          '仕入先を支払先 (親) に絞って引く

    ' 引いたマスタの略称・名称 (orgLabelRm / orgLabelNm1 に出したもの)
    Public ReadOnly Property m_Rm As String
        Get
            ' Returns what the last lookup wrote to the label, or "" when no label is bound.
            Return If(orgLabelRm Is Nothing, "", orgLabelRm.Text)
        End Get
    End Property
    Public ReadOnly Property m_Nm1 As String
        Get
            Return If(orgLabelNm1 Is Nothing, "", orgLabelNm1.Text)
        End Get
    End Property

    ' 参照画面を出し、選んだら SansyoSelected
    Public Sub ShowSansyo(ByVal e As KeyEventArgs)
        ' The event fires only on a successful selection (0). By then Me.Text already holds the
        ' selected code.
        If FncCdCheck(True) = 0 Then RaiseEvent SansyoSelected(Me, Me.Text)
    End Sub

    ' コード・名称・略称の３列を返す SQL でマスタを引く
    Private Function FncMstCdNmRm(ByVal PI_MstNm As String, ByVal PI_Sql As String, ByVal PI_CdCol As String, ByVal PI_Sansyo As Boolean,
                                  ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByVal ParamArray PI_Values As Object()) As Integer
        Dim dr As DataRow = Nothing
        ' gstrKaiCd is placed first so it binds to @p0; PI_Values follow as @p1 onward.
        Dim lst As New List(Of Object) From {gstrKaiCd}
        lst.AddRange(PI_Values)
        Dim rtn As Integer = FK02.FncSearch(PI_MstNm, {PI_MstNm & "コード", PI_MstNm & "名"}, PI_Sql, PI_CdCol, PI_CdCol, Me.Text, PI_Sansyo, Me.Text, dr, lst.ToArray())
        ' On any non-zero result, dr is not read and the outputs keep their "" defaults from
        ' FncCdCheck.
        If rtn <> 0 Then Return rtn
        ' The SQL must return code, name and abbreviation in that order, because dr(0), dr(1) and
        ' dr(2) are read by position.
        Me.Text = CStr(dr(0)).Trim
        PO_Nm1 = CStr(dr(1)).Trim
        PO_Rm = CStr(dr(2)).Trim
        Return 0
    End Function

    Private Function FncMst_TokskBnr(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        ' This master has no separate abbreviation, so the name is selected again AS RM and both
        ' labels show the name.
        Return FncMstCdNmRm("得意先分類", "SELECT TOKSK_BNR_CD, TOKSK_BNR_NM, TOKSK_BNR_NM AS RM FROM M31_TOKSK_BNR WHERE KAISYA_CD = @p0", "TOKSK_BNR_CD", PI_Sansyo, PO_Rm, PO_Nm1)
    End Function

    Private Function FncMst_Seqsk(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        ' OYA_FL = 1 limits the lookup to parent customers.
        Return FncMstCdNmRm("請求先", "SELECT TOKSK_CD, TOKSK_NM1, TOKSK_RM FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND OYA_FL = 1", "TOKSK_CD", PI_Sansyo, PO_Rm, PO_Nm1)
    End Function

    Private Function FncMst_Kaisyu(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        ' GYO_NO = 1 keeps a single row per KAISYU_CD.
        Return FncMstCdNmRm("回収方法", "SELECT KAISYU_CD, KAISYU_NM, KAISYU_NM AS RM FROM M23_KAISYU WHERE KAISYA_CD = @p0 AND GYO_NO = 1", "KAISYU_CD", PI_Sansyo, PO_Rm, PO_Nm1)
    End Function

    Private Function FncMst_Koza(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        Return FncMstCdNmRm("口座", "SELECT KOZA_CD, KOZA_NM, KOZA_NM AS RM FROM M24_KOZA WHERE KAISYA_CD = @p0", "KOZA_CD", PI_Sansyo, PO_Rm, PO_Nm1)
    End Function

    Private Function FncMst_HinBnr1(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        ' gstrHIN_BNR1 is the master name that FK01_ReadSysUnyo loads from the HIN_BNR1 setting.
        Return FncMstCdNmRm(gstrHIN_BNR1, "SELECT HIN_BNR_CD, HIN_BNR_NM, HIN_BNR_NM AS RM FROM M51_HIN_BNR WHERE KAISYA_CD = @p0 AND HIN_BNR_KBN = '1'", "HIN_BNR_CD", PI_Sansyo, PO_Rm, PO_Nm1)
    End Function

    ' 商品分類２ (orgHinBnrCd1Text の分類１の下)
    Private Function FncMst_HinBnr2(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        ' orgHinBnrCd1Text must refer to a Control. Its trimmed text is passed as @p1, so only
        ' category-2 codes under that category-1 code are found.
        Return FncMstCdNmRm(gstrHIN_BNR2, "SELECT HIN_BNR_CD, HIN_BNR_NM, HIN_BNR_NM AS RM FROM M51_HIN_BNR WHERE KAISYA_CD = @p0 AND HIN_BNR_KBN = '2' AND HIN_BNR_CD1 = @p1",
                            "HIN_BNR_CD", PI_Sansyo, PO_Rm, PO_Nm1, CType(orgHinBnrCd1Text, Control).Text.Trim)
    End Function

    Private Function FncMst_Sirsk(ByVal PI_Sansyo As Boolean, ByRef PO_Rm As String, ByRef PO_Nm1 As String, ByRef PO_Nm2 As String) As Integer
        ' If(m_SeqSansyoGamen, 1, 0) becomes @p1, and @p1 = 0 turns the SIHSK_CD condition off.
        Return FncMstCdNmRm("仕入先", "SELECT SIRSK_CD, SIRSK_NM1, SIRSK_RM FROM M42_SIRSK WHERE KAISYA_CD = @p0 AND (@p1 = 0 OR SIHSK_CD = SIRSK_CD)",
                            "SIRSK_CD", PI_Sansyo, PO_Rm, PO_Nm1, If(m_SeqSansyoGamen, 1, 0))
    End Function

End Class
