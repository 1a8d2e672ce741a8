Imports System.Text
Imports System.Windows.Forms

' 得意先マスタインポート (F01, 015 MDL_F01_Toksk)
Public Class MDL_F01_TokskTest

    Private ReadOnly m_strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "t15_import.txt")

    Public Sub New()
        Db.Start()
        ' Upsert, so the constructor can run before every test without a key conflict; it gives
        ' the login user (gstrInpMan) the KENGEN value 15 for program M32.
        Db.Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KENGEN) VALUES (@p0, @p1, 'M32', 15) ON CONFLICT (KAISYA_CD, TAN_CD, PG_ID) DO UPDATE SET KENGEN = 15", gstrKaiCd, gstrInpMan)
        ' Removes customers left by earlier runs, so the insert and update counts checked later
        ' come out exact.
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'T15%'")
        Db.Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@p0, 'T1', '取込') ON CONFLICT DO NOTHING", gstrKaiCd)
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_RM) VALUES (@p0, 'T15', '取込') ON CONFLICT DO NOTHING", gstrKaiCd)
        Db.Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM) VALUES (@p0, 'T15', 1, '取込') ON CONFLICT DO NOTHING", gstrKaiCd)
        ' Existing customer for the update case: the test later expects TEGATA_SITE to stay 30 and
        ' CNTER to go from 4 to 5.
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SEQSK_CD, EIG_TNT_CD, TEGATA_SITE, TAX_PROC_FL, CNTER) VALUES (@p0, 'T15C', '旧名', '旧', 'T15C', 'T15', 30, 4, 4)", gstrKaiCd)
    End Sub

    ' 列は 得意先コード、名称１、略名、住所１、請求先コード、締切形式
    Private Function Import(ParamArray PI_Lines As String()) As Integer
        ' The field ids are given in the same order as the six columns named above, so the fifth
        ' column is field 16.
        Return Import({0, 1, 4, 6, 16, 18}, PI_Lines)
    End Function
    Private Function Import(ByVal PI_Ids As Integer(), ParamArray PI_Lines As String()) As Integer
        Dim strErr As String = ""
        IO.File.WriteAllText(m_strFile, "コード" & vbTab & "名称" & vbCrLf & String.Join(vbCrLf, PI_Lines) & vbCrLf, Encoding.GetEncoding(932))
        m_arrID.Clear()
        ' m_arrID maps each file column to a field id for Import_Toksk and must be filled before
        ' the call.
        m_arrID.AddRange(PI_Ids)
        ' Import_Toksk uses MDL_F01_Main.m_frmSyori, so a form is created for it here and closed
        ' in Finally even when the import throws.
        MDL_F01_Main.m_frmSyori = New FRM_COM09_001(Nothing, True, {"", "", "", "", ""})
        Try
            Import = Import_Toksk(m_strFile, 1, strErr)
        Finally
            MDL_F01_Main.m_frmSyori.Close()
        End Try
        LastErr = strErr
    End Function
    Private LastErr As String

    Private Function Toksk(ByVal PI_Cd As String) As CLS_M32_Toksk.gtypToksk
        Dim cls As New CLS_M32_Toksk(gcnnMain)
        ' The All filter finds the customer whatever its use flag; any non-zero return fails the
        ' test here.
        Assert.Equal(0, cls.GetOneToksk(PI_Cd, "", MstDef.defFindSiyoKbn.All))
        Return cls.myData
    End Function

    <Fact>
    Public Sub ListsImportableFields()
        Dim lvw As New ListView
        ' Each item's Tag holds the field id that Import takes in PI_Ids; 名称１ comes first with id
        ' 1, matching the default column list.
        Assert.Equal(0, SetListTokskItem(lvw, ""))
        Assert.Equal("名称１", lvw.Items(0).Text)
        Assert.Equal(1, CInt(lvw.Items(0).Tag))
        Assert.Contains(lvw.Items.Cast(Of ListViewItem), Function(i) i.Text = "締切形式" AndAlso i.ToolTipText.Contains("2:都度請求"))
        Assert.DoesNotContain(lvw.Items.Cast(Of ListViewItem), Function(i) i.Text = "弥生補助" OrElse i.Text = "FB振替依頼")
    End Sub

    <Fact>
    Public Sub ImportsNewAndExistingCustomers()
        ' T15B comes before T15A, its billing customer, and is still accepted, so billing codes
        ' are checked against every code in the file, not only rows already read.
        Assert.True(0 = Import("T15B" & vbTab & "南支店" & vbTab & "南" & vbTab & "大阪" & vbTab & "T15A" & vbTab & "0",
                              "T15A" & vbTab & "南建設" & vbTab & "南建" & vbTab & "大阪市" & vbTab & "T15A" & vbTab & "0",
                              "T15C" & vbTab & "北工業" & vbTab & "北工" & vbTab & "札幌" & vbTab & "T15C" & vbTab & "2"), LastErr)
        ' T15A and T15B are new; T15C already existed, so it is the one update.
        Assert.Equal(2, m_insCnt)
        Assert.Equal(1, m_updCnt)
        Dim b = Toksk("T15B")
        Assert.Equal("南支店", b.NM1)
        Assert.Equal("T15A", b.SEQSK_CD)                    ' 同じファイルの後の行の得意先を請求先にできる
        ' T15B bills to another customer and becomes Ko, while T15A, billed to itself, becomes
        ' Oya.
        Assert.Equal(FKDef.genmOyaFl.Ko, b.OYA_FL)
        Assert.Equal(gstrInpMan, b.EIG_TNT_CD)              ' 新規の初期値
        Assert.Equal(FKDef.genmSiyoKbn.SiyoOn, b.SIYO_KBN)
        Assert.Equal(FKDef.genmOyaFl.Oya, Toksk("T15A").OYA_FL)
        Dim c = Toksk("T15C")
        Assert.Equal("北工業", c.NM1)
        Assert.Equal(FKDef.genmSimeType.Tudo, c.SIME_TYPE)
        Assert.Equal(30, c.TEGATA_SITE)                     ' ファイルに無い項目はそのまま
        Assert.Equal(5, c.CNTER)
        ' 引落口座種別 (46) は空欄でもよい
        Assert.True(0 = Import({0, 1, 46, 16}, "T15C" & vbTab & "北工業" & vbTab & "" & vbTab & "T15C"), LastErr)
    End Sub

    <Fact>
    Public Sub ImportsCustomerClassOfTheClassMaster()
        Db.Exec("INSERT INTO M31_TOKSK_BNR (KAISYA_CD, TOKSK_BNR_CD, TOKSK_BNR_NM) VALUES (@p0, 'T15K', '建設') ON CONFLICT DO NOTHING", gstrKaiCd)
        ' 列は 得意先コード、名称１、請求先コード、得意先分類コード (63)
        Try
            Assert.True(0 = Import({0, 1, 16, 63}, "T15D" & vbTab & "東建設" & vbTab & "T15D" & vbTab & "T15K"), LastErr)
            Assert.Equal("T15K", Toksk("T15D").TOKSK_BNR_CD)
            ' T15X is not in M31_TOKSK_BNR, so the import returns -255 and the error names the
            ' field.
            Assert.Equal(-255, Import({0, 1, 16, 63}, "T15D" & vbTab & "東建設" & vbTab & "T15D" & vbTab & "T15X"))
            Assert.Contains("得意先分類コード", LastErr)
        Finally
            Db.Exec("DELETE FROM M31_TOKSK_BNR WHERE TOKSK_BNR_CD = 'T15K'")
        End Try
    End Sub

    <Fact>
    Public Sub BadCodeImportsNothingAndNamesLineAndField()
        ' The first row is valid, but the second has the unknown billing code T15Z, so nothing is
        ' written.
        Assert.Equal(-255, Import("T15A" & vbTab & "南建設" & vbTab & "南建" & vbTab & "大阪市" & vbTab & "T15A" & vbTab & "0",
                                 "T15B" & vbTab & "南支店" & vbTab & "南" & vbTab & "大阪" & vbTab & "T15Z" & vbTab & "0"))
        Assert.Equal("3行目" & vbNewLine & "請求先コード (5列目 ) に未登録のコードが指定されています     値 = T15Z", LastErr)
        Dim cls As New CLS_M32_Toksk(gcnnMain)
        ' GetOneToksk returns 15 rather than 0, showing that T15A was not saved from the rejected
        ' file.
        Assert.Equal(15, cls.GetOneToksk("T15A", "", MstDef.defFindSiyoKbn.All))
    End Sub

    <Fact>
    Public Sub ForbiddenCombinationStopsTheImport()
        Assert.Equal(-255, Import("T15A" & vbTab & "南建設" & vbTab & "南建" & vbTab & "大阪市" & vbTab & "T15A" & vbTab & "2"))
        Assert.Contains("都度請求の場合、税処理区分で請求時外税は選択できません", LastErr)
    End Sub

End Class
