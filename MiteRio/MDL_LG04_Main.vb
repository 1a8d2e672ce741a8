''' <summary>
''' LG04 仕入機材確認表: 画面の抽出条件と処理中画面。
''' </summary>
Module MDL_LG04_Main

    Public m_Joken As typJoken              '抽出条件
    Public m_frmSyori As FRM_COM09_001      '処理中画面

    Public Structure typJoken
        Public KikanFr As String            '期間自 (yyyyMMdd)
        Public KikanTo As String            '期間至 (yyyyMMdd)
        Public HinBnrCd1 As String          '商品分類１
        Public denJigyouCd As String        '伝票の事業所 ("" は全て)

        Public Sub Initialize()
            KikanFr = ""
            KikanTo = ""
            HinBnrCd1 = ""
            denJigyouCd = If(gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou, gstrInpJigyou, "")
        End Sub

        ' 日付の入力 (yyyyMMdd、yyyy/MM/dd) を yyyyMMdd で持つ
        Public Sub SetKikanFr(ByVal PI_Ymd As String)
            KikanFr = PI_Ymd.Replace("/", "").Trim
        End Sub
        Public Sub SetKikanTo(ByVal PI_Ymd As String)
            KikanTo = PI_Ymd.Replace("/", "").Trim
        End Sub
    End Structure

End Module
