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
        static T Field<T>(object o, string name) =>
            (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);

        public FRM_C15_001Test()
        {
            Db.Start();
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
        }

        // 表示・更新のバックグラウンド処理が終わるまで待つ
        static void Wait(Form frm)
        {
            for (int i = 0; i < 200 && (Field<BackgroundWorker>(frm, "bgWorkerHyoji").IsBusy || Field<BackgroundWorker>(frm, "bgWorkerKousin").IsBusy); i++)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Application.DoEvents();
        }

        [Fact]
        public void StartOpensSettingsScreenWithDesignerRows()
        {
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
            typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(frm, new object[] { new KeyEventArgs(Keys.F12) });
            Application.DoEvents();
            Assert.True(frm.IsDisposed || !frm.Visible);
        }
    
        [Fact]
        public void ShowsSettingsAndF5SavesAChangedOneThatIsReadBack()
        {
            int intLineNo = FK01.gunyTAX_LAST_LINE_NO;
            string strKaisi = FK01.gunyKAISI_YMD;
            Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY IN ('KAISI_YMD', 'TAX_LAST_LINE_NO', 'BUGYO_I_KETA_KMK_CD')", FK01.gstrKaiCd);
            Db.Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, KEY_NM, UNYO_VAL, BIKOU_1) VALUES (@p0, 'C15', '', 'KAISI_YMD', '運用開始日', '2024/04/01', '運用を始めた日'), " +
                    "(@p0, 'C15', '', 'BUGYO_I_KETA_KMK_CD', '', '4', '')", FK01.gstrKaiCd);
            var msgs = new List<string>();
            var tMsg = typeof(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm");
            var tmr = new System.Windows.Forms.Timer { Interval = 50 };
            tmr.Tick += (s, e) =>
            {
                foreach (Form f in new List<Form>(Application.OpenForms.Cast()))
                    if (f.GetType() == tMsg)
                    {
                        msgs.Add((string)tMsg.GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f));
                        f.DialogResult = DialogResult.OK;
                    }
            };
            tmr.Start();
            var frm = (FRM_COM01_001)Activator.CreateInstance(StartUp.FindForm("C15"));
            try
            {
                frm.Show();
                Wait(frm);
                SheetView sht = Field<SheetView>(frm, "spdMain_Sheet1");
                Assert.Equal(new[] { "運用開始日", "2024/04/01", "運用を始めた日" }, new[] { sht.Cells[0, 1].Text, sht.Cells[0, 3].Text, sht.Cells[0, 5].Text });
                Assert.Equal("", sht.Cells[10, 3].Text);                                     // TAX_LAST_LINE_NO: 行が無い
                Field<RadioButton>(frm, "RadioButton2").PerformClick();                       // 会計連動
                Assert.True(Field<Panel>(frm, "pnlKaikei").Visible && !Field<Panel>(frm, "pnlDefault").Visible);
                Assert.Equal(4m, Field<Ctl_GcColorNum>(frm, "txtBUGYO_I_KETA_KMK_CD").Value);
                Field<RadioButton>(frm, "RadioButton1").PerformClick();
                // 消費税行の行No の設定値をクリックすると数値の入力欄が重なる。入れて F5
                var spd = Field<FpSpread>(frm, "spdMain");
                Rectangle rc = spd.GetCellRectangle(0, 0, 10, 3);
                typeof(Control).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(spd, new object[] { new MouseEventArgs(MouseButtons.Left, 1, rc.X + 5, rc.Y + 5, 0) });
                Assert.Same(Field<Control>(frm, "txtItiranNum"), Field<Control>(frm, "m_curEditor"));
                Field<Control>(frm, "txtItiranNum").Text = "50";
                typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(frm, new object[] { new KeyEventArgs(Keys.F5) });
                Wait(frm);
                Wait(frm);
                Assert.Equal(new[] { "運用設定を更新しました。" }, msgs);
                Assert.Equal("50", sht.Cells[10, 3].Text);                                   // 読み直した
                string strErr = "";
                Assert.Equal(0, FK01.FK01_ReadSysUnyo(ref strErr));
                Assert.Equal(50, FK01.gunyTAX_LAST_LINE_NO);
            }
            finally
            {
                tmr.Stop();
                frm.Dispose();
                Db.Exec("DELETE FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'C15' AND UNYO_KEY IN ('KAISI_YMD', 'TAX_LAST_LINE_NO', 'BUGYO_I_KETA_KMK_CD')", FK01.gstrKaiCd);
                FK01.gunyTAX_LAST_LINE_NO = intLineNo;
                FK01.gunyKAISI_YMD = strKaisi;
            }
        }
    }
}
