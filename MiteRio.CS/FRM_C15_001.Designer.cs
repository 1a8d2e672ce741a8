namespace MiteRio
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class FRM_C15_001 : FRM_COM01_001
    {
        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new global::System.ComponentModel.Container();
            global::GrapeCity.Win.Editors.ListItem listItem1 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem1 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem2 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem2 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem3 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem3 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem4 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem4 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem5 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem5 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem6 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem6 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem7 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem7 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem8 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem8 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem9 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem9 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem10 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem10 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem11 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem11 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem12 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem12 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem13 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem13 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem14 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem14 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem15 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem15 = new global::GrapeCity.Win.Editors.SubItem();
            global::GrapeCity.Win.Editors.ListItem listItem16 = new global::GrapeCity.Win.Editors.ListItem();
            global::GrapeCity.Win.Editors.SubItem subItem16 = new global::GrapeCity.Win.Editors.SubItem();
            this.bgWorkerHyoji = new global::System.ComponentModel.BackgroundWorker();
            this.Ani_ProgressRev1 = new global::MiteRio.Ani_ProgressRev();
            this.bgWorkerKousin = new global::System.ComponentModel.BackgroundWorker();
            this.pnlSentaku = new global::System.Windows.Forms.Panel();
            this.RadioButton3 = new global::System.Windows.Forms.RadioButton();
            this.RadioButton2 = new global::System.Windows.Forms.RadioButton();
            this.FpSpread1 = new global::FarPoint.Win.Spread.FpSpread();
            this.SheetView1 = new global::FarPoint.Win.Spread.SheetView();
            this.RadioButton1 = new global::System.Windows.Forms.RadioButton();
            this.txtDummy = new global::MiteRio.Ctl_GcColorText(this.components);
            this.spdMain = new global::FarPoint.Win.Spread.FpSpread();
            this.spdMain_Sheet1 = new global::FarPoint.Win.Spread.SheetView();
            this.txtItiranDate = new global::MiteRio.Ctl_GcColorDate(this.components);
            this.cboItiranCombo = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.txtItiranStr = new global::MiteRio.Ctl_GcColorText(this.components);
            this.txtItiranNum = new global::MiteRio.Ctl_GcColorNum(this.components);
            this.pnlDefault = new global::System.Windows.Forms.Panel();
            this.txtItiranMstCd = new global::MiteRio.Ctl_GcCdBox(this.components);
            this.pnlKaikei = new global::System.Windows.Forms.Panel();
            this.grpBugyo = new global::System.Windows.Forms.GroupBox();
            this.pnlBugyoI = new global::System.Windows.Forms.Panel();
            this.lblTitleBUGYO_I_KETA_KMK_CD = new global::System.Windows.Forms.Label();
            this.txtBUGYO_I_KETA_DENNO = new global::MiteRio.Ctl_GcColorNum(this.components);
            this.SpinButton6 = new global::GrapeCity.Win.Editors.SpinButton();
            this.lblBUGYO_I_KETA_DENNO = new global::System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_KMK_CD = new global::System.Windows.Forms.Label();
            this.lblTitleBUGYO_I_KETA_DENNO = new global::System.Windows.Forms.Label();
            this.txtBUGYO_I_KETA_KMK_CD = new global::MiteRio.Ctl_GcColorNum(this.components);
            this.SpinButton2 = new global::GrapeCity.Win.Editors.SpinButton();
            this.txtBUGYO_I_KETA_TORSK_CD = new global::MiteRio.Ctl_GcColorNum(this.components);
            this.SpinButton5 = new global::GrapeCity.Win.Editors.SpinButton();
            this.lblTitleBUGYO_I_KETA_HJO_CD = new global::System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_TORSK_CD = new global::System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_HJO_CD = new global::System.Windows.Forms.Label();
            this.lblTitleBUGYO_I_KETA_TORSK_CD = new global::System.Windows.Forms.Label();
            this.txtBUGYO_I_KETA_HJO_CD = new global::MiteRio.Ctl_GcColorNum(this.components);
            this.SpinButton3 = new global::GrapeCity.Win.Editors.SpinButton();
            this.txtBUGYO_I_KETA_BMN_CD = new global::MiteRio.Ctl_GcColorNum(this.components);
            this.SpinButton4 = new global::GrapeCity.Win.Editors.SpinButton();
            this.lblTitleBUGYO_I_KETA_BMN_CD = new global::System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_BMN_CD = new global::System.Windows.Forms.Label();
            this.Panel1 = new global::System.Windows.Forms.Panel();
            this.lblTitleKAIKEI_SOFT = new global::System.Windows.Forms.Label();
            this.cboKAIKEI_SOFT = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.lblTitleSIWAKE_HIN_SYU_KIHON = new global::System.Windows.Forms.Label();
            this.lblTitleTENKIKYOKA_KBN = new global::System.Windows.Forms.Label();
            this.lblKAIKEI_SOFT = new global::System.Windows.Forms.Label();
            this.lblTitleAKAKUROTENKI_KBN = new global::System.Windows.Forms.Label();
            this.cboSIWAKE_HIN_SYU_KIHON = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.lblSIWAKE_BMN = new global::System.Windows.Forms.Label();
            this.cboTENKIKYOKA_KBN = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.lblAKAKUROTENKI_KBN = new global::System.Windows.Forms.Label();
            this.lblSIWAKE_HIN_SYU_KIHON = new global::System.Windows.Forms.Label();
            this.lblTitleSIWAKE_BMN = new global::System.Windows.Forms.Label();
            this.lblTENKIKYOKA_KBN = new global::System.Windows.Forms.Label();
            this.cboAKAKUROTENKI_KBN = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.cboSIWAKE_BMN = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.pnlHyoji = new global::System.Windows.Forms.Panel();
            this.lblFAQ_Url = new global::System.Windows.Forms.LinkLabel();
            this.txtFAQ_UserId = new global::MiteRio.Ctl_GcColorText(this.components);
            this.txtFAQ_VerNo = new global::MiteRio.Ctl_GcColorText(this.components);
            this.Label3 = new global::System.Windows.Forms.Label();
            this.Label2 = new global::System.Windows.Forms.Label();
            this.spdHyoji = new global::FarPoint.Win.Spread.FpSpread();
            this.spdHyoji_Sheet1 = new global::FarPoint.Win.Spread.SheetView();
            this.Label4 = new global::System.Windows.Forms.Label();
            this.Label1 = new global::System.Windows.Forms.Label();
            this.lblFB_HIKI_NYUKIN_OPTION = new global::System.Windows.Forms.Label();
            this.cboFB_HIKI_NYUKIN_OPTION = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.lblTitleFB_HIKI_NYUKIN_OPTION = new global::System.Windows.Forms.Label();
            this.cboOPTION_SIR_KANRI = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.cboHANDY_OPTION = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.cboMIHARAI_OPTION = new global::MiteRio.Ctl_GcColorCombo(this.components);
            this.lblTitleOPTION_SIR_KANRI = new global::System.Windows.Forms.Label();
            this.lblOPTION_SIR_KANRI = new global::System.Windows.Forms.Label();
            this.lblTitleHANDY_OPTION = new global::System.Windows.Forms.Label();
            this.lblHANDY_OPTION = new global::System.Windows.Forms.Label();
            this.lblMIHARAI_OPTION = new global::System.Windows.Forms.Label();
            this.lblTitleMIHARAI_OPTION = new global::System.Windows.Forms.Label();
            this.GcShortcut1 = new global::GrapeCity.Win.Editors.GcShortcut(this.components);
            this.pnlSetumei = new global::System.Windows.Forms.Panel();
            this.lblSetumei = new global::System.Windows.Forms.Label();
            this.pnlFoot.SuspendLayout();
            this.pnlTitle.SuspendLayout();
            this.pnl1.SuspendLayout();
            this.pnlSentaku.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.FpSpread1)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.SheetView1)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtDummy)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdMain)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdMain_Sheet1)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranDate)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboItiranCombo)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranStr)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranNum)).BeginInit();
            this.pnlDefault.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranMstCd)).BeginInit();
            this.pnlKaikei.SuspendLayout();
            this.grpBugyo.SuspendLayout();
            this.pnlBugyoI.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_DENNO)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_KMK_CD)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_TORSK_CD)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_HJO_CD)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_BMN_CD)).BeginInit();
            this.Panel1.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboKAIKEI_SOFT)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboSIWAKE_HIN_SYU_KIHON)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboTENKIKYOKA_KBN)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboAKAKUROTENKI_KBN)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboSIWAKE_BMN)).BeginInit();
            this.pnlHyoji.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtFAQ_UserId)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtFAQ_VerNo)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdHyoji)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdHyoji_Sheet1)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboFB_HIKI_NYUKIN_OPTION)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboOPTION_SIR_KANRI)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboHANDY_OPTION)).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboMIHARAI_OPTION)).BeginInit();
            this.pnlSetumei.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnF5
            // 
            this.btnF5.TabIndex = 8;
            this.btnF5.Text = "更新";
            // 
            // btnF6
            // 
            this.btnF6.TabIndex = 9;
            // 
            // btnF12
            // 
            this.btnF12.TabIndex = 15;
            // 
            // btnF7
            // 
            this.btnF7.TabIndex = 10;
            this.btnF7.Text = "";
            // 
            // btnF11
            // 
            this.btnF11.TabIndex = 14;
            this.btnF11.Text = "";
            // 
            // btnF8
            // 
            this.btnF8.TabIndex = 11;
            this.btnF8.Text = "";
            // 
            // btnF10
            // 
            this.btnF10.TabIndex = 13;
            this.btnF10.Text = "";
            // 
            // btnF9
            // 
            this.btnF9.TabIndex = 12;
            this.btnF9.Text = "";
            // 
            // pnlTitle
            // 
            this.pnlTitle.Controls.Add(this.Ani_ProgressRev1);
            this.pnlTitle.Controls.SetChildIndex(this.Ani_ProgressRev1, 0);
            this.pnlTitle.Controls.SetChildIndex(this.lblFrmTitle, 0);
            // 
            // lblFrmTitle
            // 
            this.lblFrmTitle.Text = "運用設定";
            // 
            // pnl1
            // 
            this.pnl1.Controls.Add(this.pnlHyoji);
            this.pnl1.Controls.Add(this.pnlDefault);
            this.pnl1.Controls.Add(this.pnlKaikei);
            this.pnl1.Controls.Add(this.pnlSetumei);
            this.pnl1.Controls.Add(this.pnlSentaku);
            this.pnl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnl1.Location = new global::System.Drawing.Point(0, 34);
            this.pnl1.Size = new global::System.Drawing.Size(792, 490);
            // 
            // Ani_ProgressRev1
            // 
            this.Ani_ProgressRev1.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            this.Ani_ProgressRev1.BackColor = global::System.Drawing.Color.Transparent;
            this.Ani_ProgressRev1.Font = new global::System.Drawing.Font("ＭＳ ゴシック", 9F, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.Ani_ProgressRev1.Location = new global::System.Drawing.Point(680, 12);
            this.Ani_ProgressRev1.Name = "Ani_ProgressRev1";
            this.Ani_ProgressRev1.Size = new global::System.Drawing.Size(100, 15);
            this.Ani_ProgressRev1.StepInterval = 100;
            this.Ani_ProgressRev1.TabIndex = 9;
            this.Ani_ProgressRev1.TopDotColor = global::System.Drawing.Color.OrangeRed;
            this.Ani_ProgressRev1.Visible = false;
            // 
            // pnlSentaku
            // 
            this.pnlSentaku.Controls.Add(this.RadioButton3);
            this.pnlSentaku.Controls.Add(this.RadioButton2);
            this.pnlSentaku.Controls.Add(this.FpSpread1);
            this.pnlSentaku.Controls.Add(this.RadioButton1);
            this.pnlSentaku.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlSentaku.Location = new global::System.Drawing.Point(0, 0);
            this.pnlSentaku.Name = "pnlSentaku";
            this.pnlSentaku.Size = new global::System.Drawing.Size(788, 41);
            this.pnlSentaku.TabIndex = 2;
            // 
            // RadioButton3
            // 
            this.RadioButton3.Appearance = global::System.Windows.Forms.Appearance.Button;
            this.RadioButton3.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(51)))), ((int)(((byte)(153)))), ((int)(((byte)(153)))));
            this.RadioButton3.ForeColor = global::System.Drawing.Color.White;
            this.RadioButton3.Location = new global::System.Drawing.Point(312, 6);
            this.RadioButton3.Name = "RadioButton3";
            this.RadioButton3.Size = new global::System.Drawing.Size(117, 30);
            this.RadioButton3.TabIndex = 18;
            this.RadioButton3.TabStop = true;
            this.RadioButton3.Text = "オプション";
            this.RadioButton3.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            this.RadioButton3.UseVisualStyleBackColor = false;
            this.RadioButton3.Visible = false;
            // 
            // RadioButton2
            // 
            this.RadioButton2.Appearance = global::System.Windows.Forms.Appearance.Button;
            this.RadioButton2.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(51)))), ((int)(((byte)(153)))), ((int)(((byte)(153)))));
            this.RadioButton2.ForeColor = global::System.Drawing.Color.White;
            this.RadioButton2.Location = new global::System.Drawing.Point(189, 6);
            this.RadioButton2.Name = "RadioButton2";
            this.RadioButton2.Size = new global::System.Drawing.Size(117, 30);
            this.RadioButton2.TabIndex = 18;
            this.RadioButton2.TabStop = true;
            this.RadioButton2.Text = "会計連動";
            this.RadioButton2.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            this.RadioButton2.UseVisualStyleBackColor = false;
            // 
            // FpSpread1
            // 
            this.FpSpread1.AccessibleDescription = "spdMain, Sheet1, Row 0, Column 0, ";
            this.FpSpread1.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(245)))), ((int)(((byte)(240)))));
            this.FpSpread1.HorizontalScrollBarPolicy = global::FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.FpSpread1.Location = new global::System.Drawing.Point(164, 202);
            this.FpSpread1.Name = "FpSpread1";
            this.FpSpread1.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.FpSpread1.Sheets.AddRange(new global::FarPoint.Win.Spread.SheetView[] {
            this.SheetView1});
            this.FpSpread1.Size = new global::System.Drawing.Size(737, 344);
            this.FpSpread1.TabIndex = 6;
            this.FpSpread1.VerticalScrollBarPolicy = global::FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.FpSpread1.SetViewportLeftColumn(0, 0, 1);
            this.FpSpread1.SetViewportTopRow(0, 0, 31);
            // 
            // SheetView1
            // 
            this.SheetView1.Reset();
            this.SheetView1.SheetName = "Sheet1";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.SheetView1.ReferenceStyle = global::FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.SheetView1.RowCount = 65;
            this.SheetView1.ActiveSkin = new global::FarPoint.Win.Spread.SheetSkin("FKCommonSkin", global::System.Drawing.SystemColors.AppWorkspace, global::System.Drawing.Color.White, global::System.Drawing.Color.Black, global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(153)))), ((int)(((byte)(153))))), global::FarPoint.Win.Spread.GridLines.Both, global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), global::System.Drawing.Color.Empty, global::System.Drawing.Color.Black, global::System.Drawing.Color.Empty, global::System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51)))))
            , global::System.Drawing.Color.White, global::System.Drawing.Color.Empty, global::System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.SheetView1.Cells.Get(0, 0).Value = "KAISI_YMD";
            this.SheetView1.Cells.Get(1, 0).Value = "KESSAN_MD";
            this.SheetView1.Cells.Get(2, 0).Value = "INP_KNS_YMD";
            this.SheetView1.Cells.Get(3, 0).Value = "INP_LIM_YMD";
            this.SheetView1.Cells.Get(4, 0).Value = "ZEI_SANSYUTU";
            this.SheetView1.Cells.Get(5, 0).Value = "ZEI_KEISAN";
            this.SheetView1.Cells.Get(6, 0).Value = "ZEI_CD";
            this.SheetView1.Cells.Get(7, 0).Value = "TAX_LAST_LINE_NO";
            this.SheetView1.Cells.Get(8, 0).Value = "KAZEI_URI_CD";
            this.SheetView1.Cells.Get(9, 0).Value = "KAZEI_SIR_CD";
            this.SheetView1.Cells.Get(10, 0).Value = "HIKAZEI_URI_CD";
            this.SheetView1.Cells.Get(11, 0).Value = "HIKAZEI_SIR_CD";
            this.SheetView1.Cells.Get(12, 0).Value = "INP_TAN_KBN";
            this.SheetView1.Cells.Get(13, 0).Value = "YUKOUZAIKO_KBN";
            this.SheetView1.Cells.Get(14, 0).Value = "TOKHIN_TANKA_KBN";
            this.SheetView1.Cells.Get(15, 0).Value = "SIRHIN_TANKA_KBN";
            this.SheetView1.Cells.Get(16, 0).Value = "USE_SOUKO";
            this.SheetView1.Cells.Get(17, 0).Value = "USE_IRISU_CASE";
            this.SheetView1.Cells.Get(18, 0).Value = "USE_KENMEI";
            this.SheetView1.Cells.Get(19, 0).Value = "RIREKI_KBN";
            this.SheetView1.Cells.Get(20, 0).Value = "TANA_SUR_KBN";
            this.SheetView1.Cells.Get(21, 0).Value = "TANA_HOU";
            this.SheetView1.Cells.Get(22, 0).Value = "GENKA_HOU";
            this.SheetView1.Cells.Get(23, 0).Value = "ZAIKO_KJN";
            this.SheetView1.Cells.Get(24, 0).Value = "SEIQKYOKA_KBN";
            this.SheetView1.Cells.Get(25, 0).Value = "SIHAKYOKA_KBN";
            this.SheetView1.Cells.Get(26, 0).Value = "TANAKYOKA_KBN";
            this.SheetView1.Cells.Get(27, 0).Value = "ZANDAKA_DISP_KBN";
            this.SheetView1.Cells.Get(28, 0).Value = "KNSK_INIT_JIGYOU";
            this.SheetView1.Cells.Get(29, 0).Value = "KNSK_INIT_URI_NOUNYU";
            this.SheetView1.Cells.Get(30, 0).Value = "KNSK_INIT_URI_HIN";
            this.SheetView1.Cells.Get(31, 0).Value = "KNSK_INIT_SIR_CHOKUSO";
            this.SheetView1.Cells.Get(32, 0).Value = "KNSK_INIT_SIR_HIN";
            this.SheetView1.Cells.Get(33, 0).Value = "DLT_LOG_YMD";
            this.SheetView1.Cells.Get(34, 0).Value = "DLT_SETL_YMD";
            this.SheetView1.Cells.Get(35, 0).Value = "SEIQ_SIM_YMD";
            this.SheetView1.Cells.Get(36, 0).Value = "SHA_SIM_YMD";
            this.SheetView1.Cells.Get(37, 0).Value = "TANKA_SYOSU_DISP";
            this.SheetView1.Cells.Get(38, 0).Value = "SUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(39, 0).Value = "JUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(40, 0).Value = "NAGASA_SYOSU_DISP";
            this.SheetView1.Cells.Get(41, 0).Value = "TANKA_SYOSU_CALC";
            this.SheetView1.Cells.Get(42, 0).Value = "SUR_SYOSU_CALC";
            this.SheetView1.Cells.Get(43, 0).Value = "JUR_SYOSU_CALC";
            this.SheetView1.Cells.Get(44, 0).Value = "NAGASA_SYOSU_CALC";
            this.SheetView1.Cells.Get(45, 0).Value = "JUR_YUKO_CALC";
            this.SheetView1.Cells.Get(46, 0).Value = "HINMST_TANKA_SYOSU_DISP";
            this.SheetView1.Cells.Get(47, 0).Value = "HINMST_SUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(48, 0).Value = "HINMST_JUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(49, 0).Value = "HINMST_NAGASA_SYOSU_DISP";
            this.SheetView1.Cells.Get(50, 0).Value = "TOKSK_KBN1";
            this.SheetView1.Cells.Get(51, 0).Value = "TOKSK_KBN2";
            this.SheetView1.Cells.Get(52, 0).Value = "TOKSK_KBN3";
            this.SheetView1.Cells.Get(53, 0).Value = "TOKSK_KBN4";
            this.SheetView1.Cells.Get(54, 0).Value = "TOKSK_KBN5";
            this.SheetView1.Cells.Get(55, 0).Value = "SIRSK_KBN1";
            this.SheetView1.Cells.Get(56, 0).Value = "SIRSK_KBN2";
            this.SheetView1.Cells.Get(57, 0).Value = "SIRSK_KBN3";
            this.SheetView1.Cells.Get(58, 0).Value = "SIRSK_KBN4";
            this.SheetView1.Cells.Get(59, 0).Value = "SIRSK_KBN5";
            this.SheetView1.Cells.Get(60, 0).Value = "HIN_KBN1";
            this.SheetView1.Cells.Get(61, 0).Value = "HIN_KBN2";
            this.SheetView1.Cells.Get(62, 0).Value = "HIN_KBN3";
            this.SheetView1.Cells.Get(63, 0).Value = "HIN_KBN4";
            this.SheetView1.Cells.Get(64, 0).Value = "HIN_KBN5";
            this.SheetView1.ColumnFooter.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnFooter.DefaultStyle.BackColor = global::System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooter.DefaultStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooter.DefaultStyle.Locked = false;
            this.SheetView1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.SheetView1.ColumnFooter.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnFooter.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnFooterSheetCornerStyle.BackColor = global::System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooterSheetCornerStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooterSheetCornerStyle.Locked = false;
            this.SheetView1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.SheetView1.ColumnFooterSheetCornerStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnHeader.Cells.Get(0, 0).Value = "運用設定キー";
            this.SheetView1.ColumnHeader.Cells.Get(0, 1).Value = "項目名";
            this.SheetView1.ColumnHeader.Cells.Get(0, 2).Value = "設定値（非表示）";
            this.SheetView1.ColumnHeader.Cells.Get(0, 3).Value = "設定値";
            this.SheetView1.ColumnHeader.Cells.Get(0, 4).Value = "変更後の設定値（非表示）";
            this.SheetView1.ColumnHeader.Cells.Get(0, 5).Value = "説明";
            this.SheetView1.ColumnHeader.Cells.Get(0, 6).Value = "変更可否";
            this.SheetView1.ColumnHeader.Cells.Get(0, 7).Value = "設定画面表示可否";
            this.SheetView1.ColumnHeader.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ColumnHeader.DefaultStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.SheetView1.ColumnHeader.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.SheetView1.ColumnHeader.DefaultStyle.Locked = false;
            this.SheetView1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.SheetView1.ColumnHeader.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ColumnHeader.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ColumnHeader.Rows.Get(0).Height = 19F;
            this.SheetView1.Columns.Get(0).Label = "運用設定キー";
            this.SheetView1.Columns.Get(0).Width = 214F;
            this.SheetView1.Columns.Get(1).Label = "項目名";
            this.SheetView1.Columns.Get(1).Width = 232F;
            this.SheetView1.Columns.Get(3).Label = "設定値";
            this.SheetView1.Columns.Get(3).Width = 175F;
            this.SheetView1.Columns.Get(5).Label = "説明";
            this.SheetView1.Columns.Get(5).Width = 643F;
            this.SheetView1.DefaultStyle.BackColor = global::System.Drawing.Color.White;
            this.SheetView1.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.SheetView1.DefaultStyle.Locked = false;
            this.SheetView1.DefaultStyle.Parent = "DataAreaDefault";
            this.SheetView1.FilterBar.DefaultStyle.BackColor = global::System.Drawing.Color.Empty;
            this.SheetView1.FilterBar.DefaultStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.SheetView1.FilterBar.DefaultStyle.Locked = false;
            this.SheetView1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.SheetView1.FilterBar.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.SheetView1.FilterBarHeaderStyle.BackColor = global::System.Drawing.Color.Empty;
            this.SheetView1.FilterBarHeaderStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.SheetView1.FilterBarHeaderStyle.Locked = false;
            this.SheetView1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.SheetView1.FilterBarHeaderStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.SheetView1.Protect = true;
            this.SheetView1.RowHeader.Columns.Default.Resizable = false;
            this.SheetView1.RowHeader.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.RowHeader.DefaultStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.SheetView1.RowHeader.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.SheetView1.RowHeader.DefaultStyle.Locked = false;
            this.SheetView1.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.SheetView1.RowHeader.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.RowHeader.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.SheetCornerStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.SheetView1.SheetCornerStyle.ForeColor = global::System.Drawing.Color.Black;
            this.SheetView1.SheetCornerStyle.Locked = false;
            this.SheetView1.SheetCornerStyle.Parent = "HeaderDefault";
            this.SheetView1.SheetCornerStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ReferenceStyle = global::FarPoint.Win.Spread.Model.ReferenceStyle.A1;
            // 
            // RadioButton1
            // 
            this.RadioButton1.Appearance = global::System.Windows.Forms.Appearance.Button;
            this.RadioButton1.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(51)))), ((int)(((byte)(153)))), ((int)(((byte)(153)))));
            this.RadioButton1.ForeColor = global::System.Drawing.Color.White;
            this.RadioButton1.Location = new global::System.Drawing.Point(15, 6);
            this.RadioButton1.Name = "RadioButton1";
            this.RadioButton1.Size = new global::System.Drawing.Size(168, 30);
            this.RadioButton1.TabIndex = 18;
            this.RadioButton1.TabStop = true;
            this.RadioButton1.Text = "導入設定・規定値設定";
            this.RadioButton1.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            this.RadioButton1.UseVisualStyleBackColor = false;
            // 
            // txtDummy
            // 
            this.txtDummy.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtDummy.AcceptsTabChar = global::GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtDummy.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtDummy.Ellipsis = global::GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtDummy.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtDummy.HighlightText = true;
            this.txtDummy.Location = new global::System.Drawing.Point(414, 4);
            this.txtDummy.MaxLengthUnit = global::GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtDummy.Name = "txtDummy";
            this.txtDummy.Size = new global::System.Drawing.Size(120, 20);
            this.txtDummy.TabIndex = 3;
            this.txtDummy.Text = "ダミー";
            this.txtDummy.Visible = false;
            // 
            // spdMain
            // 
            this.spdMain.AccessibleDescription = "spdMain, Sheet1, Row 0, Column 0";
            this.spdMain.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(245)))), ((int)(((byte)(240)))));
            this.spdMain.HorizontalScrollBarPolicy = global::FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdMain.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.spdMain.Location = new global::System.Drawing.Point(3, 114);
            this.spdMain.Name = "spdMain";
            this.spdMain.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.spdMain.Sheets.AddRange(new global::FarPoint.Win.Spread.SheetView[] {
            this.spdMain_Sheet1});
            this.spdMain.Size = new global::System.Drawing.Size(737, 344);
            this.spdMain.TabIndex = 6;
            this.spdMain.VerticalScrollBarPolicy = global::FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdMain.SetViewportTopRow(0, 0, 33);
            // 
            // spdMain_Sheet1
            // 
            this.spdMain_Sheet1.Reset();
            this.spdMain_Sheet1.SheetName = "Sheet1";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.spdMain_Sheet1.ReferenceStyle = global::FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.spdMain_Sheet1.ColumnCount = 20;
            this.spdMain_Sheet1.RowCount = 83;
            this.spdMain_Sheet1.ActiveSkin = new global::FarPoint.Win.Spread.SheetSkin("FKCommonSkin", global::System.Drawing.SystemColors.AppWorkspace, global::System.Drawing.Color.White, global::System.Drawing.Color.Black, global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(153)))), ((int)(((byte)(153))))), global::FarPoint.Win.Spread.GridLines.Both, global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), global::System.Drawing.Color.Empty, global::System.Drawing.Color.Black, global::System.Drawing.Color.Empty, global::System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51)))))
            , global::System.Drawing.Color.White, global::System.Drawing.Color.Empty, global::System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.spdMain_Sheet1.Cells.Get(0, 0).Value = "KAISI_YMD";
            this.spdMain_Sheet1.Cells.Get(1, 0).Value = "ZAIKO_KAISI_YMD";
            this.spdMain_Sheet1.Cells.Get(2, 0).Value = "KESSAN_MD";
            this.spdMain_Sheet1.Cells.Get(3, 0).Value = "INP_MIN_YMD";
            this.spdMain_Sheet1.Cells.Get(4, 0).Value = "INP_MAX_YMD";
            this.spdMain_Sheet1.Cells.Get(5, 0).Value = "INP_MIN_YMD_JYUHTU";
            this.spdMain_Sheet1.Cells.Get(6, 0).Value = "INP_MAX_YMD_JYUHTU";
            this.spdMain_Sheet1.Cells.Get(7, 0).Value = "ZEI_SANSYUTU";
            this.spdMain_Sheet1.Cells.Get(8, 0).Value = "ZEI_KEISAN_TOKSK";
            this.spdMain_Sheet1.Cells.Get(9, 0).Value = "ZEI_KEISAN_SIRSK";
            this.spdMain_Sheet1.Cells.Get(10, 0).Value = "TAX_LAST_LINE_NO";
            this.spdMain_Sheet1.Cells.Get(11, 0).Value = "KAZEI_URI_CD";
            this.spdMain_Sheet1.Cells.Get(12, 0).Value = "KAZEI_SIR_CD";
            this.spdMain_Sheet1.Cells.Get(13, 0).Value = "HIKAZEI_URI_CD";
            this.spdMain_Sheet1.Cells.Get(14, 0).Value = "HIKAZEI_SIR_CD";
            this.spdMain_Sheet1.Cells.Get(15, 0).Value = "INP_TAN_KBN";
            this.spdMain_Sheet1.Cells.Get(16, 0).Value = "TOKHIN_TANKA_KBN";
            this.spdMain_Sheet1.Cells.Get(17, 0).Value = "SIRHIN_TANKA_KBN";
            this.spdMain_Sheet1.Cells.Get(18, 0).Value = "SIME_DOUJI_KAKUTEI";
            this.spdMain_Sheet1.Cells.Get(19, 0).Value = "CHECK_GENKAWARE";
            this.spdMain_Sheet1.Cells.Get(20, 0).Value = "CHECK_ZAIKO";
            this.spdMain_Sheet1.Cells.Get(21, 0).Value = "USE_NYUKN_KESI";
            this.spdMain_Sheet1.Cells.Get(22, 0).Value = "USE_SHA_KESI";
            this.spdMain_Sheet1.Cells.Get(23, 0).Value = "USE_GENKA_TO_TANKA";
            this.spdMain_Sheet1.Cells.Get(24, 0).Value = "SIR_HISSU_HTUNO";
            this.spdMain_Sheet1.Cells.Get(25, 0).Value = "USE_ZEIDENPYU";
            this.spdMain_Sheet1.Cells.Get(26, 0).Value = "URI_AUTO_SYUKKAKBN";
            this.spdMain_Sheet1.Cells.Get(27, 0).Value = "SIR_AUTO_SYUKKAKBN";
            this.spdMain_Sheet1.Cells.Get(28, 0).Value = "JYU_USE_MITGENKA";
            this.spdMain_Sheet1.Cells.Get(29, 0).Value = "SYUKKA_URI_YMD";
            this.spdMain_Sheet1.Cells.Get(30, 0).Value = "KENSYU_DIRECT_URI";
            this.spdMain_Sheet1.Cells.Get(31, 0).Value = "KENSYU_SEIBI_SUMI_SUR";
            this.spdMain_Sheet1.Cells.Get(32, 0).Value = "KENSYU_INIT_KENSYU_YMD_BLANK";
            this.spdMain_Sheet1.Cells.Get(33, 0).Value = "TANA_HOU";
            this.spdMain_Sheet1.Cells.Get(34, 0).Value = "GENKA_HOU";
            this.spdMain_Sheet1.Cells.Get(35, 0).Value = "ZAIKO_KJN";
            this.spdMain_Sheet1.Cells.Get(36, 0).Value = "SEIQKYOKA_KBN";
            this.spdMain_Sheet1.Cells.Get(37, 0).Value = "SIHAKYOKA_KBN";
            this.spdMain_Sheet1.Cells.Get(38, 0).Value = "KNSK_SIYO_HAJIMARU";
            this.spdMain_Sheet1.Cells.Get(39, 0).Value = "KNSK_INIT_JIGYOU";
            this.spdMain_Sheet1.Cells.Get(40, 0).Value = "KNSK_INIT_URI_NOUNYU";
            this.spdMain_Sheet1.Cells.Get(41, 0).Value = "KNSK_INIT_URI_HIN";
            this.spdMain_Sheet1.Cells.Get(42, 0).Value = "KNSK_INIT_SIR_CHOKUSO";
            this.spdMain_Sheet1.Cells.Get(43, 0).Value = "KNSK_INIT_SIR_HIN";
            this.spdMain_Sheet1.Cells.Get(44, 0).Value = "DENPYO_KENSAKU_INIT_ON";
            this.spdMain_Sheet1.Cells.Get(45, 0).Value = "MST_SEARCH_TOP";
            this.spdMain_Sheet1.Cells.Get(46, 0).Value = "DEN_SEARCH_TOP";
            this.spdMain_Sheet1.Cells.Get(47, 0).Value = "HYOJI_SETTEI_TANTO";
            this.spdMain_Sheet1.Cells.Get(48, 0).Value = "FB_NYUKIN_FORMAT";
            this.spdMain_Sheet1.Cells.Get(49, 0).Value = "FB_NYUKIN_SEARCH_SEQSK";
            this.spdMain_Sheet1.Cells.Get(50, 0).Value = "FB_NYUKIN_TESURYO_AUTO";
            this.spdMain_Sheet1.Cells.Get(51, 0).Value = "FB_NYUKIN_TESURYO_MIN";
            this.spdMain_Sheet1.Cells.Get(52, 0).Value = "FB_NYUKIN_TESURYO_MAX";
            this.spdMain_Sheet1.Cells.Get(53, 0).Value = "TANKA_SYOSU_DISP";
            this.spdMain_Sheet1.Cells.Get(54, 0).Value = "SUR_SYOSU_DISP";
            this.spdMain_Sheet1.Cells.Get(55, 0).Value = "JUR_SYOSU_DISP";
            this.spdMain_Sheet1.Cells.Get(56, 0).Value = "KIKAKU_TITLE";
            this.spdMain_Sheet1.Cells.Get(57, 0).Value = "HIN_GAZO_DIR";
            this.spdMain_Sheet1.Cells.Get(58, 0).Value = "HIWARI_TNK_HSU_HOU";
            this.spdMain_Sheet1.Cells.Get(59, 0).Value = "HOSYO_TOUROKUSAKI";
            this.spdMain_Sheet1.Cells.Get(60, 0).Value = "HOSYO_SEQ_KBN_INI";
            this.spdMain_Sheet1.Cells.Get(61, 0).Value = "TOKSK_KBN1";
            this.spdMain_Sheet1.Cells.Get(62, 0).Value = "TOKSK_KBN2";
            this.spdMain_Sheet1.Cells.Get(63, 0).Value = "TOKSK_KBN3";
            this.spdMain_Sheet1.Cells.Get(64, 0).Value = "TOKSK_KBN4";
            this.spdMain_Sheet1.Cells.Get(65, 0).Value = "TOKSK_KBN5";
            this.spdMain_Sheet1.Cells.Get(66, 0).Value = "SIRSK_KBN1";
            this.spdMain_Sheet1.Cells.Get(67, 0).Value = "SIRSK_KBN2";
            this.spdMain_Sheet1.Cells.Get(68, 0).Value = "SIRSK_KBN3";
            this.spdMain_Sheet1.Cells.Get(69, 0).Value = "SIRSK_KBN4";
            this.spdMain_Sheet1.Cells.Get(70, 0).Value = "SIRSK_KBN5";
            this.spdMain_Sheet1.Cells.Get(71, 0).Value = "HIN_KBN1";
            this.spdMain_Sheet1.Cells.Get(72, 0).Value = "HIN_KBN2";
            this.spdMain_Sheet1.Cells.Get(73, 0).Value = "HIN_KBN3";
            this.spdMain_Sheet1.Cells.Get(74, 0).Value = "HIN_KBN4";
            this.spdMain_Sheet1.Cells.Get(75, 0).Value = "HIN_KBN5";
            this.spdMain_Sheet1.Cells.Get(76, 0).Value = "HIN_BNR1";
            this.spdMain_Sheet1.Cells.Get(77, 0).Value = "HIN_BNR2";
            this.spdMain_Sheet1.Cells.Get(78, 0).Value = "HIN_BNR3";
            this.spdMain_Sheet1.Cells.Get(79, 0).Value = "SEIBI_HIN_CD";
            this.spdMain_Sheet1.Cells.Get(80, 0).Value = "SYANAI_SEIBI1_TITLE";
            this.spdMain_Sheet1.Cells.Get(81, 0).Value = "SYANAI_SEIBI2_TITLE";
            this.spdMain_Sheet1.Cells.Get(82, 0).Value = "SYANAI_SEIBI3_TITLE";
            this.spdMain_Sheet1.ColumnFooter.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnFooter.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.Locked = false;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "運用設定キー";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "項目名";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "設定値（非表示）";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "設定値";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "変更後の設定値（非表示）";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "説明";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "変更可否";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 7).Value = "設定画面表示可否";
            this.spdMain_Sheet1.ColumnHeader.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ColumnHeader.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ColumnHeader.Rows.Get(0).Height = 19F;
            this.spdMain_Sheet1.Columns.Get(0).Label = "運用設定キー";
            this.spdMain_Sheet1.Columns.Get(0).Width = 221F;
            this.spdMain_Sheet1.Columns.Get(1).Label = "項目名";
            this.spdMain_Sheet1.Columns.Get(1).Width = 276F;
            this.spdMain_Sheet1.Columns.Get(3).Label = "設定値";
            this.spdMain_Sheet1.Columns.Get(3).Width = 355F;
            this.spdMain_Sheet1.Columns.Get(5).Label = "説明";
            this.spdMain_Sheet1.Columns.Get(5).Width = 1400F;
            this.spdMain_Sheet1.DefaultStyle.BackColor = global::System.Drawing.Color.White;
            this.spdMain_Sheet1.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdMain_Sheet1.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.DefaultStyle.Parent = "DataAreaDefault";
            this.spdMain_Sheet1.FilterBar.DefaultStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBar.DefaultStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBar.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.spdMain_Sheet1.FilterBar.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.FilterBarHeaderStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBarHeaderStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBarHeaderStyle.Locked = false;
            this.spdMain_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.spdMain_Sheet1.FilterBarHeaderStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.Protect = true;
            this.spdMain_Sheet1.RowHeader.Columns.Default.Resizable = false;
            this.spdMain_Sheet1.RowHeader.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.RowHeader.DefaultStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdMain_Sheet1.RowHeader.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdMain_Sheet1.RowHeader.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.RowHeader.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.RowHeader.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.SheetCornerStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdMain_Sheet1.SheetCornerStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdMain_Sheet1.SheetCornerStyle.Locked = false;
            this.spdMain_Sheet1.SheetCornerStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.SheetCornerStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ReferenceStyle = global::FarPoint.Win.Spread.Model.ReferenceStyle.A1;
            // 
            // txtItiranDate
            // 
            this.txtItiranDate.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtItiranDate.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            this.txtItiranDate.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranDate.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranDate.HighlightText = global::GrapeCity.Win.Editors.HighlightText.All;
            this.txtItiranDate.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.txtItiranDate.Location = new global::System.Drawing.Point(25, 3);
            this.txtItiranDate.Name = "txtItiranDate";
            this.txtItiranDate.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtItiranDate.orgMaxValue = "9999/12/31";
            this.txtItiranDate.orgMinValue = "0001/01/01";
            this.txtItiranDate.PromptChar = ' ';
            this.GcShortcut1.SetShortcuts(this.txtItiranDate, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.Space}, new object[] {
                this.txtItiranDate}, new string[] {
                "SwitchDropDown"}));
            this.txtItiranDate.Size = new global::System.Drawing.Size(107, 21);
            this.txtItiranDate.Spin.AllowSpin = false;
            this.txtItiranDate.Spin.SpinOnKeys = false;
            this.txtItiranDate.TabIndex = 0;
            this.txtItiranDate.Value = new global::System.DateTime(2010, 6, 23, 15, 59, 45, 0);
            // 
            // cboItiranCombo
            // 
            this.cboItiranCombo.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboItiranCombo.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            this.cboItiranCombo.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboItiranCombo.DropDown.AllowResize = false;
            this.cboItiranCombo.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboItiranCombo.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboItiranCombo.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.cboItiranCombo.ListHeaderPane.Visible = false;
            this.cboItiranCombo.Location = new global::System.Drawing.Point(138, 4);
            this.cboItiranCombo.Name = "cboItiranCombo";
            this.cboItiranCombo.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.GcShortcut1.SetShortcuts(this.cboItiranCombo, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.Space}, new object[] {
                this.cboItiranCombo}, new string[] {
                "SwitchDropDown"}));
            this.cboItiranCombo.Size = new global::System.Drawing.Size(120, 20);
            this.cboItiranCombo.Spin.AllowSpin = false;
            this.cboItiranCombo.Spin.SpinOnKeys = false;
            this.cboItiranCombo.TabIndex = 1;
            // 
            // txtItiranStr
            // 
            this.txtItiranStr.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtItiranStr.AcceptsTabChar = global::GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtItiranStr.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            this.txtItiranStr.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranStr.Ellipsis = global::GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtItiranStr.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranStr.HighlightText = true;
            this.txtItiranStr.Location = new global::System.Drawing.Point(270, 4);
            this.txtItiranStr.MaxLengthUnit = global::GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtItiranStr.Name = "txtItiranStr";
            this.txtItiranStr.Size = new global::System.Drawing.Size(120, 20);
            this.txtItiranStr.TabIndex = 2;
            // 
            // txtItiranNum
            // 
            this.txtItiranNum.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtItiranNum.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            this.txtItiranNum.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranNum.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranNum.HighlightText = true;
            this.txtItiranNum.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.txtItiranNum.Location = new global::System.Drawing.Point(25, 30);
            this.txtItiranNum.Name = "txtItiranNum";
            this.txtItiranNum.orgDisableArrowKeys = false;
            this.txtItiranNum.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtItiranNum.orgMaxValue = new decimal(new int[] {
                    -1,
                    -1,
                    -1,
                    0});
            this.txtItiranNum.orgMinValue = new decimal(new int[] {
                    -1,
                    -1,
                    -1,
                    -2147483648});
            this.txtItiranNum.Size = new global::System.Drawing.Size(120, 20);
            this.txtItiranNum.Spin.AllowSpin = false;
            this.txtItiranNum.Spin.SpinOnKeys = false;
            this.txtItiranNum.TabIndex = 4;
            // 
            // pnlDefault
            // 
            this.pnlDefault.Controls.Add(this.txtItiranMstCd);
            this.pnlDefault.Controls.Add(this.spdMain);
            this.pnlDefault.Controls.Add(this.txtDummy);
            this.pnlDefault.Controls.Add(this.txtItiranDate);
            this.pnlDefault.Controls.Add(this.txtItiranNum);
            this.pnlDefault.Controls.Add(this.cboItiranCombo);
            this.pnlDefault.Controls.Add(this.txtItiranStr);
            this.pnlDefault.Location = new global::System.Drawing.Point(15, 174);
            this.pnlDefault.Name = "pnlDefault";
            this.pnlDefault.Size = new global::System.Drawing.Size(586, 172);
            this.pnlDefault.TabIndex = 20;
            // 
            // txtItiranMstCd
            // 
            this.txtItiranMstCd.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtItiranMstCd.AllowSpace = global::GrapeCity.Win.Editors.AllowSpace.None;
            this.txtItiranMstCd.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            this.txtItiranMstCd.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranMstCd.Ellipsis = global::GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtItiranMstCd.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranMstCd.Format = "Aa9#";
            this.txtItiranMstCd.HighlightText = true;
            this.txtItiranMstCd.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.txtItiranMstCd.Location = new global::System.Drawing.Point(34, 61);
            this.txtItiranMstCd.MaxLength = 14;
            this.txtItiranMstCd.MaxLengthUnit = global::GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtItiranMstCd.Name = "txtItiranMstCd";
            this.txtItiranMstCd.orgGenbaCdText = null;
            this.txtItiranMstCd.orgGetSoukoZaikoNotNeed = true;
            this.txtItiranMstCd.orgHinBnrCd1Text = null;
            this.txtItiranMstCd.orgHinBnrCd2Text = null;
            this.txtItiranMstCd.orgHinBnrCd3Text = null;
            this.txtItiranMstCd.orgInvalidCdClear = false;
            this.txtItiranMstCd.orgLabelNm1 = null;
            this.txtItiranMstCd.orgLabelNm2 = null;
            this.txtItiranMstCd.orgLabelRm = null;
            this.txtItiranMstCd.orgNeedHinSyokeihiFl = -1;
            this.txtItiranMstCd.orgNeedKeyDownSansyo = true;
            this.txtItiranMstCd.orgNeedTanpinFl = FKDef.genmFindTapinFl.All;
            this.txtItiranMstCd.orgNeedValidCheck = true;
            this.txtItiranMstCd.orgNeedZaikoYou = false;
            this.txtItiranMstCd.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll;
            this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Hin;
            this.txtItiranMstCd.orgTokskCdText = null;
            this.txtItiranMstCd.Size = new global::System.Drawing.Size(120, 20);
            this.txtItiranMstCd.TabIndex = 5;
            // 
            // pnlKaikei
            // 
            this.pnlKaikei.AutoScroll = true;
            this.pnlKaikei.Controls.Add(this.grpBugyo);
            this.pnlKaikei.Controls.Add(this.Panel1);
            this.pnlKaikei.Location = new global::System.Drawing.Point(449, 57);
            this.pnlKaikei.Name = "pnlKaikei";
            this.pnlKaikei.Size = new global::System.Drawing.Size(700, 440);
            this.pnlKaikei.TabIndex = 21;
            // 
            // grpBugyo
            // 
            this.grpBugyo.Controls.Add(this.pnlBugyoI);
            this.grpBugyo.Dock = System.Windows.Forms.DockStyle.Top;
            this.grpBugyo.Location = new global::System.Drawing.Point(0, 174);
            this.grpBugyo.Name = "grpBugyo";
            this.grpBugyo.Size = new global::System.Drawing.Size(683, 286);
            this.grpBugyo.TabIndex = 1;
            this.grpBugyo.TabStop = false;
            this.grpBugyo.Text = "奉行設定";
            // 
            // pnlBugyoI
            // 
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_KMK_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_DENNO);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_DENNO);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_KMK_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_DENNO);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_KMK_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_TORSK_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_HJO_CD);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_TORSK_CD);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_HJO_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_TORSK_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_HJO_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_BMN_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_BMN_CD);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_BMN_CD);
            this.pnlBugyoI.Location = new global::System.Drawing.Point(231, 166);
            this.pnlBugyoI.Name = "pnlBugyoI";
            this.pnlBugyoI.Size = new global::System.Drawing.Size(678, 126);
            this.pnlBugyoI.TabIndex = 7;
            // 
            // lblTitleBUGYO_I_KETA_KMK_CD
            // 
            this.lblTitleBUGYO_I_KETA_KMK_CD.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_KMK_CD.Location = new global::System.Drawing.Point(10, 4);
            this.lblTitleBUGYO_I_KETA_KMK_CD.Name = "lblTitleBUGYO_I_KETA_KMK_CD";
            this.lblTitleBUGYO_I_KETA_KMK_CD.Size = new global::System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_KMK_CD.TabIndex = 8;
            this.lblTitleBUGYO_I_KETA_KMK_CD.Text = "勘定科目コード桁数";
            this.lblTitleBUGYO_I_KETA_KMK_CD.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtBUGYO_I_KETA_DENNO
            // 
            this.txtBUGYO_I_KETA_DENNO.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtBUGYO_I_KETA_DENNO.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_DENNO.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_DENNO.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_DENNO.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_DENNO.HighlightText = true;
            this.txtBUGYO_I_KETA_DENNO.Location = new global::System.Drawing.Point(167, 95);
            this.txtBUGYO_I_KETA_DENNO.Name = "txtBUGYO_I_KETA_DENNO";
            this.txtBUGYO_I_KETA_DENNO.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_DENNO.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtBUGYO_I_KETA_DENNO.orgMaxValue = new decimal(new int[] {
                    15,
                    0,
                    0,
                    0});
            this.txtBUGYO_I_KETA_DENNO.orgMinValue = new decimal(new int[] {
                    6,
                    0,
                    0,
                    0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_DENNO, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.F2,
                global::System.Windows.Forms.Keys.Subtract,
                global::System.Windows.Forms.Keys.OemMinus,
                global::System.Windows.Forms.Keys.LButton | global::System.Windows.Forms.Keys.MButton | global::System.Windows.Forms.Keys.Back | global::System.Windows.Forms.Keys.Control}, new object[] {
                this.txtBUGYO_I_KETA_DENNO,
                this.txtBUGYO_I_KETA_DENNO,
                this.txtBUGYO_I_KETA_DENNO,
                this.txtBUGYO_I_KETA_DENNO}, new string[] {
                "SetZero",
                "SwitchSign",
                "SwitchSign",
                "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_DENNO.SideButtons.AddRange(new global::GrapeCity.Win.Editors.SideButtonBase[] {
                this.SpinButton6});
            this.txtBUGYO_I_KETA_DENNO.Size = new global::System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_DENNO.TabIndex = 4;
            this.txtBUGYO_I_KETA_DENNO.Value = new decimal(new int[] {
                    2000,
                    0,
                    0,
                    0});
            // 
            // SpinButton6
            // 
            this.SpinButton6.Name = "SpinButton6";
            // 
            // lblBUGYO_I_KETA_DENNO
            // 
            this.lblBUGYO_I_KETA_DENNO.AutoSize = true;
            this.lblBUGYO_I_KETA_DENNO.Location = new global::System.Drawing.Point(257, 98);
            this.lblBUGYO_I_KETA_DENNO.Name = "lblBUGYO_I_KETA_DENNO";
            this.lblBUGYO_I_KETA_DENNO.Size = new global::System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_DENNO.TabIndex = 21;
            this.lblBUGYO_I_KETA_DENNO.Text = "説明";
            // 
            // lblBUGYO_I_KETA_KMK_CD
            // 
            this.lblBUGYO_I_KETA_KMK_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_KMK_CD.Location = new global::System.Drawing.Point(257, 7);
            this.lblBUGYO_I_KETA_KMK_CD.Name = "lblBUGYO_I_KETA_KMK_CD";
            this.lblBUGYO_I_KETA_KMK_CD.Size = new global::System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_KMK_CD.TabIndex = 9;
            this.lblBUGYO_I_KETA_KMK_CD.Text = "説明";
            // 
            // lblTitleBUGYO_I_KETA_DENNO
            // 
            this.lblTitleBUGYO_I_KETA_DENNO.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_DENNO.Location = new global::System.Drawing.Point(10, 95);
            this.lblTitleBUGYO_I_KETA_DENNO.Name = "lblTitleBUGYO_I_KETA_DENNO";
            this.lblTitleBUGYO_I_KETA_DENNO.Size = new global::System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_DENNO.TabIndex = 20;
            this.lblTitleBUGYO_I_KETA_DENNO.Text = "伝票No桁数";
            this.lblTitleBUGYO_I_KETA_DENNO.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtBUGYO_I_KETA_KMK_CD
            // 
            this.txtBUGYO_I_KETA_KMK_CD.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtBUGYO_I_KETA_KMK_CD.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_KMK_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_KMK_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_KMK_CD.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_KMK_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_KMK_CD.Location = new global::System.Drawing.Point(167, 4);
            this.txtBUGYO_I_KETA_KMK_CD.Name = "txtBUGYO_I_KETA_KMK_CD";
            this.txtBUGYO_I_KETA_KMK_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_KMK_CD.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtBUGYO_I_KETA_KMK_CD.orgMaxValue = new decimal(new int[] {
                    4,
                    0,
                    0,
                    0});
            this.txtBUGYO_I_KETA_KMK_CD.orgMinValue = new decimal(new int[] {
                    3,
                    0,
                    0,
                    0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_KMK_CD, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.F2,
                global::System.Windows.Forms.Keys.Subtract,
                global::System.Windows.Forms.Keys.OemMinus,
                global::System.Windows.Forms.Keys.LButton | global::System.Windows.Forms.Keys.MButton | global::System.Windows.Forms.Keys.Back | global::System.Windows.Forms.Keys.Control}, new object[] {
                this.txtBUGYO_I_KETA_KMK_CD,
                this.txtBUGYO_I_KETA_KMK_CD,
                this.txtBUGYO_I_KETA_KMK_CD,
                this.txtBUGYO_I_KETA_KMK_CD}, new string[] {
                "SetZero",
                "SwitchSign",
                "SwitchSign",
                "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_KMK_CD.SideButtons.AddRange(new global::GrapeCity.Win.Editors.SideButtonBase[] {
                this.SpinButton2});
            this.txtBUGYO_I_KETA_KMK_CD.Size = new global::System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_KMK_CD.TabIndex = 0;
            this.txtBUGYO_I_KETA_KMK_CD.Value = new decimal(new int[] {
                    2000,
                    0,
                    0,
                    0});
            // 
            // SpinButton2
            // 
            this.SpinButton2.Name = "SpinButton2";
            // 
            // txtBUGYO_I_KETA_TORSK_CD
            // 
            this.txtBUGYO_I_KETA_TORSK_CD.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtBUGYO_I_KETA_TORSK_CD.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_TORSK_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_TORSK_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_TORSK_CD.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_TORSK_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_TORSK_CD.Location = new global::System.Drawing.Point(167, 72);
            this.txtBUGYO_I_KETA_TORSK_CD.Name = "txtBUGYO_I_KETA_TORSK_CD";
            this.txtBUGYO_I_KETA_TORSK_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_TORSK_CD.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtBUGYO_I_KETA_TORSK_CD.orgMaxValue = new decimal(new int[] {
                    13,
                    0,
                    0,
                    0});
            this.txtBUGYO_I_KETA_TORSK_CD.orgMinValue = new decimal(new int[] {
                    1,
                    0,
                    0,
                    0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_TORSK_CD, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.F2,
                global::System.Windows.Forms.Keys.Subtract,
                global::System.Windows.Forms.Keys.OemMinus,
                global::System.Windows.Forms.Keys.LButton | global::System.Windows.Forms.Keys.MButton | global::System.Windows.Forms.Keys.Back | global::System.Windows.Forms.Keys.Control}, new object[] {
                this.txtBUGYO_I_KETA_TORSK_CD,
                this.txtBUGYO_I_KETA_TORSK_CD,
                this.txtBUGYO_I_KETA_TORSK_CD,
                this.txtBUGYO_I_KETA_TORSK_CD}, new string[] {
                "SetZero",
                "SwitchSign",
                "SwitchSign",
                "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_TORSK_CD.SideButtons.AddRange(new global::GrapeCity.Win.Editors.SideButtonBase[] {
                this.SpinButton5});
            this.txtBUGYO_I_KETA_TORSK_CD.Size = new global::System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_TORSK_CD.TabIndex = 3;
            this.txtBUGYO_I_KETA_TORSK_CD.Value = new decimal(new int[] {
                    2000,
                    0,
                    0,
                    0});
            // 
            // SpinButton5
            // 
            this.SpinButton5.Name = "SpinButton5";
            // 
            // lblTitleBUGYO_I_KETA_HJO_CD
            // 
            this.lblTitleBUGYO_I_KETA_HJO_CD.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_HJO_CD.Location = new global::System.Drawing.Point(10, 26);
            this.lblTitleBUGYO_I_KETA_HJO_CD.Name = "lblTitleBUGYO_I_KETA_HJO_CD";
            this.lblTitleBUGYO_I_KETA_HJO_CD.Size = new global::System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_HJO_CD.TabIndex = 11;
            this.lblTitleBUGYO_I_KETA_HJO_CD.Text = "補助科目コード桁数";
            this.lblTitleBUGYO_I_KETA_HJO_CD.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblBUGYO_I_KETA_TORSK_CD
            // 
            this.lblBUGYO_I_KETA_TORSK_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_TORSK_CD.Location = new global::System.Drawing.Point(257, 75);
            this.lblBUGYO_I_KETA_TORSK_CD.Name = "lblBUGYO_I_KETA_TORSK_CD";
            this.lblBUGYO_I_KETA_TORSK_CD.Size = new global::System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_TORSK_CD.TabIndex = 18;
            this.lblBUGYO_I_KETA_TORSK_CD.Text = "説明";
            // 
            // lblBUGYO_I_KETA_HJO_CD
            // 
            this.lblBUGYO_I_KETA_HJO_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_HJO_CD.Location = new global::System.Drawing.Point(257, 29);
            this.lblBUGYO_I_KETA_HJO_CD.Name = "lblBUGYO_I_KETA_HJO_CD";
            this.lblBUGYO_I_KETA_HJO_CD.Size = new global::System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_HJO_CD.TabIndex = 12;
            this.lblBUGYO_I_KETA_HJO_CD.Text = "説明";
            // 
            // lblTitleBUGYO_I_KETA_TORSK_CD
            // 
            this.lblTitleBUGYO_I_KETA_TORSK_CD.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Location = new global::System.Drawing.Point(10, 72);
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Name = "lblTitleBUGYO_I_KETA_TORSK_CD";
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Size = new global::System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_TORSK_CD.TabIndex = 17;
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Text = "取引先コード桁数";
            this.lblTitleBUGYO_I_KETA_TORSK_CD.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtBUGYO_I_KETA_HJO_CD
            // 
            this.txtBUGYO_I_KETA_HJO_CD.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtBUGYO_I_KETA_HJO_CD.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_HJO_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_HJO_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_HJO_CD.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_HJO_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_HJO_CD.Location = new global::System.Drawing.Point(167, 26);
            this.txtBUGYO_I_KETA_HJO_CD.Name = "txtBUGYO_I_KETA_HJO_CD";
            this.txtBUGYO_I_KETA_HJO_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_HJO_CD.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtBUGYO_I_KETA_HJO_CD.orgMaxValue = new decimal(new int[] {
                    4,
                    0,
                    0,
                    0});
            this.txtBUGYO_I_KETA_HJO_CD.orgMinValue = new decimal(new int[] {
                    1,
                    0,
                    0,
                    0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_HJO_CD, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.F2,
                global::System.Windows.Forms.Keys.Subtract,
                global::System.Windows.Forms.Keys.OemMinus,
                global::System.Windows.Forms.Keys.LButton | global::System.Windows.Forms.Keys.MButton | global::System.Windows.Forms.Keys.Back | global::System.Windows.Forms.Keys.Control}, new object[] {
                this.txtBUGYO_I_KETA_HJO_CD,
                this.txtBUGYO_I_KETA_HJO_CD,
                this.txtBUGYO_I_KETA_HJO_CD,
                this.txtBUGYO_I_KETA_HJO_CD}, new string[] {
                "SetZero",
                "SwitchSign",
                "SwitchSign",
                "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_HJO_CD.SideButtons.AddRange(new global::GrapeCity.Win.Editors.SideButtonBase[] {
                this.SpinButton3});
            this.txtBUGYO_I_KETA_HJO_CD.Size = new global::System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_HJO_CD.TabIndex = 1;
            this.txtBUGYO_I_KETA_HJO_CD.Value = new decimal(new int[] {
                    2000,
                    0,
                    0,
                    0});
            // 
            // SpinButton3
            // 
            this.SpinButton3.Name = "SpinButton3";
            // 
            // txtBUGYO_I_KETA_BMN_CD
            // 
            this.txtBUGYO_I_KETA_BMN_CD.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtBUGYO_I_KETA_BMN_CD.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_BMN_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_BMN_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_BMN_CD.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_BMN_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_BMN_CD.Location = new global::System.Drawing.Point(167, 49);
            this.txtBUGYO_I_KETA_BMN_CD.Name = "txtBUGYO_I_KETA_BMN_CD";
            this.txtBUGYO_I_KETA_BMN_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_BMN_CD.orgInvalidValueAction = global::GrapeCity.Win.Editors.ValueProcessOption.Restore;
            this.txtBUGYO_I_KETA_BMN_CD.orgMaxValue = new decimal(new int[] {
                    4,
                    0,
                    0,
                    0});
            this.txtBUGYO_I_KETA_BMN_CD.orgMinValue = new decimal(new int[] {
                    1,
                    0,
                    0,
                    0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_BMN_CD, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.F2,
                global::System.Windows.Forms.Keys.Subtract,
                global::System.Windows.Forms.Keys.OemMinus,
                global::System.Windows.Forms.Keys.LButton | global::System.Windows.Forms.Keys.MButton | global::System.Windows.Forms.Keys.Back | global::System.Windows.Forms.Keys.Control}, new object[] {
                this.txtBUGYO_I_KETA_BMN_CD,
                this.txtBUGYO_I_KETA_BMN_CD,
                this.txtBUGYO_I_KETA_BMN_CD,
                this.txtBUGYO_I_KETA_BMN_CD}, new string[] {
                "SetZero",
                "SwitchSign",
                "SwitchSign",
                "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_BMN_CD.SideButtons.AddRange(new global::GrapeCity.Win.Editors.SideButtonBase[] {
                this.SpinButton4});
            this.txtBUGYO_I_KETA_BMN_CD.Size = new global::System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_BMN_CD.TabIndex = 2;
            this.txtBUGYO_I_KETA_BMN_CD.Value = new decimal(new int[] {
                    2000,
                    0,
                    0,
                    0});
            // 
            // SpinButton4
            // 
            this.SpinButton4.Name = "SpinButton4";
            // 
            // lblTitleBUGYO_I_KETA_BMN_CD
            // 
            this.lblTitleBUGYO_I_KETA_BMN_CD.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_BMN_CD.Location = new global::System.Drawing.Point(10, 49);
            this.lblTitleBUGYO_I_KETA_BMN_CD.Name = "lblTitleBUGYO_I_KETA_BMN_CD";
            this.lblTitleBUGYO_I_KETA_BMN_CD.Size = new global::System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_BMN_CD.TabIndex = 14;
            this.lblTitleBUGYO_I_KETA_BMN_CD.Text = "部門コード桁数";
            this.lblTitleBUGYO_I_KETA_BMN_CD.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblBUGYO_I_KETA_BMN_CD
            // 
            this.lblBUGYO_I_KETA_BMN_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_BMN_CD.Location = new global::System.Drawing.Point(257, 52);
            this.lblBUGYO_I_KETA_BMN_CD.Name = "lblBUGYO_I_KETA_BMN_CD";
            this.lblBUGYO_I_KETA_BMN_CD.Size = new global::System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_BMN_CD.TabIndex = 15;
            this.lblBUGYO_I_KETA_BMN_CD.Text = "説明";
            // 
            // Panel1
            // 
            this.Panel1.Controls.Add(this.lblTitleKAIKEI_SOFT);
            this.Panel1.Controls.Add(this.cboKAIKEI_SOFT);
            this.Panel1.Controls.Add(this.lblTitleSIWAKE_HIN_SYU_KIHON);
            this.Panel1.Controls.Add(this.lblTitleTENKIKYOKA_KBN);
            this.Panel1.Controls.Add(this.lblKAIKEI_SOFT);
            this.Panel1.Controls.Add(this.lblTitleAKAKUROTENKI_KBN);
            this.Panel1.Controls.Add(this.cboSIWAKE_HIN_SYU_KIHON);
            this.Panel1.Controls.Add(this.lblSIWAKE_BMN);
            this.Panel1.Controls.Add(this.cboTENKIKYOKA_KBN);
            this.Panel1.Controls.Add(this.lblAKAKUROTENKI_KBN);
            this.Panel1.Controls.Add(this.lblSIWAKE_HIN_SYU_KIHON);
            this.Panel1.Controls.Add(this.lblTitleSIWAKE_BMN);
            this.Panel1.Controls.Add(this.lblTENKIKYOKA_KBN);
            this.Panel1.Controls.Add(this.cboAKAKUROTENKI_KBN);
            this.Panel1.Controls.Add(this.cboSIWAKE_BMN);
            this.Panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.Panel1.Location = new global::System.Drawing.Point(0, 0);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new global::System.Drawing.Size(683, 174);
            this.Panel1.TabIndex = 0;
            // 
            // lblTitleKAIKEI_SOFT
            // 
            this.lblTitleKAIKEI_SOFT.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleKAIKEI_SOFT.Location = new global::System.Drawing.Point(15, 20);
            this.lblTitleKAIKEI_SOFT.Name = "lblTitleKAIKEI_SOFT";
            this.lblTitleKAIKEI_SOFT.Size = new global::System.Drawing.Size(132, 19);
            this.lblTitleKAIKEI_SOFT.TabIndex = 1;
            this.lblTitleKAIKEI_SOFT.Text = "連動会計ソフト";
            this.lblTitleKAIKEI_SOFT.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cboKAIKEI_SOFT
            // 
            this.cboKAIKEI_SOFT.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboKAIKEI_SOFT.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.cboKAIKEI_SOFT.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboKAIKEI_SOFT.DisabledBackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.cboKAIKEI_SOFT.DisabledForeColor = global::System.Drawing.Color.Black;
            this.cboKAIKEI_SOFT.DropDown.AllowDrop = false;
            this.cboKAIKEI_SOFT.DropDown.AllowResize = false;
            this.cboKAIKEI_SOFT.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboKAIKEI_SOFT.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboKAIKEI_SOFT.ForeColor = global::System.Drawing.Color.Black;
            this.cboKAIKEI_SOFT.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.cboKAIKEI_SOFT.ListDisabledItemStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.cboKAIKEI_SOFT.ListDisabledItemStyle.ForeColor = global::System.Drawing.Color.Black;
            this.cboKAIKEI_SOFT.ListHeaderPane.Visible = false;
            this.cboKAIKEI_SOFT.Location = new global::System.Drawing.Point(147, 20);
            this.cboKAIKEI_SOFT.Name = "cboKAIKEI_SOFT";
            this.cboKAIKEI_SOFT.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboKAIKEI_SOFT.ReadOnly = true;
            this.cboKAIKEI_SOFT.Size = new global::System.Drawing.Size(120, 19);
            this.cboKAIKEI_SOFT.TabIndex = 0;
            // 
            // lblTitleSIWAKE_HIN_SYU_KIHON
            // 
            this.lblTitleSIWAKE_HIN_SYU_KIHON.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleSIWAKE_HIN_SYU_KIHON.Location = new global::System.Drawing.Point(15, 142);
            this.lblTitleSIWAKE_HIN_SYU_KIHON.Name = "lblTitleSIWAKE_HIN_SYU_KIHON";
            this.lblTitleSIWAKE_HIN_SYU_KIHON.Size = new global::System.Drawing.Size(132, 19);
            this.lblTitleSIWAKE_HIN_SYU_KIHON.TabIndex = 1;
            this.lblTitleSIWAKE_HIN_SYU_KIHON.Text = "基本料の科目設定";
            this.lblTitleSIWAKE_HIN_SYU_KIHON.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTitleTENKIKYOKA_KBN
            // 
            this.lblTitleTENKIKYOKA_KBN.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleTENKIKYOKA_KBN.Location = new global::System.Drawing.Point(15, 110);
            this.lblTitleTENKIKYOKA_KBN.Name = "lblTitleTENKIKYOKA_KBN";
            this.lblTitleTENKIKYOKA_KBN.Size = new global::System.Drawing.Size(132, 19);
            this.lblTitleTENKIKYOKA_KBN.TabIndex = 1;
            this.lblTitleTENKIKYOKA_KBN.Text = "転記済修正";
            this.lblTitleTENKIKYOKA_KBN.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblKAIKEI_SOFT
            // 
            this.lblKAIKEI_SOFT.AutoSize = true;
            this.lblKAIKEI_SOFT.Location = new global::System.Drawing.Point(273, 23);
            this.lblKAIKEI_SOFT.Name = "lblKAIKEI_SOFT";
            this.lblKAIKEI_SOFT.Size = new global::System.Drawing.Size(35, 13);
            this.lblKAIKEI_SOFT.TabIndex = 1;
            this.lblKAIKEI_SOFT.Text = "説明";
            // 
            // lblTitleAKAKUROTENKI_KBN
            // 
            this.lblTitleAKAKUROTENKI_KBN.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleAKAKUROTENKI_KBN.Location = new global::System.Drawing.Point(15, 80);
            this.lblTitleAKAKUROTENKI_KBN.Name = "lblTitleAKAKUROTENKI_KBN";
            this.lblTitleAKAKUROTENKI_KBN.Size = new global::System.Drawing.Size(132, 19);
            this.lblTitleAKAKUROTENKI_KBN.TabIndex = 1;
            this.lblTitleAKAKUROTENKI_KBN.Text = "赤黒転記する";
            this.lblTitleAKAKUROTENKI_KBN.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cboSIWAKE_HIN_SYU_KIHON
            // 
            this.cboSIWAKE_HIN_SYU_KIHON.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboSIWAKE_HIN_SYU_KIHON.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboSIWAKE_HIN_SYU_KIHON.DropDown.AllowResize = false;
            this.cboSIWAKE_HIN_SYU_KIHON.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSIWAKE_HIN_SYU_KIHON.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboSIWAKE_HIN_SYU_KIHON.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem1.Value = "しない";
            listItem1.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem1});
            listItem1.Tag = "0";
            subItem2.Value = "する";
            listItem2.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem2});
            listItem2.Tag = "1";
            this.cboSIWAKE_HIN_SYU_KIHON.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem1,
            listItem2});
            this.cboSIWAKE_HIN_SYU_KIHON.ListHeaderPane.Visible = false;
            this.cboSIWAKE_HIN_SYU_KIHON.Location = new global::System.Drawing.Point(147, 142);
            this.cboSIWAKE_HIN_SYU_KIHON.Name = "cboSIWAKE_HIN_SYU_KIHON";
            this.cboSIWAKE_HIN_SYU_KIHON.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboSIWAKE_HIN_SYU_KIHON.Size = new global::System.Drawing.Size(120, 19);
            this.cboSIWAKE_HIN_SYU_KIHON.TabIndex = 4;
            // 
            // lblSIWAKE_BMN
            // 
            this.lblSIWAKE_BMN.AutoSize = true;
            this.lblSIWAKE_BMN.Location = new global::System.Drawing.Point(273, 53);
            this.lblSIWAKE_BMN.Name = "lblSIWAKE_BMN";
            this.lblSIWAKE_BMN.Size = new global::System.Drawing.Size(35, 13);
            this.lblSIWAKE_BMN.TabIndex = 1;
            this.lblSIWAKE_BMN.Text = "説明";
            // 
            // cboTENKIKYOKA_KBN
            // 
            this.cboTENKIKYOKA_KBN.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboTENKIKYOKA_KBN.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboTENKIKYOKA_KBN.DropDown.AllowResize = false;
            this.cboTENKIKYOKA_KBN.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTENKIKYOKA_KBN.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboTENKIKYOKA_KBN.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem3.Value = "しない";
            listItem3.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem3});
            listItem3.Tag = "0";
            subItem4.Value = "する";
            listItem4.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem4});
            listItem4.Tag = "1";
            this.cboTENKIKYOKA_KBN.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem3,
            listItem4});
            this.cboTENKIKYOKA_KBN.ListHeaderPane.Visible = false;
            this.cboTENKIKYOKA_KBN.Location = new global::System.Drawing.Point(147, 110);
            this.cboTENKIKYOKA_KBN.Name = "cboTENKIKYOKA_KBN";
            this.cboTENKIKYOKA_KBN.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboTENKIKYOKA_KBN.Size = new global::System.Drawing.Size(120, 19);
            this.cboTENKIKYOKA_KBN.TabIndex = 3;
            // 
            // lblAKAKUROTENKI_KBN
            // 
            this.lblAKAKUROTENKI_KBN.AutoSize = true;
            this.lblAKAKUROTENKI_KBN.Location = new global::System.Drawing.Point(273, 83);
            this.lblAKAKUROTENKI_KBN.Name = "lblAKAKUROTENKI_KBN";
            this.lblAKAKUROTENKI_KBN.Size = new global::System.Drawing.Size(35, 13);
            this.lblAKAKUROTENKI_KBN.TabIndex = 1;
            this.lblAKAKUROTENKI_KBN.Text = "説明";
            // 
            // lblSIWAKE_HIN_SYU_KIHON
            // 
            this.lblSIWAKE_HIN_SYU_KIHON.AutoSize = true;
            this.lblSIWAKE_HIN_SYU_KIHON.Location = new global::System.Drawing.Point(273, 145);
            this.lblSIWAKE_HIN_SYU_KIHON.Name = "lblSIWAKE_HIN_SYU_KIHON";
            this.lblSIWAKE_HIN_SYU_KIHON.Size = new global::System.Drawing.Size(35, 13);
            this.lblSIWAKE_HIN_SYU_KIHON.TabIndex = 1;
            this.lblSIWAKE_HIN_SYU_KIHON.Text = "説明";
            // 
            // lblTitleSIWAKE_BMN
            // 
            this.lblTitleSIWAKE_BMN.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleSIWAKE_BMN.Location = new global::System.Drawing.Point(15, 50);
            this.lblTitleSIWAKE_BMN.Name = "lblTitleSIWAKE_BMN";
            this.lblTitleSIWAKE_BMN.Size = new global::System.Drawing.Size(132, 19);
            this.lblTitleSIWAKE_BMN.TabIndex = 1;
            this.lblTitleSIWAKE_BMN.Text = "仕訳部門使用";
            this.lblTitleSIWAKE_BMN.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTENKIKYOKA_KBN
            // 
            this.lblTENKIKYOKA_KBN.AutoSize = true;
            this.lblTENKIKYOKA_KBN.Location = new global::System.Drawing.Point(273, 113);
            this.lblTENKIKYOKA_KBN.Name = "lblTENKIKYOKA_KBN";
            this.lblTENKIKYOKA_KBN.Size = new global::System.Drawing.Size(35, 13);
            this.lblTENKIKYOKA_KBN.TabIndex = 1;
            this.lblTENKIKYOKA_KBN.Text = "説明";
            // 
            // cboAKAKUROTENKI_KBN
            // 
            this.cboAKAKUROTENKI_KBN.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboAKAKUROTENKI_KBN.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboAKAKUROTENKI_KBN.DropDown.AllowResize = false;
            this.cboAKAKUROTENKI_KBN.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboAKAKUROTENKI_KBN.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboAKAKUROTENKI_KBN.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem5.Value = "しない";
            listItem5.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem5});
            listItem5.Tag = "0";
            subItem6.Value = "する";
            listItem6.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem6});
            listItem6.Tag = "1";
            this.cboAKAKUROTENKI_KBN.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem5,
            listItem6});
            this.cboAKAKUROTENKI_KBN.ListHeaderPane.Visible = false;
            this.cboAKAKUROTENKI_KBN.Location = new global::System.Drawing.Point(147, 80);
            this.cboAKAKUROTENKI_KBN.Name = "cboAKAKUROTENKI_KBN";
            this.cboAKAKUROTENKI_KBN.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboAKAKUROTENKI_KBN.Size = new global::System.Drawing.Size(120, 19);
            this.cboAKAKUROTENKI_KBN.TabIndex = 2;
            // 
            // cboSIWAKE_BMN
            // 
            this.cboSIWAKE_BMN.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboSIWAKE_BMN.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboSIWAKE_BMN.DropDown.AllowResize = false;
            this.cboSIWAKE_BMN.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSIWAKE_BMN.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboSIWAKE_BMN.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem7.Value = "しない";
            listItem7.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem7});
            listItem7.Tag = "0";
            subItem8.Value = "する";
            listItem8.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem8});
            listItem8.Tag = "1";
            this.cboSIWAKE_BMN.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem7,
            listItem8});
            this.cboSIWAKE_BMN.ListHeaderPane.Visible = false;
            this.cboSIWAKE_BMN.Location = new global::System.Drawing.Point(147, 50);
            this.cboSIWAKE_BMN.Name = "cboSIWAKE_BMN";
            this.cboSIWAKE_BMN.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboSIWAKE_BMN.Size = new global::System.Drawing.Size(120, 19);
            this.cboSIWAKE_BMN.TabIndex = 1;
            // 
            // pnlHyoji
            // 
            this.pnlHyoji.Controls.Add(this.lblFAQ_Url);
            this.pnlHyoji.Controls.Add(this.txtFAQ_UserId);
            this.pnlHyoji.Controls.Add(this.txtFAQ_VerNo);
            this.pnlHyoji.Controls.Add(this.Label3);
            this.pnlHyoji.Controls.Add(this.Label2);
            this.pnlHyoji.Controls.Add(this.spdHyoji);
            this.pnlHyoji.Controls.Add(this.Label4);
            this.pnlHyoji.Controls.Add(this.Label1);
            this.pnlHyoji.Controls.Add(this.lblFB_HIKI_NYUKIN_OPTION);
            this.pnlHyoji.Controls.Add(this.cboFB_HIKI_NYUKIN_OPTION);
            this.pnlHyoji.Controls.Add(this.lblTitleFB_HIKI_NYUKIN_OPTION);
            this.pnlHyoji.Controls.Add(this.cboOPTION_SIR_KANRI);
            this.pnlHyoji.Controls.Add(this.cboHANDY_OPTION);
            this.pnlHyoji.Controls.Add(this.cboMIHARAI_OPTION);
            this.pnlHyoji.Controls.Add(this.lblTitleOPTION_SIR_KANRI);
            this.pnlHyoji.Controls.Add(this.lblOPTION_SIR_KANRI);
            this.pnlHyoji.Controls.Add(this.lblTitleHANDY_OPTION);
            this.pnlHyoji.Controls.Add(this.lblHANDY_OPTION);
            this.pnlHyoji.Controls.Add(this.lblMIHARAI_OPTION);
            this.pnlHyoji.Controls.Add(this.lblTitleMIHARAI_OPTION);
            this.pnlHyoji.Location = new global::System.Drawing.Point(267, 99);
            this.pnlHyoji.Name = "pnlHyoji";
            this.pnlHyoji.Size = new global::System.Drawing.Size(417, 258);
            this.pnlHyoji.TabIndex = 22;
            // 
            // lblFAQ_Url
            // 
            this.lblFAQ_Url.AutoSize = true;
            this.lblFAQ_Url.Location = new global::System.Drawing.Point(217, 205);
            this.lblFAQ_Url.Name = "lblFAQ_Url";
            this.lblFAQ_Url.Size = new global::System.Drawing.Size(77, 13);
            this.lblFAQ_Url.TabIndex = 15;
            this.lblFAQ_Url.TabStop = true;
            this.lblFAQ_Url.Text = "LinkLabel1";
            // 
            // txtFAQ_UserId
            // 
            this.txtFAQ_UserId.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtFAQ_UserId.AcceptsTabChar = global::GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtFAQ_UserId.AllowSpace = global::GrapeCity.Win.Editors.AllowSpace.None;
            this.txtFAQ_UserId.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtFAQ_UserId.DropDown.AllowDrop = false;
            this.txtFAQ_UserId.Ellipsis = global::GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtFAQ_UserId.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtFAQ_UserId.Format = "H";
            this.txtFAQ_UserId.HighlightText = true;
            this.txtFAQ_UserId.Location = new global::System.Drawing.Point(212, 178);
            this.txtFAQ_UserId.MaxLengthUnit = global::GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtFAQ_UserId.Name = "txtFAQ_UserId";
            this.txtFAQ_UserId.Size = new global::System.Drawing.Size(71, 19);
            this.txtFAQ_UserId.TabIndex = 14;
            // 
            // txtFAQ_VerNo
            // 
            this.txtFAQ_VerNo.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtFAQ_VerNo.AcceptsTabChar = global::GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtFAQ_VerNo.AllowSpace = global::GrapeCity.Win.Editors.AllowSpace.None;
            this.txtFAQ_VerNo.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.txtFAQ_VerNo.DropDown.AllowDrop = false;
            this.txtFAQ_VerNo.Ellipsis = global::GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtFAQ_VerNo.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtFAQ_VerNo.Format = "9";
            this.txtFAQ_VerNo.HighlightText = true;
            this.txtFAQ_VerNo.Location = new global::System.Drawing.Point(212, 155);
            this.txtFAQ_VerNo.MaxLengthUnit = global::GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtFAQ_VerNo.Name = "txtFAQ_VerNo";
            this.GcShortcut1.SetShortcuts(this.txtFAQ_VerNo, new global::GrapeCity.Win.Editors.ShortcutCollection(new global::System.Windows.Forms.Keys[] {
                global::System.Windows.Forms.Keys.F2}, new object[] {
                this.txtFAQ_VerNo}, new string[] {
                "ShortcutClear"}));
            this.txtFAQ_VerNo.Size = new global::System.Drawing.Size(71, 19);
            this.txtFAQ_VerNo.TabIndex = 13;
            // 
            // Label3
            // 
            this.Label3.AutoSize = true;
            this.Label3.Location = new global::System.Drawing.Point(25, 140);
            this.Label3.Name = "Label3";
            this.Label3.Size = new global::System.Drawing.Size(28, 13);
            this.Label3.TabIndex = 27;
            this.Label3.Text = "FAQ";
            // 
            // Label2
            // 
            this.Label2.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.Label2.Location = new global::System.Drawing.Point(25, 178);
            this.Label2.Name = "Label2";
            this.Label2.Size = new global::System.Drawing.Size(186, 19);
            this.Label2.TabIndex = 23;
            this.Label2.Text = "ユーザID";
            this.Label2.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // spdHyoji
            // 
            this.spdHyoji.AccessibleDescription = "spdHyoji, Sheet1, Row 0, Column 0, SEIQ_SIM_YMD";
            this.spdHyoji.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(245)))), ((int)(((byte)(240)))));
            this.spdHyoji.HorizontalScrollBarPolicy = global::FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdHyoji.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            this.spdHyoji.Location = new global::System.Drawing.Point(19, 242);
            this.spdHyoji.Name = "spdHyoji";
            this.spdHyoji.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            this.spdHyoji.Sheets.AddRange(new global::FarPoint.Win.Spread.SheetView[] {
            this.spdHyoji_Sheet1});
            this.spdHyoji.Size = new global::System.Drawing.Size(737, 344);
            this.spdHyoji.TabIndex = 0;
            this.spdHyoji.VerticalScrollBarPolicy = global::FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdHyoji.Visible = false;
            // 
            // spdHyoji_Sheet1
            // 
            this.spdHyoji_Sheet1.Reset();
            this.spdHyoji_Sheet1.SheetName = "Sheet1";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.spdHyoji_Sheet1.ReferenceStyle = global::FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.spdHyoji_Sheet1.RowCount = 4;
            this.spdHyoji_Sheet1.ActiveSkin = new global::FarPoint.Win.Spread.SheetSkin("FKCommonSkin", global::System.Drawing.SystemColors.AppWorkspace, global::System.Drawing.Color.White, global::System.Drawing.Color.Black, global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(153)))), ((int)(((byte)(153))))), global::FarPoint.Win.Spread.GridLines.Both, global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), global::System.Drawing.Color.Empty, global::System.Drawing.Color.Black, global::System.Drawing.Color.Empty, global::System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51)))))
            , global::System.Drawing.Color.White, global::System.Drawing.Color.Empty, global::System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.spdHyoji_Sheet1.Cells.Get(0, 0).Value = "SEIQ_SIM_YMD";
            this.spdHyoji_Sheet1.Cells.Get(1, 0).Value = "SHA_SIM_YMD";
            this.spdHyoji_Sheet1.Cells.Get(2, 0).Value = "DLT_LOG_YMD";
            this.spdHyoji_Sheet1.Cells.Get(3, 0).Value = "DLT_SETL_YMD";
            this.spdHyoji_Sheet1.ColumnFooter.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnFooter.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.Locked = false;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "運用設定キー";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "項目名";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "設定値（非表示）";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "設定値";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "変更後の設定値（非表示）";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "説明";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "変更可否";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 7).Value = "設定画面表示可否";
            this.spdHyoji_Sheet1.ColumnHeader.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ColumnHeader.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ColumnHeader.Rows.Get(0).Height = 19F;
            this.spdHyoji_Sheet1.Columns.Get(0).Label = "運用設定キー";
            this.spdHyoji_Sheet1.Columns.Get(0).Width = 214F;
            this.spdHyoji_Sheet1.Columns.Get(1).Label = "項目名";
            this.spdHyoji_Sheet1.Columns.Get(1).Width = 232F;
            this.spdHyoji_Sheet1.Columns.Get(3).Label = "設定値";
            this.spdHyoji_Sheet1.Columns.Get(3).Width = 175F;
            this.spdHyoji_Sheet1.Columns.Get(5).Label = "説明";
            this.spdHyoji_Sheet1.Columns.Get(5).Width = 643F;
            this.spdHyoji_Sheet1.DefaultStyle.BackColor = global::System.Drawing.Color.White;
            this.spdHyoji_Sheet1.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.DefaultStyle.Parent = "DataAreaDefault";
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.BackColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.ForeColor = global::System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.Locked = false;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.Protect = true;
            this.spdHyoji_Sheet1.RowHeader.Columns.Default.Resizable = false;
            this.spdHyoji_Sheet1.RowHeader.Columns.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.RowHeader.Rows.Default.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.SheetCornerStyle.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdHyoji_Sheet1.SheetCornerStyle.ForeColor = global::System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.SheetCornerStyle.Locked = false;
            this.spdHyoji_Sheet1.SheetCornerStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.SheetCornerStyle.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.VisualStyles = global::FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ReferenceStyle = global::FarPoint.Win.Spread.Model.ReferenceStyle.A1;
            // 
            // Label4
            // 
            this.Label4.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.Label4.Location = new global::System.Drawing.Point(25, 202);
            this.Label4.Name = "Label4";
            this.Label4.Size = new global::System.Drawing.Size(186, 19);
            this.Label4.TabIndex = 24;
            this.Label4.Text = "顧客別FAQサーチURL";
            this.Label4.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // Label1
            // 
            this.Label1.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.Label1.Location = new global::System.Drawing.Point(25, 155);
            this.Label1.Name = "Label1";
            this.Label1.Size = new global::System.Drawing.Size(186, 19);
            this.Label1.TabIndex = 25;
            this.Label1.Text = "バージョンNo";
            this.Label1.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblFB_HIKI_NYUKIN_OPTION
            // 
            this.lblFB_HIKI_NYUKIN_OPTION.AutoSize = true;
            this.lblFB_HIKI_NYUKIN_OPTION.Location = new global::System.Drawing.Point(337, 102);
            this.lblFB_HIKI_NYUKIN_OPTION.Name = "lblFB_HIKI_NYUKIN_OPTION";
            this.lblFB_HIKI_NYUKIN_OPTION.Size = new global::System.Drawing.Size(35, 13);
            this.lblFB_HIKI_NYUKIN_OPTION.TabIndex = 21;
            this.lblFB_HIKI_NYUKIN_OPTION.Text = "説明";
            this.lblFB_HIKI_NYUKIN_OPTION.Visible = false;
            // 
            // cboFB_HIKI_NYUKIN_OPTION
            // 
            this.cboFB_HIKI_NYUKIN_OPTION.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboFB_HIKI_NYUKIN_OPTION.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboFB_HIKI_NYUKIN_OPTION.DropDown.AllowResize = false;
            this.cboFB_HIKI_NYUKIN_OPTION.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFB_HIKI_NYUKIN_OPTION.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboFB_HIKI_NYUKIN_OPTION.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem9.Value = "しない";
            listItem9.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem9});
            listItem9.Tag = "0";
            subItem10.Value = "する";
            listItem10.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem10});
            listItem10.Tag = "1";
            this.cboFB_HIKI_NYUKIN_OPTION.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem9,
            listItem10});
            this.cboFB_HIKI_NYUKIN_OPTION.ListHeaderPane.Visible = false;
            this.cboFB_HIKI_NYUKIN_OPTION.Location = new global::System.Drawing.Point(212, 100);
            this.cboFB_HIKI_NYUKIN_OPTION.Name = "cboFB_HIKI_NYUKIN_OPTION";
            this.cboFB_HIKI_NYUKIN_OPTION.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboFB_HIKI_NYUKIN_OPTION.Size = new global::System.Drawing.Size(120, 19);
            this.cboFB_HIKI_NYUKIN_OPTION.TabIndex = 12;
            // 
            // lblTitleFB_HIKI_NYUKIN_OPTION
            // 
            this.lblTitleFB_HIKI_NYUKIN_OPTION.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Location = new global::System.Drawing.Point(25, 100);
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Name = "lblTitleFB_HIKI_NYUKIN_OPTION";
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Size = new global::System.Drawing.Size(186, 19);
            this.lblTitleFB_HIKI_NYUKIN_OPTION.TabIndex = 20;
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Text = "FB引落・入金オプション";
            this.lblTitleFB_HIKI_NYUKIN_OPTION.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cboOPTION_SIR_KANRI
            // 
            this.cboOPTION_SIR_KANRI.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboOPTION_SIR_KANRI.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboOPTION_SIR_KANRI.DropDown.AllowResize = false;
            this.cboOPTION_SIR_KANRI.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboOPTION_SIR_KANRI.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboOPTION_SIR_KANRI.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem11.Value = "しない";
            listItem11.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem11});
            listItem11.Tag = "0";
            subItem12.Value = "する";
            listItem12.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem12});
            listItem12.Tag = "1";
            this.cboOPTION_SIR_KANRI.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem11,
            listItem12});
            this.cboOPTION_SIR_KANRI.ListHeaderPane.Visible = false;
            this.cboOPTION_SIR_KANRI.Location = new global::System.Drawing.Point(212, 33);
            this.cboOPTION_SIR_KANRI.Name = "cboOPTION_SIR_KANRI";
            this.cboOPTION_SIR_KANRI.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboOPTION_SIR_KANRI.Size = new global::System.Drawing.Size(120, 19);
            this.cboOPTION_SIR_KANRI.TabIndex = 9;
            // 
            // cboHANDY_OPTION
            // 
            this.cboHANDY_OPTION.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboHANDY_OPTION.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboHANDY_OPTION.DropDown.AllowResize = false;
            this.cboHANDY_OPTION.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboHANDY_OPTION.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboHANDY_OPTION.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem13.Value = "しない";
            listItem13.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem13});
            listItem13.Tag = "0";
            subItem14.Value = "する";
            listItem14.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem14});
            listItem14.Tag = "1";
            this.cboHANDY_OPTION.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem13,
            listItem14});
            this.cboHANDY_OPTION.ListHeaderPane.Visible = false;
            this.cboHANDY_OPTION.Location = new global::System.Drawing.Point(212, 78);
            this.cboHANDY_OPTION.Name = "cboHANDY_OPTION";
            this.cboHANDY_OPTION.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboHANDY_OPTION.Size = new global::System.Drawing.Size(120, 19);
            this.cboHANDY_OPTION.TabIndex = 11;
            this.cboHANDY_OPTION.Visible = false;
            // 
            // cboMIHARAI_OPTION
            // 
            this.cboMIHARAI_OPTION.AcceptsCrLf = global::GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboMIHARAI_OPTION.ContentAlignment = global::System.Drawing.ContentAlignment.MiddleLeft;
            this.cboMIHARAI_OPTION.DropDown.AllowResize = false;
            this.cboMIHARAI_OPTION.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMIHARAI_OPTION.FlatStyle = global::GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboMIHARAI_OPTION.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
            subItem15.Value = "しない";
            listItem15.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem15});
            listItem15.Tag = "0";
            subItem16.Value = "する";
            listItem16.SubItems.AddRange(new global::GrapeCity.Win.Editors.SubItem[] {
            subItem16});
            listItem16.Tag = "1";
            this.cboMIHARAI_OPTION.Items.AddRange(new global::GrapeCity.Win.Editors.ListItem[] {
            listItem15,
            listItem16});
            this.cboMIHARAI_OPTION.ListHeaderPane.Visible = false;
            this.cboMIHARAI_OPTION.Location = new global::System.Drawing.Point(212, 56);
            this.cboMIHARAI_OPTION.Name = "cboMIHARAI_OPTION";
            this.cboMIHARAI_OPTION.Padding = new global::System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboMIHARAI_OPTION.Size = new global::System.Drawing.Size(120, 19);
            this.cboMIHARAI_OPTION.TabIndex = 10;
            // 
            // lblTitleOPTION_SIR_KANRI
            // 
            this.lblTitleOPTION_SIR_KANRI.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleOPTION_SIR_KANRI.Location = new global::System.Drawing.Point(25, 33);
            this.lblTitleOPTION_SIR_KANRI.Name = "lblTitleOPTION_SIR_KANRI";
            this.lblTitleOPTION_SIR_KANRI.Size = new global::System.Drawing.Size(186, 19);
            this.lblTitleOPTION_SIR_KANRI.TabIndex = 15;
            this.lblTitleOPTION_SIR_KANRI.Text = "仕入管理オプション";
            this.lblTitleOPTION_SIR_KANRI.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblOPTION_SIR_KANRI
            // 
            this.lblOPTION_SIR_KANRI.AutoSize = true;
            this.lblOPTION_SIR_KANRI.Location = new global::System.Drawing.Point(338, 36);
            this.lblOPTION_SIR_KANRI.Name = "lblOPTION_SIR_KANRI";
            this.lblOPTION_SIR_KANRI.Size = new global::System.Drawing.Size(35, 13);
            this.lblOPTION_SIR_KANRI.TabIndex = 12;
            this.lblOPTION_SIR_KANRI.Text = "説明";
            // 
            // lblTitleHANDY_OPTION
            // 
            this.lblTitleHANDY_OPTION.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleHANDY_OPTION.Location = new global::System.Drawing.Point(25, 78);
            this.lblTitleHANDY_OPTION.Name = "lblTitleHANDY_OPTION";
            this.lblTitleHANDY_OPTION.Size = new global::System.Drawing.Size(186, 19);
            this.lblTitleHANDY_OPTION.TabIndex = 16;
            this.lblTitleHANDY_OPTION.Text = "ハンディ連携オプション";
            this.lblTitleHANDY_OPTION.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            this.lblTitleHANDY_OPTION.Visible = false;
            // 
            // lblHANDY_OPTION
            // 
            this.lblHANDY_OPTION.AutoSize = true;
            this.lblHANDY_OPTION.Location = new global::System.Drawing.Point(338, 81);
            this.lblHANDY_OPTION.Name = "lblHANDY_OPTION";
            this.lblHANDY_OPTION.Size = new global::System.Drawing.Size(35, 13);
            this.lblHANDY_OPTION.TabIndex = 13;
            this.lblHANDY_OPTION.Text = "説明";
            this.lblHANDY_OPTION.Visible = false;
            // 
            // lblMIHARAI_OPTION
            // 
            this.lblMIHARAI_OPTION.AutoSize = true;
            this.lblMIHARAI_OPTION.Location = new global::System.Drawing.Point(338, 59);
            this.lblMIHARAI_OPTION.Name = "lblMIHARAI_OPTION";
            this.lblMIHARAI_OPTION.Size = new global::System.Drawing.Size(35, 13);
            this.lblMIHARAI_OPTION.TabIndex = 14;
            this.lblMIHARAI_OPTION.Text = "説明";
            // 
            // lblTitleMIHARAI_OPTION
            // 
            this.lblTitleMIHARAI_OPTION.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleMIHARAI_OPTION.Location = new global::System.Drawing.Point(25, 56);
            this.lblTitleMIHARAI_OPTION.Name = "lblTitleMIHARAI_OPTION";
            this.lblTitleMIHARAI_OPTION.Size = new global::System.Drawing.Size(186, 19);
            this.lblTitleMIHARAI_OPTION.TabIndex = 17;
            this.lblTitleMIHARAI_OPTION.Text = "未払金オプション";
            this.lblTitleMIHARAI_OPTION.TextAlign = global::System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlSetumei
            // 
            this.pnlSetumei.Controls.Add(this.lblSetumei);
            this.pnlSetumei.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlSetumei.Location = new global::System.Drawing.Point(0, 458);
            this.pnlSetumei.Name = "pnlSetumei";
            this.pnlSetumei.Size = new global::System.Drawing.Size(788, 28);
            this.pnlSetumei.TabIndex = 25;
            // 
            // lblSetumei
            // 
            this.lblSetumei.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblSetumei.Font = new global::System.Drawing.Font("ＭＳ ゴシック", 9.75F, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.lblSetumei.Location = new global::System.Drawing.Point(0, 0);
            this.lblSetumei.Name = "lblSetumei";
            this.lblSetumei.Size = new global::System.Drawing.Size(788, 28);
            this.lblSetumei.TabIndex = 47;
            this.lblSetumei.Text = "項目説明文";
            this.lblSetumei.TextAlign = global::System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FRM_C15_001
            // 
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(7F, 13F);
            this.ClientSize = new global::System.Drawing.Size(792, 566);
            this.Name = "FRM_C15_001";
            this.StartPosition = global::System.Windows.Forms.FormStartPosition.Manual;
            this.pnlFoot.ResumeLayout(false);
            this.pnlTitle.ResumeLayout(false);
            this.pnlTitle.PerformLayout();
            this.pnl1.ResumeLayout(false);
            this.pnlSentaku.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.FpSpread1)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.SheetView1)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtDummy)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdMain)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdMain_Sheet1)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranDate)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboItiranCombo)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranStr)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranNum)).EndInit();
            this.pnlDefault.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.txtItiranMstCd)).EndInit();
            this.pnlKaikei.ResumeLayout(false);
            this.grpBugyo.ResumeLayout(false);
            this.pnlBugyoI.ResumeLayout(false);
            this.pnlBugyoI.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_DENNO)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_KMK_CD)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_TORSK_CD)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_HJO_CD)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_BMN_CD)).EndInit();
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboKAIKEI_SOFT)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboSIWAKE_HIN_SYU_KIHON)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboTENKIKYOKA_KBN)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboAKAKUROTENKI_KBN)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboSIWAKE_BMN)).EndInit();
            this.pnlHyoji.ResumeLayout(false);
            this.pnlHyoji.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtFAQ_UserId)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.txtFAQ_VerNo)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdHyoji)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.spdHyoji_Sheet1)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboFB_HIKI_NYUKIN_OPTION)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboOPTION_SIR_KANRI)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboHANDY_OPTION)).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)(this.cboMIHARAI_OPTION)).EndInit();
            this.pnlSetumei.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        private global::System.ComponentModel.BackgroundWorker bgWorkerHyoji;
        private global::MiteRio.Ani_ProgressRev Ani_ProgressRev1;
        private global::System.ComponentModel.BackgroundWorker bgWorkerKousin;
        private global::System.Windows.Forms.Panel pnlSentaku;
        private global::System.Windows.Forms.RadioButton RadioButton3;
        private global::System.Windows.Forms.RadioButton RadioButton2;
        private global::System.Windows.Forms.RadioButton RadioButton1;
        private global::FarPoint.Win.Spread.FpSpread FpSpread1;
        private global::FarPoint.Win.Spread.SheetView SheetView1;
        private global::MiteRio.Ctl_GcColorText txtDummy;
        private global::FarPoint.Win.Spread.FpSpread spdMain;
        private global::FarPoint.Win.Spread.SheetView spdMain_Sheet1;
        private global::MiteRio.Ctl_GcColorDate txtItiranDate;
        private global::MiteRio.Ctl_GcColorCombo cboItiranCombo;
        private global::MiteRio.Ctl_GcColorText txtItiranStr;
        private global::MiteRio.Ctl_GcColorNum txtItiranNum;
        private global::System.Windows.Forms.Panel pnlDefault;
        private global::MiteRio.Ctl_GcCdBox txtItiranMstCd;
        private global::System.Windows.Forms.Panel pnlKaikei;
        private global::System.Windows.Forms.GroupBox grpBugyo;
        private global::System.Windows.Forms.Panel pnlBugyoI;
        private global::System.Windows.Forms.Label lblTitleBUGYO_I_KETA_KMK_CD;
        private global::MiteRio.Ctl_GcColorNum txtBUGYO_I_KETA_DENNO;
        private global::GrapeCity.Win.Editors.SpinButton SpinButton6;
        private global::System.Windows.Forms.Label lblBUGYO_I_KETA_DENNO;
        private global::System.Windows.Forms.Label lblBUGYO_I_KETA_KMK_CD;
        private global::System.Windows.Forms.Label lblTitleBUGYO_I_KETA_DENNO;
        private global::MiteRio.Ctl_GcColorNum txtBUGYO_I_KETA_KMK_CD;
        private global::GrapeCity.Win.Editors.SpinButton SpinButton2;
        private global::MiteRio.Ctl_GcColorNum txtBUGYO_I_KETA_TORSK_CD;
        private global::GrapeCity.Win.Editors.SpinButton SpinButton5;
        private global::System.Windows.Forms.Label lblTitleBUGYO_I_KETA_HJO_CD;
        private global::System.Windows.Forms.Label lblBUGYO_I_KETA_TORSK_CD;
        private global::System.Windows.Forms.Label lblBUGYO_I_KETA_HJO_CD;
        private global::System.Windows.Forms.Label lblTitleBUGYO_I_KETA_TORSK_CD;
        private global::MiteRio.Ctl_GcColorNum txtBUGYO_I_KETA_HJO_CD;
        private global::GrapeCity.Win.Editors.SpinButton SpinButton3;
        private global::MiteRio.Ctl_GcColorNum txtBUGYO_I_KETA_BMN_CD;
        private global::GrapeCity.Win.Editors.SpinButton SpinButton4;
        private global::System.Windows.Forms.Label lblTitleBUGYO_I_KETA_BMN_CD;
        private global::System.Windows.Forms.Label lblBUGYO_I_KETA_BMN_CD;
        private global::System.Windows.Forms.Panel Panel1;
        private global::System.Windows.Forms.Label lblTitleKAIKEI_SOFT;
        private global::MiteRio.Ctl_GcColorCombo cboKAIKEI_SOFT;
        private global::System.Windows.Forms.Label lblTitleSIWAKE_HIN_SYU_KIHON;
        private global::System.Windows.Forms.Label lblTitleTENKIKYOKA_KBN;
        private global::System.Windows.Forms.Label lblKAIKEI_SOFT;
        private global::System.Windows.Forms.Label lblTitleAKAKUROTENKI_KBN;
        private global::MiteRio.Ctl_GcColorCombo cboSIWAKE_HIN_SYU_KIHON;
        private global::System.Windows.Forms.Label lblSIWAKE_BMN;
        private global::MiteRio.Ctl_GcColorCombo cboTENKIKYOKA_KBN;
        private global::System.Windows.Forms.Label lblAKAKUROTENKI_KBN;
        private global::System.Windows.Forms.Label lblSIWAKE_HIN_SYU_KIHON;
        private global::System.Windows.Forms.Label lblTitleSIWAKE_BMN;
        private global::System.Windows.Forms.Label lblTENKIKYOKA_KBN;
        private global::MiteRio.Ctl_GcColorCombo cboAKAKUROTENKI_KBN;
        private global::MiteRio.Ctl_GcColorCombo cboSIWAKE_BMN;
        private global::System.Windows.Forms.Panel pnlHyoji;
        private global::System.Windows.Forms.LinkLabel lblFAQ_Url;
        private global::MiteRio.Ctl_GcColorText txtFAQ_UserId;
        private global::MiteRio.Ctl_GcColorText txtFAQ_VerNo;
        private global::System.Windows.Forms.Label Label3;
        private global::System.Windows.Forms.Label Label2;
        private global::FarPoint.Win.Spread.FpSpread spdHyoji;
        private global::FarPoint.Win.Spread.SheetView spdHyoji_Sheet1;
        private global::System.Windows.Forms.Label Label4;
        private global::System.Windows.Forms.Label Label1;
        private global::System.Windows.Forms.Label lblFB_HIKI_NYUKIN_OPTION;
        private global::MiteRio.Ctl_GcColorCombo cboFB_HIKI_NYUKIN_OPTION;
        private global::System.Windows.Forms.Label lblTitleFB_HIKI_NYUKIN_OPTION;
        private global::MiteRio.Ctl_GcColorCombo cboOPTION_SIR_KANRI;
        private global::MiteRio.Ctl_GcColorCombo cboHANDY_OPTION;
        private global::MiteRio.Ctl_GcColorCombo cboMIHARAI_OPTION;
        private global::System.Windows.Forms.Label lblTitleOPTION_SIR_KANRI;
        private global::System.Windows.Forms.Label lblOPTION_SIR_KANRI;
        private global::System.Windows.Forms.Label lblTitleHANDY_OPTION;
        private global::System.Windows.Forms.Label lblHANDY_OPTION;
        private global::System.Windows.Forms.Label lblMIHARAI_OPTION;
        private global::System.Windows.Forms.Label lblTitleMIHARAI_OPTION;
        private global::GrapeCity.Win.Editors.GcShortcut GcShortcut1;
        private global::System.Windows.Forms.Panel pnlSetumei;
        private global::System.Windows.Forms.Label lblSetumei;
    }
}
