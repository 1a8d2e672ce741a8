/*
 * Checks that StartUp.FindForm maps D36 to FRM_D36_001 and that the help line follows the function
 * buttons. F12's focus event writes the exit text, F8 to F11 clear the label, and F7 leaves it
 * unchanged.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MiteRio.CS.Tests
{
    public class FRM_D36_001Test
    {
        // F8～F12 のフォーカスで NrmCtl_GotFocus が説明行を書き換える
        [Fact]
        public void StartOpensScreenAndFocusOnF8ToF12ShowsHelpLine()
        {
            Type t = StartUp.FindForm("D36");
            Assert.Equal("FRM_D36_001", t.Name);
            using (var frm = (FRM_COM01_001)Activator.CreateInstance(t))
            {
                frm.Show();
                var lbl = frm.Controls.Find("lblSetumei", true)[0];
                // OnGotFocus is protected; invoking it raises GotFocus without moving real focus.
                MethodInfo onGot = typeof(Control).GetMethod("OnGotFocus", BindingFlags.Instance | BindingFlags.NonPublic);
                onGot.Invoke(frm.btnF12, new object[] { EventArgs.Empty });
                Assert.Equal("【終了】この画面を終了します", lbl.Text);
                foreach (Button b in new[] { frm.btnF8, frm.btnF9, frm.btnF10, frm.btnF11 })
                {
                    // A marker value, so clearing (F8–F11) and leaving the label alone (F7) can be
                    // told apart.
                    lbl.Text = "x";
                    onGot.Invoke(b, new object[] { EventArgs.Empty });
                    Assert.Equal("", lbl.Text);
                }
                lbl.Text = "x";
                onGot.Invoke(frm.btnF7, new object[] { EventArgs.Empty });
                Assert.Equal("x", lbl.Text);
            }
        }
    }
}
