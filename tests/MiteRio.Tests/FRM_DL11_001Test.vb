Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>納品請求書発行 (DL11, part 010): FRM_DL11_001 と MDL_DL11_001。</summary>
Public Class FRM_DL11_001Test

    Public Sub New()
        Db.Start()
        ' Headers, details and orders are cleared over the same 1100–1199 key range that the
        ' inserts below use, so a rerun never hits duplicate keys.
        Db.Exec("DELETE FROM D11_URI_HD WHERE DATA_NO BETWEEN 1100 AND 1199")
        Db.Exec("DELETE FROM D12_URI_BD WHERE DATA_NO BETWEEN 1100 AND 1199")
        Db.Exec("DELETE FROM D06_JYU_HD WHERE JDATA_NO BETWEEN 1100 AND 1199")
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'T011%'")
        Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'H011%'")
        Db.Exec("DELETE FROM M62_HIN_SYU WHERE HIN_SYU_CD LIKE '11%'")
        ' Tax codes 91 and 92 belong to this test only. The printed label joins KAZEI_RM with the
        ' line's ZEIRIT, so 軽減 and 8 print as (軽減 8%).
        Db.Exec("DELETE FROM M01_KAZEI_HD WHERE KAZEI IN ('91', '92')")
        Db.Exec("DELETE FROM M29_TANTO WHERE TAN_CD LIKE '11%'")
        ' Saved options for program id D06 are removed so that OptionsAndSharedSettingsAreKept
        ' starts from the defaults. The form keeps its shared settings under that id, not DL11.
        Db.Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'D06'")
        ' When chkTaxInvoiceNo is on, the registration number printed as 登録番号：T1234567890123 comes
        ' from this company row.
        Db.Exec("UPDATE M02_KAISYA SET TAXINVOICE_NO = 'T1234567890123' WHERE KAISYA_CD = @p0", gstrKaiCd)
        Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM) VALUES (@p0, '1101', '伊藤 五郎', '伊藤')", gstrKaiCd)
        ' T011 has SIME_TYPE 2 and T011M has 0. The tests expect slips of T011M never to be
        ' listed, which is why NoRowsSaysSo gets an empty list.
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, KEISYO_NM, SIME_TYPE, NHNSEQ_PRN_FL) VALUES (@p0, 'T011', '船橋工務店', '御中', 2, 1), (@p0, 'T011M', '月締商事', '様', 0, 1)", gstrKaiCd)
        Db.Exec("INSERT INTO M62_HIN_SYU (KAISYA_CD, HIN_SYU_CD, HIN_SYU_BNR, HIN_SYU_RM) VALUES (@p0, '1101', 101, 'レンタル'), (@p0, '1102', 10, '販売')", gstrKaiCd)
        Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, NOUHIN_PRIN_FL) VALUES (@p0, 'H011-1', '単管パイプ', 1), (@p0, 'H011-2', 'ブルーシート', 1)", gstrKaiCd)
        Db.Exec("INSERT INTO M01_KAZEI_HD (KAZEI, ZEIBUN, KAZEI_RM) VALUES ('91', 1, '課税'), ('92', 1, '軽減')")
        ' Order 1101 is tied to sale 4001 through JDATA_NO, so the list shows that sale by its
        ' order number 1101 in column 2.
        Db.Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, JYU_NO, START_YMD, HAIT_YMD, HAIT_TIME, TOKSK_CD, TOKSK_NM1, GENBA_NM1, TAN_CD) VALUES " &
                "(@p0, 1101, '     1101', '20240602', '20240602', '10:00', 'T011', '船橋工務店', '船橋駅前', '1101')", gstrKaiCd)
        ' 受注 1101 の売上 4001、受注の無い売上 5001、継続の売上 5002、月締の得意先の売上 5003
        For Each h In {New Object() {1101, 4001, 1101, "20240602", "T011", "船橋駅前", 0}, New Object() {1102, 5001, 0, "20240605", "T011", "習志野倉庫", 0},
                       New Object() {1103, 5002, 0, "20240606", "T011", "継続分", 1}, New Object() {1104, 5003, 0, "20240606", "T011M", "月締", 0}}
            ' Each tuple holds DATA_NO, DEN_NO, JDATA_NO, date, customer, site and KEIZOKU_FL. The
            ' one date fills DEN_YMD, START_YMD and HAIT_YMD alike. TAX_PROC_FL is 4 for every
            ' header, and that is the setting under which a tax total is printed.
            Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, JDATA_NO, DEN_YMD, START_YMD, HAIT_YMD, HAIT_TIME, TOKSK_CD, TOKSK_NM1, GENBA_NM1, GOTANTOU, TOKSK_TNO, TAN_CD, " &
                    "TAX_PROC_FL, KEIZOKU_FL, INPMAN) VALUES (@p0, @p1, @p2, @p3, @p4, @p4, @p4, '10:00', @p5, '船橋工務店', @p6, '現場 七郎', 'PO-11', '1101', 4, @p7, '1101')",
                    gstrKaiCd, h(0), h(1), h(2), h(3), h(4), h(5), h(6))
        Next
        ' Sale 1101 has one 10% line and one 8% line, so its slip shows one breakdown line per
        ' rate. Before tax it is 1,200 + 2,500 = 3,700, tax is 120 + 200 = 320, and the total is
        ' 4,020. Sale 1102 (3 × 1,000) is the base that the page-break test adds rows to.
        Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, HIN_NM1, KIKAKU, HIN_SYU_CD, SUR, TANKA, KIN, KAZEI_CD, ZEIRIT, ZEIOFF, ZEI, IKKATUZEI, BIKOU) VALUES " &
                "(@p0, 1101, 1, 1, 'H011-1', '単管パイプ', '4m', '1101', 10, 120, 1200, '91', 10, 1200, 120, 120, '返却予定7/1'), " &
                "(@p0, 1101, 2, 2, 'H011-2', 'ブルーシート', '', '1102', 2.5, 1000, 2500, '92', 8, 2500, 200, 200, ''), " &
                "(@p0, 1102, 1, 1, 'H011-2', 'ブルーシート', '', '1102', 3, 1000, 3000, '91', 10, 3000, 300, 300, ''), " &
                "(@p0, 1103, 1, 1, 'H011-2', 'ブルーシート', '', '1102', 1, 1000, 1000, '91', 10, 1000, 100, 100, ''), " &
                "(@p0, 1104, 1, 1, 'H011-2', 'ブルーシート', '', '1102', 1, 1000, 1000, '91', 10, 1000, 100, 100, '')", gstrKaiCd)
        ' The ini file and output folder are removed so that saved form options and earlier PNG
        ' files cannot make a later assertion pass.
        File.Delete(gstrMyPgIniFullPath)
        If Directory.Exists(gstrPrintOutDirNm) Then Directory.Delete(gstrPrintOutDirNm, True)
        ' With two display decimals and the space-fill style, quantity 10 prints as "10   " and
        ' 2.5 as "2.5 ": the point and the missing decimals become blanks.
        gKetaSUR_SYOSU_DISP = 2
        gKetaTANKA_SYOSU_DISP = 2
    End Sub

    ''' <summary>
    ''' Reopens the xlsx that the report object wrote for the named document and returns its sheet
    ''' by 1-based number, one sheet per printed page.
    ''' </summary>
    Private Shared Function Page(ByVal PI_Doc As String, ByVal PI_No As Integer) As IXLWorksheet
        Return New XLWorkbook(MDL_DL11_001.m_XlsxReport1.GetDocument(PI_Doc).FilePath).Worksheet(PI_No)
    End Function

    ' 一覧の PI_DenNo (受注の行は受注No) の行にチェックを付ける
    Private Shared Sub Check(ByVal frm As FRM_DL11_001, ByVal PI_No As String)
        ' Column 2 holds the order number (blank when there is none) and column 3 the slip number,
        ' so either number selects the row. Column 0 is the check box read when issuing.
        For r As Integer = 0 To frm.spdList_Sheet1.RowCount - 1
            If frm.spdList_Sheet1.Cells(r, 2).Value = PI_No OrElse frm.spdList_Sheet1.Cells(r, 3).Value = PI_No Then frm.spdList_Sheet1.Cells(r, 0).Value = True
        Next
    End Sub

    <Fact>
    Public Sub ListsPrintableSlipsByConditions()
        Using frm As New FRM_DL11_001
            frm.Show()
            frm.btnF1.PerformClick()
            ' With the default conditions only 5001 and the order-linked 4001 are listed:
            ' continuing sale 5002 and the T011M sale 5003 are left out. The later-dated 5001
            ' comes first.
            Assert.Equal(2, frm.spdList_Sheet1.RowCount)
            Assert.Equal({"2024/06/05", "", "5001", "習志野倉庫"}, {frm.spdList_Sheet1.Cells(0, 1).Value, frm.spdList_Sheet1.Cells(0, 2).Value, frm.spdList_Sheet1.Cells(0, 3).Value, frm.spdList_Sheet1.Cells(0, 5).Value})
            Assert.Equal({"1101", "伊藤"}, {frm.spdList_Sheet1.Cells(1, 2).Value, frm.spdList_Sheet1.Cells(1, 7).Value})
            ' A lower slip-number bound of 5000 drops 4001 and leaves 5001.
            frm.txtDenNoFr.Text = "5000"
            frm.btnF1.PerformClick()
            Assert.Equal(1, frm.spdList_Sheet1.RowCount)
            Assert.Equal("5001", frm.spdList_Sheet1.Cells(0, 3).Value)
        End Using
    End Sub

    <Fact>
    Public Sub NoRowsSaysSo()
        Using dlg As New Modal()
            Using frm As New FRM_DL11_001
                frm.Show()
                frm.txtTokskCd.Text = "T011M"
                frm.btnF1.PerformClick()
                Assert.Equal(0, frm.spdList_Sheet1.RowCount)
            End Using
            ' Modal collects message boxes, so the search must show exactly this one notice when
            ' nothing matches.
            Assert.Equal({"該当するデータがありません"}, dlg.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintsOriginalAndCopyWithTaxLinesPerRate()
        Using frm As New FRM_DL11_001
            frm.Show()
            frm.btnF1.PerformClick()
            Check(frm, "1101")
            ' chkInsatuOn(1) adds the copy. With preview off, both documents go straight to PNG
            ' files named after the document plus _1.
            frm.chkInsatuOn(1).Checked = True
            frm.chkPreview.Checked = False
            ' Index 2 is the space-fill quantity style seen in rows 21 and 23. Index 0 for unit
            ' price prints 1,000 and 120 unchanged.
            frm.cboSurInji.SelectedIndex = 2
            frm.cboTankaInji.SelectedIndex = 0
            frm.chkKubunKisai.Checked = True
            frm.chkTaxInvoiceNo.Checked = True
            frm.btnF10.PerformClick()
            Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, "納品請求書（正）_1.png")))
            Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, "納品請求書（控）_1.png")))
            Dim ws = Page("納品請求書（控）", 1)
            Assert.Equal("納品書 兼 請求書（控）", ws.Cell("A1").GetFormattedString())
            ' G10 and G11 carry the slip number and slip date. E8 carries the registration number,
            ' shown because chkTaxInvoiceNo is on.
            Assert.Equal({"4001", "2024/06/02", "登録番号：T1234567890123"}, {ws.Cell("G10").GetFormattedString(), ws.Cell("G11").GetFormattedString(), ws.Cell("E8").GetFormattedString()})
            Assert.Contains("販　売　品", ws.Cell("A20").GetFormattedString())
            Dim Row = Function(r As Integer) Enumerable.Range(1, 8).Select(Function(c) ws.Cell(r, c).GetFormattedString()).ToArray()
            ' Cells A to H of one detail row are: name and spec joined by a space (hence the
            ' trailing blank when spec is empty), quantity, price, amount, tax, kind name, tax
            ' label and remark.
            Assert.Equal({"ブルーシート ", "2.5 ", "1,000", "2,500", "200", "販売", "(軽減 8%)", ""}, Row(21))
            Assert.Contains("リース", ws.Cell("A22").GetFormattedString())
            Assert.Equal({"単管パイプ 4m", "10   ", "120", "1,200", "120", "レンタル", "(課税 10%)", "返却予定7/1"}, Row(23))
            ' There is one breakdown line per rate. Here the 8% line comes first, as the 8% item
            ' does in the details.
            Assert.Equal({"売上金額 (軽減 8%)", "2,500", "200"}, {ws.Cell("A26").GetFormattedString(), ws.Cell("D26").GetFormattedString(), ws.Cell("E26").GetFormattedString()})
            Assert.Equal({"売上金額 (課税 10%)", "1,200", "120"}, {ws.Cell("A27").GetFormattedString(), ws.Cell("D27").GetFormattedString(), ws.Cell("E27").GetFormattedString()})
            ' D50 to D52 are the pre-tax total, the tax total and the grand total: 3,700 + 320 =
            ' 4,020.
            Assert.Equal({"3,700", "320", "4,020"}, {ws.Cell("D50").GetFormattedString(), ws.Cell("D51").GetFormattedString(), ws.Cell("D52").GetFormattedString()})

            Dim lstPreview As New List(Of String)
            frm.chkPreview.Checked = True
            ' Each preview window is recorded by its title and closed, so PerformClick can return
            ' and the order of the two previews can be checked.
            Using dlg As New Modal(Sub(f)
                                       lstPreview.Add(f.Text)
                                       f.Close()
                                   End Sub)
                frm.btnF10.PerformClick()
            End Using
            Assert.Equal({"納品請求書（正）", "納品請求書（控）"}, lstPreview)
        End Using
    End Sub

    ' 内訳は課税区分の印字が ON のときだけ。消費税合計は行ごと外税 (GyoSoto) のときだけで、ほかは総合計 = 税抜合計
    <Fact>
    Public Sub TaxBreakdownAndTotalsFollowTheSettings()
        ' Only the header's TAX_PROC_FL changes, from 4 to 0. The lines keep their tax amounts,
        ' yet D51 is expected empty and D52 equal to D50.
        Db.Exec("UPDATE D11_URI_HD SET TAX_PROC_FL = 0 WHERE DATA_NO = 1101")
        Using frm As New FRM_DL11_001
            frm.Show()
            frm.btnF1.PerformClick()
            Check(frm, "1101")
            frm.chkPreview.Checked = False
            frm.chkKubunKisai.Checked = False
            frm.chkTaxInvoiceNo.Checked = False
            frm.btnF10.PerformClick()
            Dim ws = Page("納品請求書（正）", 1)
            ' G21 is the tax label column, A26 the first breakdown line and E8 the registration
            ' number. All are blank because both options are off.
            Assert.Equal({"", "", "", ""}, {ws.Cell("G21").GetFormattedString(), ws.Cell("A26").GetFormattedString(), ws.Cell("D51").GetFormattedString(), ws.Cell("E8").GetFormattedString()})
            Assert.Equal({"3,700", "3,700"}, {ws.Cell("D50").GetFormattedString(), ws.Cell("D52").GetFormattedString()})
        End Using
    End Sub

    ' 30 行 (見出しを含む) で改頁し、次の頁にも頭書を出す。課税区分の内訳も次の頁に続けて並ぶ
    <Fact>
    Public Sub PagesBreakAfter30Rows()
        Using frm As New FRM_DL11_001
            frm.Show()
            frm.chkPreview.Checked = False
            frm.chkKubunKisai.Checked = True
            ' 売上 5001 に 行PI_Fr..行PI_To (軽減 8%) を足して発行する
            Dim print = Sub(PI_Fr As Integer, PI_To As Integer)
                            For i As Integer = PI_Fr To PI_To
                                Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, HIN_NM1, HIN_SYU_CD, SUR, TANKA, KIN, ZEIOFF, KAZEI_CD, ZEIRIT) VALUES (@p0, 1102, @p1, @p1, 'H011-2', @p2, '1102', 1, 100, 100, 100, '92', 8)",
                                        gstrKaiCd, i, "行" & i)
                            Next
                            frm.btnF1.PerformClick()
                            Check(frm, "5001")
                            frm.btnF10.PerformClick()
                        End Sub
            ' 明細 28 行: 内訳は 2 頁目の 1 行目から
            print(2, 28)
            Assert.Equal(2, MDL_DL11_001.m_XlsxReport1.GetDocument("納品請求書（正）").Pages.Length)
            Dim ws = Page("納品請求書（正）", 2)
            Assert.Equal({"売上金額 (課税 10%)", "売上金額 (軽減 8%)"}, {ws.Cell("A20").GetFormattedString().Trim, ws.Cell("A21").GetFormattedString().Trim})

            ' Two more lines make 30 details. Line 行k sits at row 20 + k, so 行29 fills row 49, the
            ' last of page 1's 30 rows, and 行30 opens page 2 at row 20.
            print(29, 30)
            Assert.Equal(2, MDL_DL11_001.m_XlsxReport1.GetDocument("納品請求書（正）").Pages.Length)
            Assert.Equal("行29", Page("納品請求書（正）", 1).Cell("A49").GetFormattedString().Trim)
            ws = Page("納品請求書（正）", 2)
            ' H2 is the page number, and G10 repeats the slip number because each page reprints
            ' the header. The total 5,900 is 3,000 from the original line plus 29 × 100.
            Assert.Equal({"2", "5001", "行30"}, {ws.Cell("H2").GetFormattedString(), ws.Cell("G10").GetFormattedString(), ws.Cell("A20").GetFormattedString().Trim})
            Assert.Equal("5,900", ws.Cell("D50").GetFormattedString())
        End Using
    End Sub

    ' 起動引数 "即時発行 <DATA_NO>" でその売上を発行して閉じる
    <Fact>
    Public Sub ImmediateIssueForOneSale()
        ' This is written after the constructor deleted the ini file, so the immediate issue runs
        ' without a preview window.
        Com05.Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL11_001", "SokudenPreviewOn", "0")
        gstrKidoMode = "即時発行"
        gstrKidoDataNo = "1102"
        Try
            Dim frm As New FRM_DL11_001
            frm.Show()
            ' The issue and close happen in processing queued after Show. DoEvents runs that work,
            ' so the form is already disposed when checked.
            Application.DoEvents()
            Assert.True(frm.IsDisposed)
        Finally
            ' These are shared globals read by every later form, so they are reset in Finally even
            ' when an assertion fails.
            gstrKidoMode = ""
            gstrKidoDataNo = ""
        End Try
        Assert.True(File.Exists(Path.Combine(gstrPrintOutDirNm, "納品請求書（正）_1.png")))
        ' An immediate issue prints only the original, and DATA_NO 1102 prints as slip 5001.
        Assert.False(File.Exists(Path.Combine(gstrPrintOutDirNm, "納品請求書（控）_1.png")))
        Assert.Equal("5001", Page("納品請求書（正）", 1).Cell("G10").GetFormattedString())
    End Sub

    <Fact>
    Public Sub OptionsAndSharedSettingsAreKept()
        Dim frm As New FRM_DL11_001
        frm.Show()
        ' With no saved settings the defaults are the space-fill quantity style, tax label on and
        ' copy off.
        Assert.Equal(2, frm.cboSurInji.SelectedIndex)
        Assert.True(frm.chkKubunKisai.Checked)
        Assert.False(frm.chkInsatuOn(1).Checked)
        frm.cboSurInji.SelectedIndex = 1
        frm.chkKubunKisai.Checked = False
        frm.chkSortTokskCd.Checked = True
        frm.chkInsatuOn(0).Checked = False
        frm.chkInsatuOn(1).Checked = True
        frm.Close()
        Dim v As String = "", s As String = ""
        ' The tax label setting is stored in the operations table under program id D06, not in the
        ' ini file, and reads "0" after unchecking.
        FK01_GetUnyoInfoOne("D06", "", "INJI_KUBUN_KISAI", v, s, s, s, s)
        Assert.Equal("0", v)
        ' The second form is checked before Show, so the saved options must already be applied
        ' once it is constructed.
        Using frm2 As New FRM_DL11_001
            Assert.Equal(1, frm2.cboSurInji.SelectedIndex)
            Assert.False(frm2.chkKubunKisai.Checked)
            Assert.True(frm2.chkSortTokskCd.Checked)
            Assert.False(frm2.chkInsatuOn(0).Checked)
            Assert.True(frm2.chkInsatuOn(1).Checked)
        End Using
    End Sub

End Class
