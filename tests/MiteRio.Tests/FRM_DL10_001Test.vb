Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>納品書発行 (DL10, parts 002 and 010): FRM_DL10_001、詳細設定 FRM_DL10_002、MDL_DL10_001。</summary>
Public Class FRM_DL10_001Test

    ''' <summary>
    ''' Runs before each test. It clears orders 1000 to 1099 and the test masters, including the D06
    ''' operation settings that the detail-settings test writes.
    ''' </summary>
    Public Sub New()
        Db.Start()
        For Each t In {"D06_JYU_HD", "D07_JYU_BD", "D08_SYUKKA"}
            Db.Exec("DELETE FROM " & t & " WHERE JDATA_NO BETWEEN 1000 AND 1099")
        Next
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'T010%'")
        Db.Exec("DELETE FROM M09_TOKSK_HIN_INSATU WHERE TOKSK_CD LIKE 'T010%'")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'H010%'")
        Db.Exec("DELETE FROM M29_TANTO WHERE TAN_CD LIKE '10%'")
        Db.Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = '10'")
        Db.Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'D06'")
        Db.Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_NM, JIGYOU_RM) VALUES (@p0, '10', '横浜営業所', '横浜')", gstrKaiCd)
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, JIGYOU_CD) VALUES (@p0, '1001', '高橋 三郎', '高橋', '10'), (@p0, '1002', '田中 四郎', '田中', '10')", gstrKaiCd)
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, KEISYO_NM, POST_NO, ADR1, TELNO, NHN_PRN_FL) VALUES " &
                "(@p0, 'T010', '海老名建設株式会社', '御中', '243-0401', '海老名市東柏ケ谷1-2', '046-111-1111', 1), (@p0, 'T010N', '納品書不要商事', '様', '', '', '', 0)", gstrKaiCd)
        ' TANI_JUR gives the weights on the picking sheet: 10 × 2.5 = 25.
        Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, NOUHIN_PRIN_FL, TANI_JUR) VALUES (@p0, 'H010-1', '単管パイプ', 1, 2.5), (@p0, 'H010-2', '直交クランプ', 1, 0.3), (@p0, 'H010-9', '運賃', 1, 0)", gstrKaiCd)
        ' For customer T010 this row replaces H010-2's printed code and name, as seen on delivery
        ' row 21.
        Db.Exec("INSERT INTO M09_TOKSK_HIN_INSATU (KAISYA_CD, TOKSK_CD, HIN_CD, OUTHIN_CD, HIN_NM) VALUES (@p0, 'T010', 'H010-2', 'CL-10', '特注クランプ')", gstrKaiCd)
        ' 受注 1001 (2 出荷 + 運賃 490)、1002、1003 (発行済)、1004 (納品書不要の得意先)
        For Each o In {New Object() {1001, "T010", "海老名駅前ビル", 0, "20240502"}, New Object() {1002, "T010", "座間倉庫", 0, "20240504"},
                       New Object() {1003, "T010", "発行済現場", 1, "20240504"}, New Object() {1004, "T010N", "不要現場", 0, "20240504"}}
            ' "{0,9}" right-aligns the order number in nine characters ("     1001"), matching the
            ' shipment rows and cell E9. @p3 fills both START_YMD and HAIT_YMD. @p6 marks 1003 as
            ' already issued.
            Db.Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, JYU_NO, START_YMD, HAIT_YMD, HAIT_TIME, TOKSK_CD, TOKSK_NM1, GENBA_CD, GENBA_NM1, GOTANTOU, TAN_CD, JIGYOU_CD, " &
                    "ADR1, TELNO, TEKI_NM, TOKSK_TNO, DENHA_FL, CHG_YMD) VALUES (@p0, @p1, @p2, @p3, @p3, '09:00', @p4, '海老名建設株式会社', '000101', @p5, '現場 一郎', '1001', '10', " &
                    "'海老名市中央1-1', '046-222-2222', '搬入口は北側', 'PO-77', @p6, '2024/05/01 10:00:00')", gstrKaiCd, o(0), String.Format("{0,9}", o(0)), o(4), o(1), o(2), o(3))
        Next
        ' Order 1001 has an item with a basic-charge row, a 412 line and a 490 freight line with
        ' no shipment. The freight line still prints.
        Db.Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, GYO_SYU_FL, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, KIKAKU, SUR, TANKA, BIKOU) VALUES " &
                "(@p0, 1001, 1, 0, 1, '110', 'H010-1', '単管パイプ', '4m', 10, 120.5, '至急'), (@p0, 1001, 1, 1, 1, '110', 'H010-1', '基本料', '', 0, 500, ''), " &
                "(@p0, 1001, 2, 0, 2, '412', 'H010-2', '直交クランプ', '', 20, 15, ''), (@p0, 1001, 3, 0, 3, '490', 'H010-9', '運賃', '', 1, 3000, '往復'), " &
                "(@p0, 1002, 1, 0, 1, '110', 'H010-1', '単管パイプ', '6m', 4, 130, ''), (@p0, 1003, 1, 0, 1, '110', 'H010-1', '単管パイプ', '', 1, 100, ''), " &
                "(@p0, 1004, 1, 0, 1, '110', 'H010-1', '単管パイプ', '', 1, 100, '')", gstrKaiCd)
        ' All shipment rows have INPMAN 1002, which is why the list shows that person's short name
        ' rather than that of the order's TAN_CD.
        Db.Exec("INSERT INTO D08_SYUKKA (KAISYA_CD, SYUKKA_DATA_NO, JDATA_NO, JYU_NO, JMEI_SEQ, HAIT_YMD, TOKSK_CD, GENBA_CD, HIN_CD, HIN_NM1, INPMAN) VALUES " &
                "(@p0, 10001, 1001, '     1001', 1, '20240502', 'T010', '000101', 'H010-1', '単管パイプ', '1002'), (@p0, 10002, 1001, '     1001', 2, '20240502', 'T010', '000101', 'H010-2', '直交クランプ', '1002'), " &
                "(@p0, 10003, 1002, '     1002', 1, '20240504', 'T010', '000101', 'H010-1', '単管パイプ', '1002'), (@p0, 10004, 1003, '     1003', 1, '20240504', 'T010', '', 'H010-1', '単管パイプ', '1002'), " &
                "(@p0, 10005, 1004, '     1004', 1, '20240504', 'T010N', '', 'H010-1', '単管パイプ', '1002')", gstrKaiCd)
        ' Removes saved settings and earlier output, so settings and PNG files come only from the
        ' current test.
        File.Delete(gstrMyPgIniFullPath)
        If Directory.Exists(gstrPrintOutDirNm) Then Directory.Delete(gstrPrintOutDirNm, True)
        ' Two display decimals give weights such as 25.00.
        gKetaSUR_SYOSU_DISP = 2
        gKetaTANKA_SYOSU_DISP = 2
    End Sub

    ' 出力した帳票 (PI_Doc) の 1 頁目・2 頁目...
    Private Shared Function Pages(ByVal PI_Doc As String) As XLWorkbook
        ' Reflection reads the module's private static report object. Each document's workbook is
        ' reopened with ClosedXML, one worksheet per page.
        Dim rep = GetType(MDL_DL10_001).GetProperty("m_XlsxReport1", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return New XLWorkbook(CType(rep, AdvanceSoftware.VBReport8.CellReport).GetDocument(PI_Doc).FilePath)
    End Function

    Private Shared Function Denha(ByVal PI_JDataNo As Integer) As Integer
        Dim ds As New DataSet
        gcnnMain.ExecuteAdapter("SELECT DENHA_FL FROM D06_JYU_HD WHERE JDATA_NO = @p0", ds, "D06", PI_JDataNo)
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

    <Fact>
    Public Sub DetailSettingsAreSavedAndKept()
        Db.Exec("DELETE FROM M28_BUKA WHERE BUKA_CD = 'B10'")
        Db.Exec("INSERT INTO M28_BUKA (KAISYA_CD, BUKA_CD, BUKA_NM) VALUES (@p0, 'B10', '工事部')", gstrKaiCd)
        ' Resetting m_Joken makes the form load from saved settings rather than leftovers from
        ' another test.
        MDL_DL10_001.m_Joken.Initialize()
        Using frm As New FRM_DL10_002
            Assert.True(frm.radSurDecInjiNasi.Checked)
            frm.radSurDecInjiZero.Checked = True
            frm.radTankaDecInjiSpace.Checked = True
            frm.chkInji_Kihon.Checked = False
            frm.txtJyuNoFr.Text = "1002"
            frm.txtBukaCd.Text = "B10"
            frm.txtBukaCd.CdCheck()
            Assert.Equal("工事部", frm.lblBukaNm.Text)
            frm.chkSokudenPreviewOn.Checked = False
            ' F5 goes through OnKeyDown. An OK result means the settings were accepted and saved.
            Modal.CallMethod(frm, "OnKeyDown", New KeyEventArgs(Keys.F5))
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        Assert.Equal({"1002", "B10"}, {MDL_DL10_001.m_Joken.JyuNoFr, MDL_DL10_001.m_Joken.BukaCd})
        Assert.False(MDL_DL10_001.m_Joken.SokudenPreviewOn)
        Dim v As String = "", s As String = ""
        ' The basic-charge print flag is saved in the D06 operation settings as "False". The
        ' printer is saved in the program INI.
        FK01_GetUnyoInfoOne("D06", "", "INJI_KIHON", v, s, s, s, s)
        Assert.Equal("False", v)
        Com05.Com05_IniGet(gstrMyPgIniFullPath, "FRM_DL10_001", "ZenkaiPrinter_Juryo", v)
        Assert.NotEqual("", v)
        ' A new form after the reset must show the saved choices.
        MDL_DL10_001.m_Joken.Initialize()
        Using frm As New FRM_DL10_002
            Assert.True(frm.radSurDecInjiZero.Checked)
            Assert.True(frm.radTankaDecInjiSpace.Checked)
            Assert.False(frm.chkInji_Kihon.Checked)
            Assert.Equal(v, frm.cboPrinter_Juryo.SelectedItem.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SearchesPrintableOrdersByConditions()
        Using frm As New FRM_DL10_001
            frm.Show()
            frm.btnF1.PerformClick()
            ' The default search lists unissued orders of customers that print delivery notes.
            ' 1003 is issued and 1004's customer has print flag 0. The later date comes first.
            Assert.Equal({1002, 1001}, frm.m_lstJDataNo)
            Assert.Equal("2024/05/04", frm.spdList_Sheet1.Cells(0, 1).Value)
            Assert.Equal("1001", frm.spdList_Sheet1.Cells(1, 2).Value)
            Assert.Equal("田中", frm.spdList_Sheet1.Cells(1, 6).Value)
            ' Three rows for 1001, one per detail, with the basic-charge row not counted
            ' separately.
            Assert.Equal(3, MDL_DL10_001.m_dtDenpyo.Select("JDATA_NO = 1001").Length)
            frm.radHakkoAll.Checked = True
            frm.txtHaitYmdFr.Text = "20240503"
            frm.btnF1.PerformClick()
            ' Including issued orders brings in 1003. The later start date drops 1001.
            Assert.Equal({1002, 1003}, frm.m_lstJDataNo)
            frm.txtGenbaNm.Text = "発行"
            frm.btnF1.PerformClick()
            ' The site-name filter matches part of the name, leaving 1003.
            Assert.Equal({1003}, frm.m_lstJDataNo)
        End Using
    End Sub

    <Fact>
    Public Sub IssueBeforeSearchAndSearchWithNoRowsSaySo()
        Using dlg As New Modal()
            Using frm As New FRM_DL10_001
                frm.Show()
                ' Clearing the result table simulates issuing before any search. The second
                ' message comes from searching a customer with no printable orders.
                MDL_DL10_001.m_dtDenpyo = Nothing      '検索する前の発行
                frm.btnF10.PerformClick()
                frm.txtTokskCd.Text = "T010N"
                frm.btnF1.PerformClick()
                Assert.Empty(frm.m_lstJDataNo)
            End Using
            Assert.Equal({"発行する受注を選択してください", "該当するデータがありません"}, dlg.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintsCheckedOrdersAndMarksThemIssued()
        Using frm As New FRM_DL10_001
            frm.Show()
            frm.btnF1.PerformClick()
            ' Row 1 is order 1001, since the search lists 1002 first.
            frm.spdList_Sheet1.Cells(1, 0).Value = True
            frm.chkPreview.Checked = False
            ' Turning on basic-charge printing puts 500 in column 5 of row 20.
            MDL_DL10_001.m_Joken.Inji_Kihon = True
            frm.btnF10.PerformClick()
            For Each doc In {"納品書(正)", "納品書(控)", "出荷指示書", "受領書"}
                Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, doc & "_1.png")), doc)
            Next
            ' Only the checked order is marked issued. The refreshed unissued list then holds just
            ' 1002.
            Assert.Equal(1, Denha(1001))
            Assert.Equal(0, Denha(1002))
            Assert.Equal({1002}, frm.m_lstJDataNo)
            Using wb = Pages("納品書(正)")
                Dim ws = wb.Worksheet(1)
                ' The customer code is shown in parentheses and the order number keeps its
                ' padding.
                Assert.Equal("(T010)", ws.Cell("A3").GetFormattedString())
                Assert.Equal("     1001", ws.Cell("E9").GetFormattedString())
                Assert.Equal("2024/05/02 09:00", ws.Cell("E10").GetFormattedString())
                Assert.Equal("ご注文No: PO-77", ws.Cell("D13").GetFormattedString())
                Assert.Equal({"H010-1", "単管パイプ 4m", "10", "120.5", "500", "至急"}, Enumerable.Range(1, 6).Select(Function(c) ws.Cell(20, c).GetFormattedString()).ToArray())
                ' The printed code and name come from the customer mapping. An empty spec leaves
                ' the trailing space after the name.
                Assert.Equal({"CL-10", "特注クランプ ", "20", "15"}, Enumerable.Range(1, 4).Select(Function(c) ws.Cell(21, c).GetFormattedString()).ToArray())
                Assert.Equal("運賃 ", ws.Cell("B22").GetFormattedString())
            End Using
            ' 出荷指示書は伝区 412 の行を載せず、重量 (数量 × 単位重量) を出す
            Using wb = Pages("出荷指示書")
                Dim ws = wb.Worksheet(1)
                ' With the 412 line skipped, freight moves up to row 21.
                Assert.Equal({"H010-1", "25.00", "運賃 "}, {ws.Cell("A20").GetFormattedString(), ws.Cell("D20").GetFormattedString(), ws.Cell("B21").GetFormattedString()})
            End Using

            Dim lstPreview As New List(Of String)
            frm.spdList_Sheet1.Cells(0, 0).Value = True
            frm.chkPreview.Checked = True
            ' Unchecking print index 1 drops the second document from the preview sequence.
            frm.chkInsatuOn(1).Checked = False
            ' The callback records each preview window's title and closes it, so the click
            ' returns.
            Using dlg As New Modal(Sub(f)
                                       lstPreview.Add(f.Text)
                                       f.Close()
                                   End Sub)
                frm.btnF10.PerformClick()
            End Using
            Assert.Equal({"納品書(正)", "出荷指示書", "受領書"}, lstPreview)
            Assert.Equal(1, Denha(1002))
        End Using
    End Sub

    ' 起動引数 "即時発行 <JDATA_NO>" でその受注を発行して閉じる
    <Fact>
    Public Sub ImmediateIssueOfOneOrder()
        ' Saved settings turn preview off and skip the copy document for the immediate issue.
        Com05.Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL10_001", "SokudenPreviewOn", "0")
        Com05.Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL10_001", "ZenkaiOn_NouhinHikae", "0")
        gstrKidoMode = "即時発行"
        gstrKidoDataNo = "1002"
        Try
            Dim frm As New FRM_DL10_001
            frm.Show()
            Application.DoEvents()
            ' In immediate mode the form issues the order and disposes itself during Show and
            ' DoEvents.
            Assert.True(frm.IsDisposed)
        Finally
            gstrKidoMode = ""
            gstrKidoDataNo = ""
        End Try
        Assert.Equal(1, Denha(1002))
        Assert.Equal(0, Denha(1001))
        Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, "納品書(正)_1.png")))
        ' No copy file is written because its print setting was saved as 0.
        Assert.False(File.Exists(Path.Combine(gstrPrintOutDirNm, "納品書(控)_1.png")))
        Using wb = Pages("受領書")
            Assert.Equal("     1002", wb.Worksheet(1).Cell("E9").GetFormattedString())
        End Using
    End Sub

    ' 1 頁 30 行で改頁し、受注が変わると 1 頁目から始める
    <Fact>
    Public Sub PagesBreakAfter30LinesAndPerOrder()
        ' Adds details 2 to 31 to order 1002, each shipped, giving 31 lines.
        For i As Integer = 2 To 31
            Db.Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, GYO_SYU_FL, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR) VALUES (@p0, 1002, @p1, 0, @p1, '110', 'H010-1', @p2, 1)", gstrKaiCd, i, "行" & i)
            Db.Exec("INSERT INTO D08_SYUKKA (KAISYA_CD, SYUKKA_DATA_NO, JDATA_NO, JYU_NO, JMEI_SEQ, HAIT_YMD, TOKSK_CD, HIN_CD) VALUES (@p0, @p1, 1002, '     1002', @p2, '20240504', 'T010', 'H010-1')", gstrKaiCd, 10100 + i, i)
        Next
        Using frm As New FRM_DL10_001
            frm.Show()
            frm.chkPreview.Checked = False
            frm.btnF1.PerformClick()
            ' Both orders are checked. Pages follow list order, so 1002 prints first.
            frm.spdList_Sheet1.Cells(0, 0).Value = True
            frm.spdList_Sheet1.Cells(1, 0).Value = True
            frm.btnF10.PerformClick()
            Using wb = Pages("納品書(正)")
                Assert.Equal(3, wb.Worksheets.Count)
                Assert.Equal({"     1002", "1", "行30"}, {wb.Worksheet(1).Cell("E9").GetFormattedString(), wb.Worksheet(1).Cell("F2").GetFormattedString(), wb.Worksheet(1).Cell("B49").GetFormattedString().Trim})
                Assert.Equal({"     1002", "2", "行31"}, {wb.Worksheet(2).Cell("E9").GetFormattedString(), wb.Worksheet(2).Cell("F2").GetFormattedString(), wb.Worksheet(2).Cell("B20").GetFormattedString().Trim})
                ' Order 1001 restarts at page 1 on the third worksheet.
                Assert.Equal({"     1001", "1"}, {wb.Worksheet(3).Cell("E9").GetFormattedString(), wb.Worksheet(3).Cell("F2").GetFormattedString()})
            End Using
            ' 出荷指示書の総重量は受注ごと (1002: 4 × 2.5 + 30 × 2.5、1001: 10 × 2.5)
            Using wb = Pages("出荷指示書")
                ' 85 = (4 + 30) × 2.5 and 25 = 10 × 2.5, read on each order's last page.
                Assert.Equal({"85", "25"}, {wb.Worksheet(2).Cell("D50").GetFormattedString(), wb.Worksheet(3).Cell("D50").GetFormattedString()})
            End Using
        End Using
    End Sub

End Class
