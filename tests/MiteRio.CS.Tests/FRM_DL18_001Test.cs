/*
 * Tests for invoice issue FRM_DL18_001 at closing date 20240630. The constructor deletes and
 * reseeds rows for data numbers 130000–130099, customers T013*, staff 0131 and tax classes 13 and
 * 14. It also deletes the form's ini file so options start from their defaults. A 50 ms WinForms
 * timer closes any MessageBoxForm and records its text in msgs, so modal boxes cannot block a test
 * and their text can be checked. Issue drives the form from listing to printing, and Pages reads
 * the workbook it wrote back through ClosedXML.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ClosedXML.Excel;
using Xunit;

namespace MiteRio.CS.Tests
{
    public class FRM_DL18_001Test : IDisposable
    {
        /// <summary>
        /// Closing date used in every seeded row; Issue enters the same day as a DateTime.
        /// </summary>
        const string SIME = "20240630";
        readonly List<string> msgs = new List<string>();
        /// <summary>
        /// A WinForms timer ticks on the UI thread, so it still fires while a modal message box
        /// runs its own message loop.
        /// </summary>
        readonly Timer tmr = new Timer { Interval = 50 };

        public FRM_DL18_001Test()
        {
            Db.Start();
            FK01.gstrPgNm = "請求書";
            string k = FK01.gstrKaiCd;
            // Deletes are limited to the company and the 130000–130099 range, so other data is
            // untouched.
            foreach (var t in new[] { "D11_URI_HD", "D12_URI_BD", "D71_NYUKN_HD", "D72_NYUKN_BD" })
                Db.Exec("DELETE FROM " + t + " WHERE KAISYA_CD = @p0 AND DATA_NO BETWEEN 130000 AND 130099", k);
            Db.Exec("DELETE FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND TOKSK_CD LIKE 'T013%'", k);
            Db.Exec("DELETE FROM LU10_SEIQ WHERE KAISYA_CD = @p0 AND SIME_YMD = @p1", k, SIME);
            Db.Exec("DELETE FROM M29_TANTO WHERE KAISYA_CD = @p0 AND TAN_CD = '0131'", k);
            // M01_KAZEI_HD has no company column, so classes 13 and 14 are replaced for all
            // companies; their names appear in the tax-rate captions.
            Db.Exec("DELETE FROM M01_KAZEI_HD WHERE KAZEI IN ('13', '14')");
            Db.Exec("INSERT INTO M01_KAZEI_HD (KAZEI, KAZEI_RM) VALUES ('13', '課税'), ('14', '軽減')");
            Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM) VALUES (@p0, '0131', '佐藤 一郎')", k);
            // T013A and T013B share payment group G13 and T013C has none; the kana ｷﾀ, ﾐﾅﾐ and
            // ｱｽﾞﾏ decide the order when sorting by kana.
            Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_KM, SEQSK_CD, NYUKIN_GRP_KBN, TAX_PROC_FL) VALUES " +
                    "(@p0, 'T013A', '北商会', 'ｷﾀ', 'T013A', 'G13', 4), (@p0, 'T013B', '南商会', 'ﾐﾅﾐ', 'T013B', 'G13', 4), (@p0, 'T013C', '東商会', 'ｱｽﾞﾏ', 'T013C', '', 4)", k);
            // For T013A, URI_KIN 11080 minus IKKATUZEI 1080 gives the 10,000 expected in E8.
            Db.Exec("INSERT INTO LU10_SEIQ (KAISYA_CD, SEQSK_CD, SIME_YMD, EIG_TNT_CD, ZENZAN, NYU_KIN, URI_KIN, IKKATUZEI, KONZAN) VALUES " +
                    "(@p0, 'T013A', @p1, '0131', 1000, 1000, 11080, 1080, 11080), (@p0, 'T013B', @p1, '0131', 0, 0, 2200, 200, 2200), (@p0, 'T013C', @p1, '0131', 0, 0, 1100, 100, 1100)", k, SIME);
            Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIME_YMD, SEQSK_CD, TOKSK_CD, GENBA_CD, TAX_PROC_FL) VALUES " +
                    "(@p0, 130001, 130001, '20240610', @p1, 'T013A', 'T013A', '', 4), (@p0, 130002, 130002, '20240611', @p1, 'T013B', 'T013B', '', 4), (@p0, 130003, 130003, '20240612', @p1, 'T013C', 'T013C', '', 4)", k, SIME);
            // T013A has 6000 and 1000 at class 13 (10%), giving 7,000 in E19, and 4000 at class 14
            // (8%) with tax 320 in F20; the three lines total 11,000 in S16.
            Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_NM1, SUR, TANKA, KIN, ZEIOFF, IKKATUZEI, KAZEI_CD, ZEIRIT) VALUES " +
                    "(@p0, 130001, 1, 1, 'ロープ', 2, 3000, 6000, 6000, 600, '13', 10), (@p0, 130001, 2, 2, '弁当', 1, 4000, 4000, 4000, 320, '14', 8), (@p0, 130001, 3, 3, 'シート', 1, 1000, 1000, 1000, 100, '13', 10)," +
                    "(@p0, 130002, 1, 1, '安全帯', 1, 2000, 2000, 2000, 200, '13', 10), (@p0, 130003, 1, 1, 'コーン', 1, 1000, 1000, 1000, 100, '13', 10)", k);
            // A single 1000 receipt dated 20240620 with note 前月分, expected as 06.20, 前月分 and 1,000
            // on the cover.
            Db.Exec("INSERT INTO D71_NYUKN_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIME_YMD, SEQSK_CD) VALUES (@p0, 130001, 130001, '20240620', @p1, 'T013A')", k, SIME);
            Db.Exec("INSERT INTO D72_NYUKN_BD (KAISYA_CD, DATA_NO, LINE_NO, KIN, BIKOU) VALUES (@p0, 130001, 1, 1000, '前月分')", k);
            // Removing the ini means saved options from earlier runs do not apply; the options
            // test depends on its first run writing a fresh file.
            System.IO.File.Delete(FK01.gstrMyPgIniFullPath);
            tmr.Tick += (s, e) =>
            {
                // The open forms are copied with ToList because closing a form changes
                // Application.OpenForms during the loop.
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                    if (f.GetType().Name == "MessageBoxForm")
                    {
                        // The message text is read from the box's private field msgbox_text.
                        msgs.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
                        f.Close();
                    }
            };
            tmr.Start();
        }

        /// <summary>
        /// Only the timer is released; database rows stay until the next constructor deletes them.
        /// </summary>
        public void Dispose() => tmr.Dispose();

        // 締日の一覧を出し、PI_Cds の請求先だけ選んで、控えなしで印刷する
        static FRM_DL18_001 Issue(Action<FRM_DL18_001> PI_Set, params string[] PI_Cds)
        {
            var frm = new FRM_DL18_001();
            frm.Show();
            frm.txtSimeYmd.Value = new DateTime(2024, 6, 30);
            // F5 lists the billing customers for the closing date.
            frm.btnF5.PerformClick();
            for (int r = 0; r < frm.spdList_Sheet1.RowCount; r++)
                frm.spdList_Sheet1.Cells[r, 0].Value = PI_Cds.Contains(frm.spdList_Sheet1.Cells[r, 1].Text);
            frm.chkInsatuOn2.Checked = false;
            frm.chkPreview.Checked = false;
            // Runs after the defaults above and before F10, so a test can change options for this
            // print.
            PI_Set?.Invoke(frm);
            frm.btnF10.PerformClick();
            return frm;
        }

        // 印刷された頁: シート名と、値のあるセルの "A1=値"
        static List<(string Sheet, Dictionary<string, string> Cells)> Pages(FRM_DL18_001 frm)
        {
            var doc = frm.XlsxReport1.GetDocument("請求書");
            using (var wb = new XLWorkbook(doc.FilePath))
                return doc.Pages.Select(p => (p, wb.Worksheet(p).CellsUsed().Where(c => c.GetFormattedString() != "")
                                                   .ToDictionary(c => c.Address.ToString(), c => c.GetFormattedString()))).ToList();
        }

        [Fact]
        public void ListsBillingCustomersAndPrintsTheChosenInvoices()
        {
            using (var frm = Issue(null, "T013A"))
            {
                // All three billing customers are listed even though only T013A is ticked.
                Assert.Equal(new[] { "T013A", "T013B", "T013C" }, Enumerable.Range(0, 3).Select(r => frm.spdList_Sheet1.Cells[r, 1].Text).ToArray());
                var pages = Pages(frm);
                // One customer prints a cover page followed by a detail page, numbered in print
                // order.
                Assert.Equal(new[] { "請求書_1", "請求明細_2" }, pages.Select(p => p.Sheet).ToArray());
                var k = pages[0].Cells;
                Assert.Equal("北商会", k["A4"]);
                Assert.Equal("担当：佐藤 一郎", k["F5"]);
                // 11,080 − 1,080 = 10,000.
                Assert.Equal("10,000", k["E8"]);            // 御買上額税抜 11,080 - 1,080
                Assert.Equal("【 入 金 】", k["B11"]);
                Assert.Equal("06.20", k["A12"]);
                Assert.Equal("前月分", k["H12"]);
                Assert.Equal("1,000", k["G13"]);
                Assert.Equal("< (現場指定なし) 合計 >", k["B17"]);
                Assert.Equal("【　売上金額 (課税 10%)　】", k["B19"]);
                Assert.Equal("7,000", k["E19"]);
                Assert.Equal("【　売上金額 (軽減 8%)　】", k["B20"]);
                Assert.Equal("320", k["F20"]);
                var u = pages[1].Cells;
                Assert.Equal("【 (現場指定なし) 】", u["E7"]);
                Assert.Equal("ロープ", u["E13"]);
                Assert.Equal("6,000", u["S13"]);
                Assert.Equal("【 販売合計 】", u["E16"]);
                Assert.Equal("11,000", u["S16"]);
                Assert.True(System.IO.File.Exists(System.IO.Path.Combine(FK01.gstrPrintOutDirNm, "請求書_2.png")));
            }
            // Printing raised no message box.
            Assert.Empty(msgs);
        }

        [Fact]
        public void OptionsKeptInTheIniChangeOrderAndStaffName()
        {
            // The first run saves kana sort and no staff name to the ini; the second run reads
            // them back without setting them.
            using (Issue(f => { f.radSortKana.Checked = true; f.chkInjiTanNm.Checked = false; }, "T013A", "T013C")) { }
            using (var frm = Issue(null, "T013A", "T013C"))
            {
                Assert.True(frm.radSortKana.Checked);
                Assert.False(frm.chkInjiTanNm.Checked);
                Assert.False(frm.chkInsatuOn2.Checked);
                var covers = Pages(frm).Where(p => p.Sheet.StartsWith("請求書_")).ToList();
                // In kana order ｱｽﾞﾏ (T013C) comes before ｷﾀ (T013A).
                Assert.Equal(new[] { "T013C", "T013A" }, covers.Select(p => p.Cells["B5"]).ToArray());
                // With the staff-name option off, the cover has no F5 line.
                Assert.DoesNotContain("F5", covers[0].Cells.Keys);
            }
        }

        [Fact]
        public void PaymentGroupGetsASummaryPageBeforeItsInvoices()
        {
            // Changes T013B to TAX_PROC_FL 2, so its tax appears in brackets on the summary.
            Db.Exec("UPDATE M32_TOKSK SET TAX_PROC_FL = 2 WHERE KAISYA_CD = @p0 AND TOKSK_CD = 'T013B'", FK01.gstrKaiCd);
            using (var frm = Issue(f => f.chkGokeiSeiqsyo.Checked = true, "T013A", "T013B", "T013C"))
            {
                var pages = Pages(frm);
                // Group G13 (T013A and T013B) gets a summary page first, then a cover and detail
                // pair for each customer; T013C, with no group, prints last.
                Assert.Equal(new[] { "合計請求書_1", "請求書_2", "請求明細_3", "請求書_4", "請求明細_5", "請求書_6", "請求明細_7" }, pages.Select(p => p.Sheet).ToArray());
                Assert.Equal(new[] { "T013A", "T013B" }, new[] { pages[0].Cells["A6"], pages[0].Cells["A7"] });
                // Matches T013A's 11,080 in LU10_SEIQ.
                Assert.Equal("11,080", pages[0].Cells["I6"]);
                Assert.Equal(new[] { "1,080", "(200)" }, new[] { pages[0].Cells["H6"], pages[0].Cells["H7"] });   // 消費税: 伝票内税の請求先だけ括弧
                Assert.Equal("T013C", pages[5].Cells["B5"]);
            }
        }

        // 請求毎外税の請求先: 鑑の得意先行・現場行の合計は消費税を含む
        [Fact]
        public void CoverRowsOfATaxPerInvoiceCustomerCarryTaxInTheirTotals()
        {
            string k = FK01.gstrKaiCd;
            Db.Exec("DELETE FROM M33_GENBA WHERE KAISYA_CD = @p0 AND TOKSK_CD = 'T013D'", k);
            // T013E has billing code T013D, so its sales print on T013D's invoice as a separate
            // customer row.
            Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_KM, SEQSK_CD, TAX_PROC_FL) VALUES (@p0, 'T013D', '西建設', 'ﾆｼ', 'T013D', 0), (@p0, 'T013E', '西工務店', 'ﾆｼ', 'T013D', 0)", k);
            Db.Exec("INSERT INTO M33_GENBA (KAISYA_CD, TOKSK_CD, GENBA_CD, GENBA_NM1) VALUES (@p0, 'T013D', 'G1', '札幌駅前工事'), (@p0, 'T013D', 'G2', '旭川倉庫')", k);
            Db.Exec("INSERT INTO LU10_SEIQ (KAISYA_CD, SEQSK_CD, SIME_YMD, EIG_TNT_CD, URI_KIN, IKKATUZEI, KONZAN) VALUES (@p0, 'T013D', @p1, '0131', 18700, 1700, 18700)", k, SIME);
            // Two T013D slips for sites G1 (10000) and G2 (5000), and one T013E slip with no site.
            Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIME_YMD, SEQSK_CD, TOKSK_CD, GENBA_CD, TAX_PROC_FL) VALUES " +
                    "(@p0, 130011, 130011, '20240610', @p1, 'T013D', 'T013D', 'G1', 0), (@p0, 130012, 130012, '20240611', @p1, 'T013D', 'T013D', 'G2', 0), (@p0, 130013, 130013, '20240612', @p1, 'T013D', 'T013E', '', 0)", k, SIME);
            Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_NM1, SUR, TANKA, KIN, ZEIOFF, IKKATUZEI, KAZEI_CD, ZEIRIT) VALUES " +
                    "(@p0, 130011, 1, 1, 'ロープ', 1, 10000, 10000, 10000, 1000, '13', 10), (@p0, 130012, 1, 1, 'シート', 1, 5000, 5000, 5000, 500, '13', 10), (@p0, 130013, 1, 1, 'コーン', 1, 2000, 2000, 2000, 200, '13', 10)", k);
            using (var frm = Issue(null, "T013D"))
            {
                var c = Pages(frm)[0].Cells;
                // Finds the cell holding the caption, takes its row by dropping the first letter
                // of the address, and joins columns E, F and G of that row.
                string Row(string caption)
                {
                    var r = c.First(x => x.Value == caption).Key.Substring(1);
                    return string.Join("/", new[] { "E", "F", "G" }.Select(col => c.TryGetValue(col + r, out var v) ? v : ""));
                }
                // 10,000 + 5,000 = 15,000 before tax, 1,500 tax, 16,500 with tax.
                Assert.Equal("15,000/1,500/16,500", Row("【西建設】"));
                Assert.Equal("10,000/1,000/11,000", Row("<札幌駅前工事 合計 >"));
                Assert.Equal("5,000/500/5,500", Row("<旭川倉庫 合計 >"));
                Assert.Equal("2,000/200/2,200", Row("【西工務店】"));
            }
        }

        [Fact]
        public void NothingChosenSaysSo()
        {
            // Nothing is ticked, so F10 shows one message box, which the timer closes and records.
            using (Issue(null)) { }
            Assert.Equal(new[] { "発行する請求先がありません。" }, msgs.ToArray());
        }
    }
}
