using System;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.CS.Tests
{
    public class FRM_C15_001Test
    {
        static T Field<T>(object o, string name) =>
            (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);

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
    }
}
