using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using GrapeCity.Win.Editors;

namespace MiteRio
{
    [DesignerGenerated()]
    public partial class FRM_M52_001 : FRM_COM01_001
    {

        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void chkKariHjoFl_CheckedChanged(System.Object sender, System.EventArgs e)
        {
            if (chkKariHjoFl.Checked)
            {
                txtYayoiKariHjo.ReadOnly = false;
                txtYayoiKariHjo.TabStop = true;
                txtBugyoKariHjo.ReadOnly = false;
                txtBugyoKariHjo.TabStop = true;
                txtDaijinKariHjo.ReadOnly = false;
                txtDaijinKariHjo.TabStop = true;
            }
            else
            {
                txtYayoiKariHjo.Text = "";
                txtYayoiKariHjo.ReadOnly = true;
                txtYayoiKariHjo.TabStop = false;
                txtBugyoKariHjo.Text = "";
                txtBugyoKariHjo.ReadOnly = true;
                txtBugyoKariHjo.TabStop = false;
                txtDaijinKariHjo.Text = "";
                txtDaijinKariHjo.ReadOnly = true;
                txtDaijinKariHjo.TabStop = false;
            }

            SubChangeMode(MyMode.KobetuEditChanged);
        }
    }
}
