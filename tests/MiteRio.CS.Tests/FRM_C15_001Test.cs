/*
 * Drives the C15 settings form end to end. Each test creates the form through StartUp.FindForm and
 * sends keys and clicks, either by calling protected handlers through reflection or by posting
 * WM_CHAR to the focused window. It then checks the grid, the message boxes and the values read
 * back through FK01. Tests that touch the database delete and insert their own C15_UNYO keys first
 * and delete them again in finally. Wait and a timer that answers message boxes keep background
 * workers and modal boxes from stalling the test thread.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.CS.Tests
{
    public class FRM_C15_001Test
    {
        /// <summary>
        /// Looks the field up by name on the object's runtime type, public or not. A name that is
        /// not found there makes GetField return null, so the call throws; a wrong T throws
        /// InvalidCastException.
        /// </summary>
        static T Field<T>(object o, string name) =>
            (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);

        /// <summary>
        /// xUnit builds a new instance for each test, so this runs before every test, while
        /// Db.Start initialises only once. The WindowsFormsSynchronizationContext lets
        /// BackgroundWorker post its completion events back to this thread, where the DoEvents
        /// calls in Wait run them.
        /// </summary>
        public FRM_C15_001Test()
        {
            Db.Start();
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
        }

        // 表示・更新のバックグラウンド処理が終わるまで待つ
        static void Wait(Form frm)
        {
            // Polls at most 200 times with 20 ms sleeps, about 4 seconds, while either worker is
            // busy. At the limit it returns without failing and leaves a late worker to the
            // assertions. The final DoEvents runs what was posted as the worker finished.
            for (int i = 0; i < 200 && (Field<BackgroundWorker>(frm, "bgWorkerHyoji").IsBusy || Field<BackgroundWorker>(frm, "bgWorkerKousin").IsBusy); i++)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Application.DoEvents();
        }

        // 開いたメッセージボックスの本文を残して閉じる
        static System.Windows.Forms.Timer AnswerMessages(List<string> PO_Msgs)
        {
            // MessageBox.Show runs its own modal loop, and that loop dispatches this WinForms
            // timer's Tick, so the timer can find and close the box. The text comes from a
            // non-public field, and setting DialogResult ends the modal loop. The caller must Stop
            // the returned timer.
            var tMsg = typeof(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm");
            var tmr = new System.Windows.Forms.Timer { Interval = 50 };
            tmr.Tick += (s, e) =>
            {
                // The open forms are copied into a list first, because closing a box changes
                // OpenForms while it is being walked.
                foreach (Form f in new List<Form>(Application.OpenForms.Cast()))
                    if (f.GetType() == tMsg)
                    {
                        PO_Msgs.Add((string)tMsg.GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
                        f.DialogResult = DialogResult.OK;
                    }
            };
            tmr.Start();
            return tmr;
        }

        // 文字キーを打つ: キーボードのフォーカスのある窓へ WM_CHAR を送り、メッセージループが配る
        static void TypeChar(char PI_Ch)
        {
            // Uses non-public types of the WinForms assembly to get the focused window handle and
            // queue a message to it. PostMessage only queues, so nothing arrives until DoEvents or
            // a modal loop pumps messages.
            Type tUi = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI"), tMsg = typeof(Control).Assembly.GetType("System.Windows.Forms.Msg");
            var h = (IntPtr)tUi.GetMethod("GetFocus", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, null);
            tUi.GetMethod("PostMessage", BindingFlags.Static | BindingFlags.NonPublic, null, new[] { typeof(IntPtr), tMsg, typeof(IntPtr), typeof(IntPtr) }, null)
                .Invoke(null, new object[] { h, Enum.ToObject(tMsg, 0x0102), (IntPtr)PI_Ch, IntPtr.Zero });
        }

        [Fact]
        public void StartOpensSettingsScreenWithDesignerRows()
        {
            // The form is never shown, so only what its constructor builds is checked, and no
            // database rows are needed.
            Type t = StartUp.FindForm("C15");
            Assert.Equal("FRM_C15_001", t.Name);
            using (var frm = (FRM_COM01_001)Activator.CreateInstance(t))
            {
                Assert.Equal("運用設定", frm.Controls.Find("lblFrmTitle", true)[0].Text);
                SheetView sht = Field<SheetView>(frm, "spdMain_Sheet1");
                Assert.Equal(83, sht.RowCount);
                Assert.Equal("KAISI_YMD", sht.Cells[0, 0].Value);
                Assert.Equal("SYANAI_SEIBI3_TITLE", sht.Cells[82, 0].Value);
                Assert.Equal("更新", frm.btnF5.Text);
            }
        }

        [Fact]
        public void FunctionKeyRunsItsProcessing()
        {
            var frm = (FRM_COM01_001)Activator.CreateInstance(StartUp.FindForm("C15"));
            frm.Show();
            // OnKeyDown is protected, so it is called by reflection on the form itself. DoEvents
            // runs whatever the key posted before the check.
            typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(frm, new object[] { new KeyEventArgs(Keys.F12) });
            Application.DoEvents();
            Assert.True(frm.IsDisposed || !frm.Visible);
        }
    
        [Fact]
        public void ShowsSettingsAndF5SavesAChangedOneThatIsReadBack()
        {
            // The FK01 globals are saved first because FK01_ReadSysUnyo below reloads them, and
            // finally puts them back.
            int intLineNo = FK01.gunyTAX_LAST_LINE_NO;
            string strKaisi = FK01.gunyKAISI_YMD;
            // Deleting first stops leftovers from a failed earlier run from changing what the form
            // shows. TAX_LAST_LINE_NO is not reinserted, so row 10 starts empty.
            Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY IN ('KAISI_YMD', 'TAX_LAST_LINE_NO', 'BUGYO_I_KETA_KMK_CD')", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, KEY_NM, UNYO_VAL, BIKOU_1) VALUES (@p0, 'C15', '', 'KAISI_YMD', '運用開始日', '2024/04/01', '運用を始めた日'), " +
                    "(@p0, 'C15', '', 'BUGYO_I_KETA_KMK_CD', '', '4', '')", FK01.gstrKaiCd);
            var msgs = new List<string>();
            // Started before Show, so the box raised after F5 is answered while Wait pumps
            // messages.
            var tmr = AnswerMessages(msgs);
            var frm = (FRM_COM01_001)Activator.CreateInstance(StartUp.FindForm("C15"));
            try
            {
                frm.Show();
                Wait(frm);
                SheetView sht = Field<SheetView>(frm, "spdMain_Sheet1");
                Assert.Equal(new[] { "運用開始日", "2024/04/01", "運用を始めた日" }, new[] { sht.Cells[0, 1].Text, sht.Cells[0, 3].Text, sht.Cells[0, 5].Text });
                Assert.Equal("", sht.Cells[10, 3].Text);                                     // TAX_LAST_LINE_NO: 行が無い
                // The accounting panel is opened only to check the stored value 4; RadioButton1
                // switches back before the grid is used.
                Field<RadioButton>(frm, "RadioButton2").PerformClick();                       // 会計連動
                Assert.True(Field<Panel>(frm, "pnlKaikei").Visible && !Field<Panel>(frm, "pnlDefault").Visible);
                Assert.Equal(4m, Field<Ctl_GcColorNum>(frm, "txtBUGYO_I_KETA_KMK_CD").Value);
                Field<RadioButton>(frm, "RadioButton1").PerformClick();
                // 消費税行の行No の設定値をクリックすると数値の入力欄が重なる。入れて F5
                Spread.ClickCell(Field<FpSpread>(frm, "spdMain"), 10, 3);
                Assert.Same(Field<Control>(frm, "txtItiranNum"), Field<Control>(frm, "m_curEditor"));
                Field<Control>(frm, "txtItiranNum").Text = "50";
                // Wait is called twice so that work started when the first worker finishes is also
                // waited for.
                typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(frm, new object[] { new KeyEventArgs(Keys.F5) });
                Wait(frm);
                Wait(frm);
                Assert.Equal(new[] { "運用設定を更新しました。" }, msgs);
                Assert.Equal("50", sht.Cells[10, 3].Text);                                   // 読み直した
                string strErr = "";
                // Reading the settings back through FK01 checks the stored row, not only the grid
                // cell.
                Assert.Equal(0, FK01.FK01_ReadSysUnyo(ref strErr));
                Assert.Equal(50, FK01.gunyTAX_LAST_LINE_NO);
            }
            finally
            {
                // Runs even when an assertion fails, so later tests see neither these rows nor
                // changed globals.
                tmr.Stop();
                frm.Dispose();
                Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY IN ('KAISI_YMD', 'TAX_LAST_LINE_NO', 'BUGYO_I_KETA_KMK_CD')", FK01.gstrKaiCd);
                FK01.gunyTAX_LAST_LINE_NO = intLineNo;
                FK01.gunyKAISI_YMD = strKaisi;
            }
        }

        [Fact]
        public void ARefusedKeyLeavesTheSelectedNumberAndF5WritesNothing()
        {
            // Seeding 999 means a refused key followed by a save with no change must leave exactly
            // 999 in the grid, the table and the global.
            Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY = 'TAX_LAST_LINE_NO'", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, KEY_NM, UNYO_VAL, BIKOU_1) VALUES (@p0, 'C15', '', 'TAX_LAST_LINE_NO', '消費税行の行No', '999', '')", FK01.gstrKaiCd);
            int intLineNo = FK01.gunyTAX_LAST_LINE_NO;
            var msgs = new List<string>();
            var tmr = AnswerMessages(msgs);
            var frm = (FRM_COM01_001)Activator.CreateInstance(StartUp.FindForm("C15"));
            try
            {
                frm.Show();
                Wait(frm);
                // 消費税行の行No の設定値をクリック (999 が選ばれる)、数値の欄が受け付けない x を打って Enter、F5
                Spread.ClickCell(Field<FpSpread>(frm, "spdMain"), 10, 3);
                var txt = Field<Control>(frm, "txtItiranNum");
                TypeChar('x');
                // Delivers the queued character before Enter is sent.
                Application.DoEvents();
                // Enter goes to the box and F5 to the form, both through the protected OnKeyDown,
                // so focus does not decide which control handles them.
                typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(txt, new object[] { new KeyEventArgs(Keys.Enter) });
                typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(frm, new object[] { new KeyEventArgs(Keys.F5) });
                Wait(frm);
                Wait(frm);
                // An empty list means no box appeared at all, neither the success message nor an
                // error.
                Assert.Empty(msgs);                                                          // 変えた値は無い
                Assert.Equal("999", Field<SheetView>(frm, "spdMain_Sheet1").Cells[10, 3].Text);
                string strErr = "";
                Assert.Equal(0, FK01.FK01_ReadSysUnyo(ref strErr));
                Assert.Equal(999, FK01.gunyTAX_LAST_LINE_NO);
            }
            finally
            {
                tmr.Stop();
                frm.Dispose();
                FK01.gunyTAX_LAST_LINE_NO = intLineNo;
                Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY = 'TAX_LAST_LINE_NO'", FK01.gstrKaiCd);
            }
        }

        [Fact]
        public void AfterAListPickTheNextValueCellTakesTyping()
        {
            Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY IN ('ZEI_KEISAN_TOKSK', 'TAX_LAST_LINE_NO')", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, KEY_NM, UNYO_VAL, BIKOU_1) VALUES (@p0, 'C15', '', 'ZEI_KEISAN_TOKSK', '', '0', ''), " +
                    "(@p0, 'C15', '', 'TAX_LAST_LINE_NO', '', '999', '')", FK01.gstrKaiCd);
            var frm = (FRM_COM01_001)Activator.CreateInstance(StartUp.FindForm("C15"));
            var spd = Field<FpSpread>(frm, "spdMain");
            var cbo = Field<Control>(frm, "cboItiranCombo");
            var flags = BindingFlags.Instance | BindingFlags.NonPublic;
            string strTyped = null;
            Exception err = null;
            int step = 0;
            // 画面をモーダルで開き (キーはメッセージループが配る)、タイマーで手順を進める
            var tmr = new System.Windows.Forms.Timer { Interval = 100 };
            tmr.Tick += (s, e) =>
            {
                try
                {
                    if (Field<BackgroundWorker>(frm, "bgWorkerHyoji").IsBusy) return;
                    switch (step++)
                    {
                        case 0:     // 得意先税計算の設定値をクリックし、▼で一覧を開く
                            // After the cell click, OnClick is called directly on every child of
                            // the combo that is not its TextBox.
                            Spread.ClickCell(spd, 8, 3);
                            foreach (Control c in cbo.Controls)
                                if (!(c is TextBox)) typeof(Control).GetMethod("OnClick", flags).Invoke(c, new object[] { EventArgs.Empty });
                            break;
                        case 1:     // 一覧の「行毎外税」をマウスで選ぶ
                            // The field is read through typeof(EditBase) because GetField on the
                            // combo's derived runtime type does not return private fields declared
                            // on a base class. The list is the control hosted in the popup's first
                            // item.
                            var popup = (ToolStripDropDown)typeof(GrapeCity.Win.Editors.EditBase).GetField("popup", flags).GetValue(cbo);
                            var lst = (ListBox)((ToolStripControlHost)popup.Items[0]).Control;
                            // Index 1 is the second entry. The point 5,2 inside its rectangle is
                            // in list coordinates, and OnMouseDown followed by OnMouseClick
                            // imitates a left click there.
                            Rectangle rc = lst.GetItemRectangle(1);
                            var me = new MouseEventArgs(MouseButtons.Left, 1, rc.X + 5, rc.Y + 2, 0);
                            typeof(Control).GetMethod("OnMouseDown", flags).Invoke(lst, new object[] { me });
                            typeof(Control).GetMethod("OnMouseClick", flags).Invoke(lst, new object[] { me });
                            break;
                        case 2:     // 消費税行の行No の設定値をクリックして 5 を打つ
                            Spread.ClickCell(spd, 10, 3);
                            TypeChar('5');
                            break;
                        default:
                            // Runs one tick after the 5 was posted, so the message loop has
                            // delivered it; closing the form ends ShowDialog.
                            strTyped = Field<Control>(frm, "txtItiranNum").Text;
                            frm.Close();
                            break;
                    }
                }
                catch (Exception ex)
                {
                    // An exception inside Tick would otherwise be raised inside the modal loop.
                    // Storing it and closing the form lets the assertion after ShowDialog report
                    // it.
                    err = ex;
                    frm.Close();
                }
            };
            try
            {
                tmr.Start();
                frm.ShowDialog();
                Assert.Null(err);
                // Column 4 of row 8, not the clicked column 3, is checked for the picked value.
                Assert.Equal("1", Field<SheetView>(frm, "spdMain_Sheet1").Cells[8, 4].Text);   // 選んだ値
                Assert.Equal("5", strTyped);
            }
            finally
            {
                tmr.Stop();
                frm.Dispose();
                Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY IN ('ZEI_KEISAN_TOKSK', 'TAX_LAST_LINE_NO')", FK01.gstrKaiCd);
            }
        }
    }
}
