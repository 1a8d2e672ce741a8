/*
 * Checks two things on the detailed-settings form. The form is created by name through
 * StartUp.FindForm and must show as a visible window with the expected title. Its private
 * InitChildCtrlAllowDrop, started from the form itself, must reach down through a Panel and a
 * GroupBox and turn on dropping only for color text boxes whose side button is shown.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using GrapeCity.Win.Editors;
using Xunit;

namespace MiteRio.CS.Tests
{
    public class FRM_LS03_002Test
    {
        [Fact]
        public void StartOpensDialog()
        {
            using (var frm = (Form)Activator.CreateInstance(StartUp.FindForm("FRM_LS03_002")))
            {
                frm.Show();
                Assert.True(frm.Visible);
                Assert.Equal("詳細設定", frm.Text);
            }
        }

        // サイドボタンが表示されているテキストだけ、パネル・グループボックスの中まで辿ってドロップを許可する
        [Fact]
        public void AllowDropOnlyOnShownSideButtonsInNestedContainers()
        {
            // A null argument adds no side button at all; AllowDrop starts false, so any true
            // value afterwards was set by the method under test.
            Func<ButtonVisibility?, Ctl_GcColorText> txt = v =>
            {
                var t = new Ctl_GcColorText();
                if (v.HasValue) t.SideButtons.Add(new DropDownButton { Visible = v.Value });
                t.DropDown.AllowDrop = false;
                return t;
            };
            // top sits directly on the form, while the other three sit two containers deep, so
            // both direct children and nested children are covered.
            Ctl_GcColorText shown = txt(ButtonVisibility.ShowAlways), hidden = txt(ButtonVisibility.NotShown), none = txt(null), top = txt(ButtonVisibility.ShowAlways);
            var grp = new GroupBox();
            grp.Controls.AddRange(new Control[] { shown, hidden, none });
            var pnl = new Panel();
            pnl.Controls.Add(grp);
            using (var frm = new FRM_LS03_002())
            {
                frm.Controls.AddRange(new Control[] { pnl, top });
                // Reflection is needed because the method is non-public; its single argument is an
                // array of root controls to start the walk from.
                typeof(FRM_LS03_002).GetMethod("InitChildCtrlAllowDrop", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(frm, new object[] { new Control[] { frm } });
            }
            Assert.True(shown.DropDown.AllowDrop);
            Assert.True(top.DropDown.AllowDrop);
            Assert.False(hidden.DropDown.AllowDrop);
            Assert.False(none.DropDown.AllowDrop);
        }
    }
}
