/*
 * Runs the sales-line list form against database rows that the constructor seeds, then checks the
 * grid it fills. The constructor clears slip numbers 180000 to 180099 and T018 customers, then
 * inserts two customers, four slips with five lines and two payment applications. It also starts a
 * timer that records and closes every message box. Each test calls List, which sets the period and
 * column names, lets the test adjust other inputs, clicks F5 and reads the sheet back as text.
 * msgs then holds whatever the form told the user.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MiteRio.CS.Tests
{
    public class FRM_LU01_001Test : IDisposable
    {
        readonly List<string> msgs = new List<string>();
        readonly Timer tmr = new Timer { Interval = 50 };

        public FRM_LU01_001Test()
        {
            Db.Start();
            string k = FK01.gstrKaiCd;
            foreach (var t in new[] { "D11_URI_HD", "D12_URI_BD" })
                Db.Exec("DELETE FROM " + t + " WHERE KAISYA_CD = @p0 AND DATA_NO BETWEEN 180000 AND 180099", k);
            Db.Exec("DELETE FROM D73_NYUKN_KESI WHERE KAISYA_CD = @p0 AND URI_DATA_NO BETWEEN 180000 AND 180099", k);
            Db.Exec("DELETE FROM M32_TOKSK WHERE KAISYA_CD = @p0 AND TOKSK_CD LIKE 'T018%'", k);
            Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_RM) VALUES (@p0, 'T018A', 'あ建設'), (@p0, 'T018B', 'い工業')", k);
            // 180001 B 07/05、180002 A 07/20 (伝票内税)、180003 A 07/10 (2 行)、180004 A 08/01 (期間外)
            Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, TAX_PROC_FL) VALUES " +
                    "(@p0, 180001, 180001, '20240705', 'T018B', 1), (@p0, 180002, 180002, '20240720', 'T018A', 2), (@p0, 180003, 180003, '20240710', 'T018A', 1), (@p0, 180004, 180004, '20240801', 'T018A', 1)", k);
            // ZEI and IKKATUZEI differ on slips 180001 and 180003, so the per-slip and per-line
            // tax-included modes give different amounts.
            Db.Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_NM1, SUR, TANKA, KIN, ZEIOFF, ZEI, IKKATUZEI) VALUES " +
                    "(@p0, 180001, 1, 1, 'ロープ', 1, 1000, 1000, 1000, 100, 101), (@p0, 180002, 1, 1, 'シート', 1, 1100, 1100, 1000, 100, 100)," +
                    "(@p0, 180003, 1, 1, 'コーン', 2, 500, 1000, 1000, 100, 99), (@p0, 180003, 2, 2, '安全帯', 1, 3000, 3000, 3000, 300, 300), (@p0, 180004, 1, 1, 'ポール', 1, 100, 100, 100, 10, 10)", k);
            Db.Exec("INSERT INTO D73_NYUKN_KESI (KAISYA_CD, NYUKN_DATA_NO, URI_DATA_NO, URI_MEI_SEQ, KESI_KIN) VALUES (@p0, 1, 180001, 1, 1101), (@p0, 1, 180003, 1, 500)", k);
            // A modal message box runs its own message loop, and this timer still ticks there
            // every 50 ms. The box is found by type name, and its text is read from a private
            // field before it is closed.
            tmr.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                    if (f.GetType().Name == "MessageBoxForm")
                    {
                        msgs.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
                        f.Close();
                    }
            };
            tmr.Start();
        }

        public void Dispose() => tmr.Dispose();

        // 7 月の売上を PI_Hyoji の列で一覧し、行ごとの列の文字を " | " でつないで返す
        static List<string> List(string PI_Hyoji, Action<FRM_LU01_001> PI_Set = null, string PI_To = "20240731")
        {
            using (var frm = new FRM_LU01_001())
            {
                frm.Show();
                frm.txtDenYmdFr.Value = new DateTime(2024, 7, 1);
                frm.txtDenYmdTo.Value = DateTime.ParseExact(PI_To, "yyyyMMdd", null);
                frm.txtHyoji.Text = PI_Hyoji;
                // PI_Set runs after the standard inputs, so it can override any of them, for
                // example the start date.
                PI_Set?.Invoke(frm);
                frm.btnF5.PerformClick();
                var sht = frm.spdList_Sheet1;
                // The first returned entry is the header built from column labels, so a sheet with
                // no columns yields a single empty string.
                var lst = new List<string> { string.Join(" | ", Enumerable.Range(0, sht.ColumnCount).Select(c => sht.Columns[c].Label)) };
                lst.AddRange(Enumerable.Range(0, sht.RowCount).Select(r => string.Join(" | ", Enumerable.Range(0, sht.ColumnCount).Select(c => sht.Cells[r, c].Text))));
                return lst;
            }
        }

        [Fact]
        public void ListsSalesLinesOfAPeriodByCustomerThenDateWithTheChosenColumns()
        {
            // Slip 180004 falls after the period end and is left out. Rows are ordered by customer
            // code, then by sales date.
            Assert.Equal(new[] { "得意先ｺｰﾄﾞ | 得意先略名 | 売上日 | 品名 | 数量 | 金額 | 売上年月",
                                 "T018A | あ建設 | 2024/07/10 | コーン | 2.00 | 1,000 | 2024/07",
                                 "T018A | あ建設 | 2024/07/10 | 安全帯 | 1.00 | 3,000 | 2024/07",
                                 "T018A | あ建設 | 2024/07/20 | シート | 1.00 | 1,000 | 2024/07",
                                 "T018B | い工業 | 2024/07/05 | ロープ | 1.00 | 1,000 | 2024/07" },
                         List("得意先ｺｰﾄﾞ,得意先略名,売上日,品名,数量,金額,売上年月").ToArray());
            Assert.Empty(msgs);
        }

        [Fact]
        public void FirstSortKeyOffersNoBlankAndLaterKeysMayBeBlank()
        {
            // With the first key set to sales date, lines come out by date: 180001, then both
            // lines of 180003, then 180002.
            Assert.Equal(new[] { "品名", "ロープ", "コーン", "安全帯", "シート" }, List("品名", f =>
            {
                Assert.DoesNotContain("", f.cboKey[1].Items.Cast<string>());
                f.cboKey[1].SelectedItem = "売上日";
                f.cboKey[2].SelectedItem = "";
            }).ToArray());
            // 現場は得意先ごと (同じ現場ｺｰﾄﾞの得意先が交ざらない)
            Assert.Equal(new[] { "得意先ｺｰﾄﾞ", "T018A", "T018A", "T018A", "T018B" }, List("得意先ｺｰﾄﾞ", f => f.cboKey[1].SelectedItem = "現場").ToArray());
            Assert.Empty(msgs);
        }

        [Fact]
        public void TaxIncludedAmountsBySlipOrByLine()
        {
            // 伝票単位: 税抜 + 一括税 (内税の伝票は金額のまま)、行単位: 税抜 + 行の税
            Assert.Equal(new[] { "金額", "1,099", "3,300", "1,100", "1,101" }, List("金額", f => f.chkZeiKomi.Checked = true).ToArray());
            Assert.Equal(new[] { "金額", "1,100", "3,300", "1,100", "1,100" }, List("金額", f => { f.chkZeiKomi.Checked = true; f.radZeiGyou.Checked = true; }).ToArray());
        }

        [Fact]
        public void UnappliedAmountsComeFromTheWorkTableAndFilterTheLines()
        {
            Assert.Equal(new[] { "品名 | 未消込額", "コーン | 599", "安全帯 | 3,300", "シート | 1,100", "ロープ | 0" }, List("品名,未消込額").ToArray());
            Assert.Equal(new[] { "品名", "ロープ" }, List("品名", f => f.chkKesiZan.Checked = false).ToArray());
            Assert.Equal(new[] { "品名", "コーン", "安全帯", "シート" }, List("品名", f => f.chkKesiAll.Checked = false).ToArray());
        }

        [Fact]
        public void UndefinedColumnLabelShowsTheModulesMessage()
        {
            // An unknown label still gets a column that stays empty on every row, and exactly one
            // message is shown for it.
            Assert.Equal(new[] { "品名 | 在庫数", "コーン | ", "安全帯 | ", "シート | ", "ロープ | " }, List("品名,在庫数").ToArray());
            Assert.Equal(new[] { "在庫数は定義されていません" }, msgs.ToArray());
        }

        [Fact]
        public void NoLinesSaysSo()
        {
            // Starting the period after the last matching slip leaves no lines. The sheet then has
            // no columns, so even the header is an empty string.
            Assert.Equal(new[] { "" }, List("品名", f => f.txtDenYmdFr.Value = new DateTime(2024, 7, 21)).ToArray());
            Assert.Equal(new[] { "該当するデータがありません。" }, msgs.ToArray());
        }
    }
}
