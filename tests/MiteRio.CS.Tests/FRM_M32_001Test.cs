/*
 * Tests the customer registration form, in both its list view and its detail view, against
 * customers seeded with codes starting T20. The constructor grants the input user a permission
 * value for M32 and seeds offices, a sales staff member, a collection method and three customers.
 * T20C belongs to another office and names T20A as its billing party. A timer records each message
 * box and answers Yes, and hands any other open form to the replaceable answer delegate. Helpers
 * show the list and wait for the display and update workers, edit cells through the form's
 * editors, and read customers back through CLS_M32_Toksk.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.CS.Tests
{
    // 得意先登録 (M32, 020 FRM_M32_001)
    public class FRM_M32_001Test : IDisposable
    {
        const BindingFlags F = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        readonly FRM_M32_001 frm;
        readonly List<string> msgs = new List<string>();
        readonly System.Windows.Forms.Timer tmr = new System.Windows.Forms.Timer { Interval = 50 };
        /// <summary>
        /// The default ignores every form; a test replaces it to fill in a dialog and return true.
        /// </summary>
        Func<Form, bool> answer = f => false;   // メッセージ以外の画面 (複写のコード入力) に答える

        public FRM_M32_001Test()
        {
            Db.Start();
            // The upsert makes the permission hold whether or not a row for this user already
            // exists.
            Db.Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KENGEN) VALUES (@p0, @p1, 'M32', 15) ON CONFLICT (KAISYA_CD, TAN_CD, PG_ID) DO UPDATE SET KENGEN = 15", FK01.gstrKaiCd, FK01.gstrInpMan);
            // Only test customers are deleted here; the other seed rows use ON CONFLICT DO
            // NOTHING, so reruns do not fail on duplicates.
            Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'T20%'");
            Db.Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@p0, @p1, '本社'), (@p0, 'T2', '支店') ON CONFLICT DO NOTHING", FK01.gstrKaiCd, FK01.gstrInpJigyou);
            Db.Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM) VALUES (@p0, 'T20', '営業二郎', '二郎') ON CONFLICT DO NOTHING", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM) VALUES (@p0, 'T20', 1, '振込') ON CONFLICT DO NOTHING", FK01.gstrKaiCd);
            string cols = "KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SEQSK_CD, OYA_FL, EIG_TNT_CD, JIGYOU_CD, SIME_TYPE, TAX_PROC_FL, KAISYU_CD1, TRK_YMD, MNT_YMD";
            // T20A and T20B are their own billing parties in the login office, while T20C, in
            // office T2, is billed to T20A.
            Db.Exec($"INSERT INTO M32_TOKSK ({cols}) VALUES (@p0, 'T20A', '青山建設', '青山', 'T20A', 1, 'T20', @p1, 0, 0, 'T20', '2026/12/01 09:00:00', '2026/12/01 09:00:00')," +
                    $" (@p0, 'T20B', '北野工務店', '北野', 'T20B', 1, 'T20', @p1, 2, 4, 'T20', '2026/12/01 09:00:00', '2026/12/01 09:00:00')," +
                    $" (@p0, 'T20C', '青山横浜', '青横', 'T20A', 0, 'T20', 'T2', 0, 0, 'T20', '2026/12/01 09:00:00', '2026/12/01 09:00:00')", FK01.gstrKaiCd, FK01.gstrInpJigyou);
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            // メッセージボックスは本文を記録して「はい」/OK で閉じる
            var tMsg = typeof(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm");
            tmr.Tick += (s, e) =>
            {
                foreach (Form f in new List<Form>(Application.OpenForms.Cast()))
                    if (f.GetType() == tMsg)
                    {
                        msgs.Add((string)tMsg.GetField("msgbox_text", F).GetValue(f));
                        // Setting DialogResult closes the box, and Yes lets confirmation prompts
                        // such as delete go ahead.
                        f.DialogResult = DialogResult.Yes;
                    }
                    else if (answer(f)) { }
            };
            tmr.Start();
            frm = new FRM_M32_001();
            frm.Show();
            Application.DoEvents();
        }

        public void Dispose()
        {
            tmr.Stop();
            frm.Dispose();
        }

        T Get<T>(string name) => (T)typeof(FRM_M32_001).GetField(name, F).GetValue(frm);
        object Call(string name, params object[] args) => typeof(FRM_M32_001).GetMethod(name, F).Invoke(frm, args);
        /// <summary>
        /// The sheet is taken from spdMaster's active sheet on each access.
        /// </summary>
        SheetView Sht => Get<FpSpread>("spdMaster").ActiveSheet;

        // 表示・登録のバックグラウンド処理が終わるまで待つ
        void Wait()
        {
            // Loops up to 200 rounds of 20 ms while either worker is busy or the form is disabled.
            for (int i = 0; i < 200 && (Get<System.ComponentModel.BackgroundWorker>("bgWorkerHyoji").IsBusy
                || Get<System.ComponentModel.BackgroundWorker>("bgWorkerKousin").IsBusy || !frm.Enabled); i++)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Application.DoEvents();
        }

        void ShowList(string joken)
        {
            Get<Ctl_GcColorText>("txtJoken").Text = joken;
            // FncShowItiran starts the display, and Wait lets its worker finish before the sheet
            // is read.
            Call("FncShowItiran");
            Wait();
        }

        List<string> Codes()
        {
            var lst = new List<string>();
            // Column 2 holds the code, and the blank new row yields "".
            for (int r = 0; r < Sht.RowCount; r++) lst.Add(Sht.Cells[r, 2].Text);
            return lst;
        }

        // 一覧のセルにエディタから入力する
        void Input(int row, int col, string text)
        {
            Call("ShowEditor", row, col);
            var ed = Get<Control>("m_curEditor");
            // Combo editors are set by selecting the item whose key matches text through
            // FK04_GetComboSelectIndex; all other editors take the text directly.
            if (ed is GrapeCity.Win.Editors.GcComboBox cbo) FK04.FK04_GetComboSelectIndex((Ctl_GcColorCombo)cbo, text, true, -1, 0);
            else ed.Text = text;
            Call("HideEditor", false);
        }

        string DbVal(string cd, string col)
        {
            var cls = new CLS_M32_Toksk(ref FK01.gcnnMain);
            string err = "";
            var all = MstDef.defFindSiyoKbn.All;
            // A nonzero result from GetOneToksk gives null, which tests use to prove that a code
            // was not saved.
            if (cls.GetOneToksk(cd, ref err, ref all) != 0) return null;
            // The field is looked up by name on gtypToksk, so col must match one of its public
            // fields, such as NM1 or SIME_TYPE.
            return Convert.ToString(typeof(CLS_M32_Toksk.gtypToksk).GetField(col).GetValue(cls.myData));
        }

        [Fact]
        public void ListsAndFiltersCustomers()
        {
            ShowList("T20");
            Assert.Equal(new[] { "T20A", "T20B", "" }, Codes());                  // 事業所 (ログインの事業所) で絞る。最後は新規行
            Assert.Equal("北野工務店", Sht.Cells[1, 3].Text);
            // T20B was seeded with SIME_TYPE 2 and TAX_PROC_FL 4, which appear here as display
            // texts in columns 29 and 43.
            Assert.Equal("都度請求", Sht.Cells[1, 29].Text);
            Assert.Equal("行毎外税", Sht.Cells[1, 43].Text);
            // F10 の絞込み画面で都度請求だけにする
            using (var dlg = new FRM_M32_002())
            {
                dlg.Show(frm);
                ((CheckBox[])typeof(FRM_M32_002).GetField("m_chk", F).GetValue(dlg))[1].Checked = true;
                dlg.DialogResult = DialogResult.OK;
                dlg.Close();
            }
            Assert.True(Get<CheckBox>("chkFindSimeTudo").Checked);
            ShowList("T20");
            Assert.Equal(new[] { "T20B", "" }, Codes());
        }

        [Fact]
        public void DetailChangesNameAndClosingTypeAndReadsBack()
        {
            Call("ShowKobetuPanel", "T20A");
            Get<Ctl_GcColorText>("txtNm1").Text = "青山工業";
            // The combos are chosen by code: closing type 2 and tax handling 4.
            FK04.FK04_GetComboSelectIndex(Get<Ctl_GcColorCombo>("cboSimeType"), "2", true, -1, 0);
            FK04.FK04_GetComboSelectIndex(Get<Ctl_GcColorCombo>("cboTaxProcFl"), "4", true, -1, 0);
            frm.btnF5.PerformClick();
            Wait();
            Assert.Empty(msgs);
            Assert.Equal("青山工業", DbVal("T20A", "NM1"));
            Assert.Equal("Tudo", DbVal("T20A", "SIME_TYPE"));
            Assert.Equal("0", DbVal("T20A", "SIME_YMD1"));                          // 都度は締日 0
            // Reading back after the save shows the counter label and the new name.
            Assert.Equal("1回", Get<Label>("lblCnter").Text);                        // 読み直した
            Assert.Equal("青山工業", Get<Ctl_GcColorText>("txtNm1").Text);
        }

        [Fact]
        public void DetailAddNeedsSalesStaffOwnOfficeAndCollectionMethod()
        {
            // F8 opens an empty detail, and Enter on the code switches it to new mode for T20V.
            frm.btnF8.PerformClick();                                                       // 空の個別画面
            var txtCd = Get<Ctl_GcColorText>("txtCd");
            txtCd.Text = "T20V";
            typeof(Control).GetMethod("OnKeyDown", F).Invoke(txtCd, new object[] { new KeyEventArgs(Keys.Enter) });
            Assert.Equal("新規", Get<Label>("lblMode").Text);
            Get<Ctl_GcColorText>("txtNm1").Text = "港運輸";
            Get<Ctl_GcColorText>("txtRm").Text = "港";
            frm.btnF5.PerformClick();
            Wait();
            // Each save fixes one problem at a time: first the missing sales staff, then office
            // T2, which this user may not change. Last comes the missing collection method, which
            // also moves focus to txtKaisyuCd1.
            Get<Ctl_GcCdBox>("txtEigTntCd").Text = "T20";                                 // 入力者を営業担当にしない
            var cboJigyou = Get<Ctl_GcColorCombo>("cboJigyou");
            FK04.FK04_GetComboSelectIndex(cboJigyou, "T2", true, -1, 0);
            frm.btnF5.PerformClick();
            Wait();
            FK04.FK04_GetComboSelectIndex(cboJigyou, FK01.gstrInpJigyou, true, -1, 0);
            frm.btnF5.PerformClick();
            Wait();
            Assert.Equal(new[] { "営業担当者を入力して下さい。", "他事業所データの変更権限がないので登録できません", "締日１の回収方法を指定してください" }, msgs);
            Assert.Same(Get<Ctl_GcCdBox>("txtKaisyuCd1"), frm.ActiveControl);
            Assert.Null(DbVal("T20V", "CD"));
            Get<Ctl_GcCdBox>("txtKaisyuCd1").Text = "T20";
            frm.btnF5.PerformClick();
            Wait();
            // No new message appears, which shows the fourth save went through.
            Assert.Equal(3, msgs.Count);
            Assert.Equal("T20", DbVal("T20V", "KAISYU_CD1"));
            Assert.Equal("T20", DbVal("T20V", "EIG_TNT_CD"));
            Assert.Equal("二郎", Get<Label>("lblEigTntRm").Text);                          // 読み直して担当者の略名を出す
        }

        [Fact]
        public void AddsInListAndCopiesInListAndDetail()
        {
            ShowList("T20");
            int r = Sht.RowCount - 1;
            Input(r, 2, "T20N");
            Input(r, 3, "新規商事");
            // Columns 21 and 34 take staff and collection method codes. Filling in the staff fills
            // its short name in column 22, and the billing party in column 27 defaults to the
            // row's own code.
            Input(r, 21, "T20");
            Input(r, 34, "T20");                                                     // 月締の回収方法
            Assert.Equal("二郎", Sht.Cells[r, 22].Text);                               // 担当者の略名
            Assert.Equal("T20N", Sht.Cells[r, 27].Text);                              // 請求先は自分
            Sht.SetActiveCell(0, 3);
            // With row 0 active, F11 copies T20A into the new row, which is then second from last;
            // only its code is changed.
            frm.btnF11.PerformClick();                                                      // T20A を新規行へ複写
            int c = Sht.RowCount - 2;
            Assert.Equal("青山建設", Sht.Cells[c, 3].Text);
            Input(c, 2, "T20D");
            frm.btnF5.PerformClick();
            Wait();
            Assert.Empty(msgs);
            Assert.Equal("新規商事", DbVal("T20N", "NM1"));
            // The short name was left empty, so it is taken from the name.
            Assert.Equal("新規商事", DbVal("T20N", "RM"));                             // 略名は名称から
            Assert.Equal("T20", DbVal("T20N", "EIG_TNT_CD"));
            Assert.Equal("青山建設", DbVal("T20D", "NM1"));
            Assert.Equal(new[] { "T20A", "T20B", "T20D", "T20N", "" }, Codes());        // 登録後に読み直した

            Call("ShowKobetuPanel", "T20B");
            // The copy prompt is a FRM_M32_004 dialog. The delegate gives it the new code and OK
            // on the next timer tick.
            answer = f =>
            {
                if (!(f is FRM_M32_004 d)) return false;
                d.txtNewTokskCd.Text = "T20E";
                d.DialogResult = DialogResult.OK;
                return true;
            };
            frm.btnF11.PerformClick();
            Assert.Equal("新規", Get<Label>("lblMode").Text);
            frm.btnF5.PerformClick();
            Wait();
            Assert.Equal("北野工務店", DbVal("T20E", "NM1"));
            // The copy's billing party becomes its own new code rather than the source's.
            Assert.Equal("T20E", DbVal("T20E", "SEQSK_CD"));
        }

        [Fact]
        public void DeletesInDetailAndInList()
        {
            Call("ShowKobetuPanel", "T20B");
            // F9 asks for confirmation, which the timer answers Yes; after the delete the detail
            // is cleared.
            frm.btnF9.PerformClick();
            Assert.Equal("表示中の得意先を削除してもよろしいですか？", msgs[0]);
            Assert.Null(DbVal("T20B", "CD"));
            Assert.Equal("", Get<Ctl_GcColorText>("txtCd").Text);

            // Back in the list, the delete check on row 0 is set and CheckCellClicked is called
            // directly, because setting Value raises no click.
            Call("ShowItiranPanel", false);
            ShowList("T20");
            Sht.Cells[0, 1].Value = true;                                            // T20A の削除にチェック
            Sht.SetActiveCell(0, 1);
            Call("CheckCellClicked");
            frm.btnF5.PerformClick();
            Wait();
            Assert.Equal(new[] { "表示中の得意先を削除してもよろしいですか？" }, msgs);
            Assert.Null(DbVal("T20A", "CD"));
        }

        [Fact]
        public void EmptyRequiredFieldStopsSaveWithMessageAndFocus()
        {
            ShowList("T20");
            int r = Sht.RowCount - 1;
            Input(r, 2, "T20N");
            frm.btnF5.PerformClick();
            Wait();
            Assert.Equal(new[] { "得意先名を入力して下さい。" }, msgs);
            // The failed save leaves the current cell on the name column with the list text editor
            // open.
            Assert.Equal(3, Get<int>("m_curCol"));
            Assert.Same(Get<Ctl_GcColorText>("txtItiranStr"), Get<Control>("m_curEditor"));
            Assert.Null(DbVal("T20N", "CD"));

            msgs.Clear();
            Call("ShowKobetuPanel", "T20A");
            // In the detail, clearing the short name blocks the save and puts focus on that box.
            Get<Ctl_GcColorText>("txtRm").Text = "";
            frm.btnF5.PerformClick();
            Wait();
            Assert.Equal(new[] { "得意先略名を入力して下さい。" }, msgs);
            Assert.Same(Get<Ctl_GcColorText>("txtRm"), frm.ActiveControl);
        }

        [Fact]
        public void ListChecksDuplicateCodeBillingPartyInUseAndChangedCounter()
        {
            ShowList("T20");
            int r = Sht.RowCount - 1;
            // T20C is not listed under the login office, but it still counts as an existing code.
            Input(r, 2, "T20C");                                                      // 別の事業所にある既存のコード
            Input(r, 3, "重複");
            frm.btnF5.PerformClick();
            Wait();
            Assert.StartsWith("指定されたｺｰﾄﾞは既に登録されています。", msgs[0]);

            ShowList("T20");
            msgs.Clear();
            // Column 26 is set to 0 and column 27 to T20B on T20A. Because T20C names T20A as its
            // billing party, the save is refused and the message names T20C.
            Input(0, 26, "0");                                                        // T20A を請求先に使わない (T20C の請求先)
            Input(0, 27, "T20B");
            frm.btnF5.PerformClick();
            Wait();
            Assert.StartsWith("この得意先は\r\nT20C\r\nで請求先に指定されています", msgs[0]);

            ShowList("T20");
            msgs.Clear();
            Input(1, 3, "北野建設");
            // Bumping CNTER makes the row differ from what the list read, so the save is rejected
            // and the stored name stays unchanged.
            Db.Exec("UPDATE M32_TOKSK SET CNTER = CNTER + 1 WHERE TOKSK_CD = 'T20B'");   // 他の端末で更新
            frm.btnF5.PerformClick();
            Wait();
            Assert.StartsWith("他の端末または他の処理から更新処理が行われています。", msgs[0]);
            Assert.Equal("北野工務店", DbVal("T20B", "NM1"));
        }

        [Fact]
        public void ListRejectsOneDaijinSubCodeOnTwoNewRows()
        {
            ShowList("T20");
            // m_canUseDaijin is a static field of MDL_M32_Main; setting it turns on the sub-code
            // checks for this form.
            MDL_M32_Main.m_canUseDaijin = true;                                         // 会計連動: 大臣
            foreach (var cd in new[] { "T20N", "T20M" })
            {
                int r = Sht.RowCount - 1;
                Input(r, 2, cd);
                Input(r, 3, "新規商事");
                Input(r, 21, "T20");
                Input(r, 34, "T20");
                // Both new rows get the same sub code D1 in column 59. The check names the first
                // row's customer, and T20M is not saved.
                Sht.Cells[r, 59].Text = "D1";
            }
            frm.btnF5.PerformClick();
            Wait();
            Assert.Equal(new[] { "大臣補助「D1」は他の得意先「T20N」で既に使用されています" }, msgs);
            Assert.Null(DbVal("T20M", "CD"));
        }
    }

    static class FormsExt
    {
        /// <summary>
        /// Yields each form of a FormCollection typed as Form. Callers copy the result into a List
        /// before closing forms, and Application.OpenForms.Cast() with no type argument binds to
        /// this method.
        /// </summary>
        public static IEnumerable<Form> Cast(this FormCollection c)
        {
            foreach (Form f in c) yield return f;
        }
    }
}
