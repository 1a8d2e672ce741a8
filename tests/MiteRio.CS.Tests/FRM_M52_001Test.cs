/*
 * xUnit tests that drive the product registration form through its own controls and function-key
 * buttons against a seeded database. The constructor seeds a permission row, reference data,
 * operating settings and one product, T21A, after removing any product coded T21*. It then starts
 * a timer that records and dismisses message boxes, opens the form, picks office T5 and presses
 * F10 to fill the list. Tests reach private fields through Get and pump the message loop after
 * each action so the form's handlers run before the asserts. xUnit builds a new instance for each
 * test, and Dispose stops the timer and disposes the form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.CS.Tests
{
    // 商品登録 (M52, 021 FRM_M52_001)
    public class FRM_M52_001Test : IDisposable
    {
        /// <summary>
        /// Used for every reflection lookup, so private as well as public instance members of the
        /// form and of the message box type are found.
        /// </summary>
        const BindingFlags F = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        readonly FRM_M52_001 frm;
        /// <summary>
        /// Texts of the message boxes the timer closed, in order; tests check both the wording and
        /// how many boxes the form raised.
        /// </summary>
        readonly List<string> msgs = new List<string>();
        /// <summary>
        /// Ticks every 50 ms, so a modal box opened by a button click is answered while the test's
        /// call is still waiting for it to return.
        /// </summary>
        readonly Timer tmr = new Timer { Interval = 50 };

        public FRM_M52_001Test()
        {
            Db.Start();
            // Upserted so the current company and user hold a permission row for M52 however often
            // the tests run.
            Db.Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KENGEN) VALUES (@p0, @p1, 'M52', 15) ON CONFLICT (KAISYA_CD, TAN_CD, PG_ID) DO UPDATE SET KENGEN = 15", FK01.gstrKaiCd, FK01.gstrInpMan);
            // Removes T21* products left by earlier runs, so each test starts with only T21A
            // listed.
            Db.Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'T21%'");
            // Reference rows use ON CONFLICT DO NOTHING so a row that already exists is kept as it
            // is.
            Db.Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@p0, 'T5', '商品支店') ON CONFLICT DO NOTHING", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO M62_HIN_SYU (KAISYA_CD, HIN_SYU_CD, HIN_SYU_NM) VALUES (@p0, '01', '販売') ON CONFLICT DO NOTHING", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO M01_KAZEI_HD (KAZEI, KAZEI_RM) VALUES ('T1', '課税T'), ('T2', '非課税T') ON CONFLICT DO NOTHING");
            Db.Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@p0, '1', 'T21', '足場T') ON CONFLICT DO NOTHING", FK01.gstrKaiCd);
            // Deleted with no company filter and inserted again, so a new row's defaults come only
            // from these four values: KAZEI_URI_CD T1 and KAZEI_SIR_CD T2 come back as the names
            // 課税T and 非課税T.
            Db.Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'C15' AND UNYO_KEY IN ('GENKA_HOU', 'TANA_HOU', 'KAZEI_URI_CD', 'KAZEI_SIR_CD')");
            Db.Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, UNYO_VAL) VALUES (@p0, 'C15', '', 'GENKA_HOU', '1'), (@p0, 'C15', '', 'TANA_HOU', '3'), " +
                    "(@p0, 'C15', '', 'KAZEI_URI_CD', 'T1'), (@p0, 'C15', '', 'KAZEI_SIR_CD', 'T2')", FK01.gstrKaiCd);
            // The only listed product; the add, save and delete tests count rows relative to it.
            Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, HIN_BNR_CD1, JIGYOU_CD, HURI_TNK_NUKI, TRK_YMD, MNT_YMD) " +
                    "VALUES (@p0, 'T21A', '単管パイプ', '単管', 'T21', 'T5', 1200, '2026/12/01 09:00:00', '2026/12/01 09:00:00')", FK01.gstrKaiCd);
            var tMsg = typeof(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm");
            tmr.Tick += (s, e) =>
            {
                // The open forms are copied first so that closing a box cannot change the
                // collection being walked.
                foreach (Form f in new List<Form>(Application.OpenForms.Cast()))
                    if (f.GetType() == tMsg)
                    {
                        msgs.Add((string)tMsg.GetField("msgbox_text", F).GetValue(f));
                        // Setting DialogResult ends the modal box as if OK were pressed, and the
                        // code that showed it goes on.
                        f.DialogResult = DialogResult.OK;
                    }
            };
            // Started before the form exists, so boxes raised while the form loads or lists are
            // also caught.
            tmr.Start();
            frm = new FRM_M52_001();
            frm.Show();
            FK04.FK04_GetComboSelectIndex(Get<Ctl_GcColorCombo>("cboItiranJigyou"), "T5", true, -1, 0);   // 支店の商品
            // After F10 the list holds T21A and its detail is shown, which every test relies on.
            frm.btnF10.PerformClick();
        }

        public void Dispose()
        {
            tmr.Stop();
            // The timer is stopped first so no tick runs against a disposed form.
            frm.Dispose();
        }

        /// <summary>
        /// A wrong field name ends in a null reference and a wrong type in an invalid cast, so a
        /// renamed control fails the test at once.
        /// </summary>
        T Get<T>(string name) => (T)typeof(FRM_M52_001).GetField(name, F).GetValue(frm);
        /// <summary>
        /// Read again on each use, so it reflects the sheet after a re-listing.
        /// </summary>
        SheetView Sht => Get<FpSpread>("spdMaster").ActiveSheet;
        void Focus(string name)
        {
            // Setting ActiveControl raises the enter events that fill the help line; DoEvents lets
            // queued handlers run before the assert.
            frm.ActiveControl = Get<Control>(name);
            Application.DoEvents();
        }
        void Spd(string on, EventArgs e)
        {
            // Invokes a protected handler such as OnKeyDown on the grid, so the grid's own key
            // handling runs as for a real key press.
            typeof(Control).GetMethod(on, F).Invoke(Get<FpSpread>("spdMaster"), new object[] { e });
            Application.DoEvents();
        }

        [Fact]
        public void ListsProducts()
        {
            Assert.Equal(1, Sht.RowCount);
            Assert.Equal("T21A", Sht.Cells[0, 3].Text);
            Assert.Equal("足場T", Sht.Cells[0, 5].Text);
            Assert.Equal("商品支店", Sht.Cells[0, 30].Text);
            Assert.Equal("単管パイプ", Get<Ctl_GcColorText>("txtNm1").Text);       // 個別に出す
        }

        [Fact]
        public void AddedRowHasDefaultsFromSettingsAndChosenOffice()
        {
            // F6 appends a row at the end, so with T21A at index 0 the new row is index 1.
            frm.btnF6.PerformClick();
            int r = Sht.RowCount - 1;
            Assert.Equal(2, Sht.RowCount);
            Assert.Equal("01", Sht.Cells[r, 9].Text);
            Assert.Equal("販売", Sht.Cells[r, 10].Text);
            Assert.Equal("T21", Sht.Cells[r, 4].Text);                          // 選んでいた行の分類
            Assert.Equal("足場T", Sht.Cells[r, 5].Text);
            Assert.Equal("T5", Sht.Cells[r, 29].Text);
            Assert.Equal("商品支店", Sht.Cells[r, 30].Text);
            Assert.Equal("移動平均", Sht.Cells[r, 41].Text);                     // 運用設定 GENKA_HOU
            Assert.Equal("在庫単価", Sht.Cells[r, 43].Text);
            Assert.Equal("課税T", Sht.Cells[r, 45].Text);
            Assert.Equal("非課税T", Sht.Cells[r, 47].Text);
            Assert.Equal("必要", Sht.Cells[r, 15].Text);
            Assert.Equal("四捨五入", Sht.Cells[r, 37].Text);
            Assert.Equal("新規", Get<Label>("lblMode").Text);
            Assert.Equal("非課税T", Get<Ctl_GcColorCombo>("cboKazeiSircd").Text);
        }

        [Fact]
        public void NameShowsHelpLineAndKanaReading()
        {
            frm.btnF6.PerformClick();
            Focus("txtNm1");
            Assert.StartsWith("【品名】必須入力です。", Get<Label>("lblSetumei").Text);
            // Kana typed into the name becomes a hiragana reading in txtKm and in column 7 of the
            // new row.
            Get<Ctl_GcColorText>("txtNm1").Text = "タンカン";
            Assert.Equal("たんかん", Get<Ctl_GcColorText>("txtKm").Text);
            Assert.Equal("たんかん", Sht.Cells[1, 7].Text);
            Focus("txtUriTnk1_NukiKihon");                                           // 基本料の売上単価１ (直した分岐)
            Assert.StartsWith("【[基本] 売上単価１】", Get<Label>("lblSetumei").Text);
            Focus("txtUriTnk1_NukiHi");
            Assert.Equal("", Get<Label>("lblSetumei").Text);                        // 日極は説明なし
        }

        [Fact]
        public void TicksAndUnticksSubAccountBox()
        {
            var chk = Get<Ctl_ColorCheck>("chkKariHjoFl");
            var txt = Get<Ctl_GcColorText>("txtYayoiKariHjo");
            Assert.True(txt.ReadOnly);
            // Ticking makes the sub-account text editable and reachable by Tab; the text goes
            // straight into column 68.
            chk.Checked = true;
            Assert.False(txt.ReadOnly);
            Assert.True(txt.TabStop);
            txt.Text = "H01";
            Assert.Equal("H01", Sht.Cells[0, 68].Text);
            // Unticking clears the text and the cell, makes the field read-only again and marks
            // the row as changed.
            chk.Checked = false;
            Assert.True(txt.ReadOnly);
            Assert.Equal("", txt.Text);
            Assert.Equal("", Sht.Cells[0, 68].Text);
            Assert.Equal("変更あり", Get<Label>("lblMode").Text);
        }

        [Fact]
        public void SavesNewProductAndListsItAgain()
        {
            frm.btnF6.PerformClick();
            Get<Ctl_GcColorText>("txtCd").Text = "T21N";
            // The first F5 fails on the missing name: one message, focus moved to the name field,
            // nothing saved.
            frm.btnF5.PerformClick();
            Assert.Equal(new[] { "品名を入力して下さい。" }, msgs);
            Assert.Same(Get<Ctl_GcColorText>("txtNm1"), frm.ActiveControl);
            Get<Ctl_GcColorText>("txtNm1").Text = "クランプ";
            Get<Ctl_GcColorNum>("txtHuriTnkNuki").Value = 330m;
            frm.btnF5.PerformClick();
            // The second F5 saves without any box, so msgs still holds one entry.
            Assert.Single(msgs);
            Assert.Equal(new[] { "T21A", "T21N" }, new[] { Sht.Cells[0, 3].Text, Sht.Cells[1, 3].Text });
            var ds = new DataSet();
            FK01.gcnnMain.ExecuteAdapter("SELECT HIN_NM, HURI_TNK_NUKI, GENKA_HOU, KAZEI_URICD, JIGYOU_CD, CNTER FROM M52_HIN WHERE HIN_CD = 'T21N'", ref ds, "");
            var row = ds.Tables[0].Rows[0];
            Assert.Equal("クランプ", row[0]);
            Assert.Equal(330m, row[1]);
            // GENKA_HOU 1 and KAZEI_URICD T1 come from the seeded settings, not from anything the
            // test typed.
            Assert.Equal(1, row[2]);
            Assert.Equal("T1", row[3]);
            Assert.Equal("T5", row[4]);
        }

        [Fact]
        public void ChangedRowStaysToSaveAfterClickingAnUnchangedRow()
        {
            Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_BNR_CD1, JIGYOU_CD, TRK_YMD, MNT_YMD) " +
                    "VALUES (@p0, 'T21B', 'クランプ', 'T21', 'T5', '2026/12/01 09:00:00', '2026/12/01 09:00:00')", FK01.gstrKaiCd);
            // Re-listing puts T21A at row 0 and T21B at row 1.
            frm.btnF10.PerformClick();
            Get<Ctl_GcColorText>("txtRm").Text = "単管改";                           // T21A の略名を変える
            // Moving to an unchanged row must keep the pending edit: the label stays 変更あり and F5
            // saves T21A's short name with no message.
            Spread.ClickCell(Get<FpSpread>("spdMaster"), 1, 3);    // 変更のない T21B の行
            Assert.Equal("クランプ", Get<Ctl_GcColorText>("txtNm1").Text);
            Assert.Equal("変更あり", Get<Label>("lblMode").Text);
            frm.btnF5.PerformClick();
            Assert.Empty(msgs);
            var ds = new DataSet();
            FK01.gcnnMain.ExecuteAdapter("SELECT HIN_RM FROM M52_HIN WHERE HIN_CD = 'T21A'", ref ds, "");
            Assert.Equal("単管改", ds.Tables[0].Rows[0][0]);
        }

        [Fact]
        public void DeletesTickedProductWithChangeCounterCheck()
        {
            Db.Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_BNR_CD1, JIGYOU_CD, TRK_YMD, MNT_YMD) " +
                    "VALUES (@p0, 'T21B', 'クランプ', 'T21', 'T5', '2026/12/01 09:00:00', '2026/12/01 09:00:00')", FK01.gstrKaiCd);
            frm.btnF10.PerformClick();
            Sht.SetActiveCell(0, 61);
            // Space on column 61 must leave its checkbox alone, since only the delete box in
            // column 2 changes from the list.
            Spd("OnKeyDown", new KeyEventArgs(Keys.Space));                          // 削除のほかのチェックは一覧で変えられない
            Assert.False((bool)Sht.Cells[0, 61].Value);
            Spread.ClickCell(Get<FpSpread>("spdMaster"), 1, 2);    // T21B の削除にチェック
            Assert.True((bool)Sht.Cells[1, 2].Value);
            // Bumping CNTER after the form read the row makes its copy stale, so F5 must stop with
            // exactly one conflict message.
            Db.Exec("UPDATE M52_HIN SET CNTER = CNTER + 1 WHERE HIN_CD = 'T21B'");   // 読んだ後に他の端末が更新
            frm.btnF5.PerformClick();
            Assert.StartsWith("他の端末または他の処理から更新処理が行われています。", Assert.Single(msgs));
            // Re-listing reads the current counter; ticking again and saving then deletes T21B
            // with no further message.
            frm.btnF10.PerformClick();
            Spread.ClickCell(Get<FpSpread>("spdMaster"), 1, 2);
            frm.btnF5.PerformClick();
            Assert.Single(msgs);
            Assert.Equal(1, Sht.RowCount);
            Assert.Equal("T21A", Sht.Cells[0, 3].Text);                              // チェックしない商品は残る
            var ds = new DataSet();
            FK01.gcnnMain.ExecuteAdapter("SELECT HIN_CD FROM M52_HIN WHERE HIN_CD IN ('T21A', 'T21B')", ref ds, "");
            Assert.Equal(1, ds.Tables[0].Rows.Count);
            Assert.Equal("T21A", ds.Tables[0].Rows[0][0]);
        }
    }
}
