Partial Class FRM_DR53_001
    Inherits MiteRio.FRM_COM01_001

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim TextCellType5 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType6 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType7 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType8 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType9 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType10 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType11 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType12 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType13 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType14 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType15 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType16 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType17 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType18 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType19 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType20 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType21 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType22 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType23 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Me.Ani_ProgressRev1 = New MiteRio.Ani_ProgressRev()
        Me.grpKey = New System.Windows.Forms.GroupBox()
        Me.pnlKey = New System.Windows.Forms.Panel()
        Me.lblHenkYmd = New System.Windows.Forms.Label()
        Me.lblHenkYmd_Title = New System.Windows.Forms.Label()
        Me.lblTokskNm2 = New System.Windows.Forms.Label()
        Me.lblTokskNm1 = New System.Windows.Forms.Label()
        Me.lblGenbaNm2 = New System.Windows.Forms.Label()
        Me.lblTokskCd = New System.Windows.Forms.Label()
        Me.lblToksk_Title = New System.Windows.Forms.Label()
        Me.lblGenbaNm1 = New System.Windows.Forms.Label()
        Me.txtDenNo = New MiteRio.Ctl_GcColorText(Me.components)
        Me.DropDownButton1 = New GrapeCity.Win.Editors.DropDownButton()
        Me.lblDenNo_Title = New System.Windows.Forms.Label()
        Me.lblGenba_Title = New System.Windows.Forms.Label()
        Me.lblGenbaCd = New System.Windows.Forms.Label()
        Me.lblSoukoCd = New System.Windows.Forms.Label()
        Me.lblSoukoRm = New System.Windows.Forms.Label()
        Me.lblHikSouko_Title = New System.Windows.Forms.Label()
        Me.grpHd = New System.Windows.Forms.GroupBox()
        Me.pnlHd = New System.Windows.Forms.Panel()
        Me.pnlHdLine_4 = New System.Windows.Forms.Panel()
        Me.lblHan3Sirsk = New System.Windows.Forms.Label()
        Me.lblHan3Bikou = New System.Windows.Forms.Label()
        Me.lblHan3GenTanka = New System.Windows.Forms.Label()
        Me.lblHan3Tanka = New System.Windows.Forms.Label()
        Me.lblHan3Sur = New System.Windows.Forms.Label()
        Me.lblHan3HinNm = New System.Windows.Forms.Label()
        Me.lblHan3HinCd = New System.Windows.Forms.Label()
        Me.lblHan3_Title = New System.Windows.Forms.Label()
        Me.lblHan2Sirsk = New System.Windows.Forms.Label()
        Me.lblHan2Bikou = New System.Windows.Forms.Label()
        Me.lblHan2GenTanka = New System.Windows.Forms.Label()
        Me.lblHan2Tanka = New System.Windows.Forms.Label()
        Me.lblHan2Sur = New System.Windows.Forms.Label()
        Me.lblHan2HinNm = New System.Windows.Forms.Label()
        Me.lblHan2HinCd = New System.Windows.Forms.Label()
        Me.lblHan2_Title = New System.Windows.Forms.Label()
        Me.lblHan1Sirsk = New System.Windows.Forms.Label()
        Me.lblHan1Bikou = New System.Windows.Forms.Label()
        Me.lblHan1GenTanka = New System.Windows.Forms.Label()
        Me.lblHan1Tanka = New System.Windows.Forms.Label()
        Me.lblHan1Sur = New System.Windows.Forms.Label()
        Me.lblHan1HinNm = New System.Windows.Forms.Label()
        Me.lblHan1HinCd = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblHan1_Title = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlHdLine_2 = New System.Windows.Forms.Panel()
        Me.lblMemo = New System.Windows.Forms.Label()
        Me.lblTanCd = New System.Windows.Forms.Label()
        Me.btnMemo = New System.Windows.Forms.Button()
        Me.lblJigyouRm = New System.Windows.Forms.Label()
        Me.lblJigyou_Title = New System.Windows.Forms.Label()
        Me.lblTanRm = New System.Windows.Forms.Label()
        Me.lblTanto_Title = New System.Windows.Forms.Label()
        Me.pnlHdLine_1 = New System.Windows.Forms.Panel()
        Me.lblKensyuYmd = New System.Windows.Forms.Label()
        Me.lblKensyuYmd_Title = New System.Windows.Forms.Label()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.lblLeaseEndYmd = New System.Windows.Forms.Label()
        Me.lblLeaseEndYmd_Title = New System.Windows.Forms.Label()
        Me.grpBd = New System.Windows.Forms.GroupBox()
        Me.pnlBd_Spd = New System.Windows.Forms.Panel()
        Me.btnEditor_Seibi = New System.Windows.Forms.Button()
        Me.btnEditor = New System.Windows.Forms.Button()
        Me.spd1 = New FarPoint.Win.Spread.FpSpread()
        Me.spd1_Main = New FarPoint.Win.Spread.SheetView()
        Me.pnlRireki = New System.Windows.Forms.Panel()
        Me.btnMoveLast = New System.Windows.Forms.Button()
        Me.btnMoveNext = New System.Windows.Forms.Button()
        Me.lblLogFl = New System.Windows.Forms.Label()
        Me.lblMntYmd = New System.Windows.Forms.Label()
        Me.lblInpManRm = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblRirekiCnt = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblRirekiPos = New System.Windows.Forms.Label()
        Me.btnMovePrevious = New System.Windows.Forms.Button()
        Me.btnMoveFirst = New System.Windows.Forms.Button()
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.pnlSetumei = New System.Windows.Forms.Panel()
        Me.lblSetumei = New System.Windows.Forms.Label()
        Me.lblMntPgId = New System.Windows.Forms.Label()
        Me.lblMntPcNm = New System.Windows.Forms.Label()
        Me.lblSimeType = New System.Windows.Forms.Label()
        Me.lblZeiKbn_Title = New System.Windows.Forms.Label()
        Me.pnlFoot.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.grpKey.SuspendLayout()
        Me.pnlKey.SuspendLayout()
        CType(Me.txtDenNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHd.SuspendLayout()
        Me.pnlHd.SuspendLayout()
        Me.pnlHdLine_4.SuspendLayout()
        Me.pnlHdLine_2.SuspendLayout()
        Me.pnlHdLine_1.SuspendLayout()
        Me.grpBd.SuspendLayout()
        Me.pnlBd_Spd.SuspendLayout()
        CType(Me.spd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spd1_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRireki.SuspendLayout()
        Me.pnlSetumei.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFoot
        '
        Me.pnlFoot.Controls.Add(Me.lblMntPgId)
        Me.pnlFoot.Controls.Add(Me.lblMntPcNm)
        Me.pnlFoot.Controls.Add(Me.pnlRireki)
        Me.pnlFoot.Location = New System.Drawing.Point(0, 519)
        Me.pnlFoot.Size = New System.Drawing.Size(1266, 42)
        Me.pnlFoot.TabIndex = 3
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF6, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF7, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF8, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF9, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF10, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF11, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF12, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblF5, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF9, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF10, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF8, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF11, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF7, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF12, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF6, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.btnF5, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.pnlRireki, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblMntPcNm, 0)
        Me.pnlFoot.Controls.SetChildIndex(Me.lblMntPgId, 0)
        '
        'btnF5
        '
        Me.btnF5.Enabled = False
        Me.btnF5.Text = ""
        Me.btnF5.Visible = False
        '
        'btnF7
        '
        Me.btnF7.Enabled = False
        Me.btnF7.Text = ""
        Me.btnF7.Visible = False
        '
        'btnF11
        '
        Me.btnF11.Enabled = False
        Me.btnF11.Text = ""
        Me.btnF11.Visible = False
        '
        'btnF8
        '
        Me.btnF8.Enabled = False
        Me.btnF8.Text = ""
        Me.btnF8.Visible = False
        '
        'btnF10
        '
        Me.btnF10.Enabled = False
        Me.btnF10.Text = ""
        Me.btnF10.Visible = False
        '
        'btnF9
        '
        Me.btnF9.Enabled = False
        Me.btnF9.Text = ""
        Me.btnF9.Visible = False
        '
        'pnlTitle
        '
        Me.pnlTitle.Controls.Add(Me.Ani_ProgressRev1)
        Me.pnlTitle.Size = New System.Drawing.Size(1266, 34)
        Me.pnlTitle.TabIndex = 0
        Me.pnlTitle.Controls.SetChildIndex(Me.Ani_ProgressRev1, 0)
        Me.pnlTitle.Controls.SetChildIndex(Me.lblFrmTitle, 0)
        '
        'lblF5
        '
        Me.lblF5.Visible = False
        '
        'lblF11
        '
        Me.lblF11.Visible = False
        '
        'lblF10
        '
        Me.lblF10.Visible = False
        '
        'lblF9
        '
        Me.lblF9.Visible = False
        '
        'lblF8
        '
        Me.lblF8.Visible = False
        '
        'lblF7
        '
        Me.lblF7.Visible = False
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.TabIndex = 0
        Me.lblFrmTitle.Text = "検収更新履歴照会"
        '
        'pnl1
        '
        Me.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl1.Controls.Add(Me.grpBd)
        Me.pnl1.Controls.Add(Me.grpHd)
        Me.pnl1.Controls.Add(Me.grpKey)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Location = New System.Drawing.Point(0, 34)
        Me.pnl1.Size = New System.Drawing.Size(1266, 458)
        Me.pnl1.TabIndex = 1
        '
        'Ani_ProgressRev1
        '
        Me.Ani_ProgressRev1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ani_ProgressRev1.BackColor = System.Drawing.Color.Transparent
        Me.Ani_ProgressRev1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Ani_ProgressRev1.Location = New System.Drawing.Point(1154, 12)
        Me.Ani_ProgressRev1.Name = "Ani_ProgressRev1"
        Me.Ani_ProgressRev1.Size = New System.Drawing.Size(100, 15)
        Me.Ani_ProgressRev1.StepInterval = 100
        Me.Ani_ProgressRev1.TabIndex = 1
        Me.Ani_ProgressRev1.TopDotColor = System.Drawing.Color.OrangeRed
        Me.Ani_ProgressRev1.Visible = False
        '
        'grpKey
        '
        Me.grpKey.BackColor = System.Drawing.Color.Transparent
        Me.grpKey.Controls.Add(Me.pnlKey)
        Me.grpKey.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpKey.Location = New System.Drawing.Point(0, 0)
        Me.grpKey.Name = "grpKey"
        Me.grpKey.Size = New System.Drawing.Size(1264, 106)
        Me.grpKey.TabIndex = 1
        Me.grpKey.TabStop = False
        Me.grpKey.Text = "伝票指定"
        '
        'pnlKey
        '
        Me.pnlKey.Controls.Add(Me.lblSimeType)
        Me.pnlKey.Controls.Add(Me.lblZeiKbn_Title)
        Me.pnlKey.Controls.Add(Me.lblHenkYmd)
        Me.pnlKey.Controls.Add(Me.lblHenkYmd_Title)
        Me.pnlKey.Controls.Add(Me.lblTokskNm2)
        Me.pnlKey.Controls.Add(Me.lblTokskNm1)
        Me.pnlKey.Controls.Add(Me.lblGenbaNm2)
        Me.pnlKey.Controls.Add(Me.lblTokskCd)
        Me.pnlKey.Controls.Add(Me.lblToksk_Title)
        Me.pnlKey.Controls.Add(Me.lblGenbaNm1)
        Me.pnlKey.Controls.Add(Me.txtDenNo)
        Me.pnlKey.Controls.Add(Me.lblDenNo_Title)
        Me.pnlKey.Controls.Add(Me.lblGenba_Title)
        Me.pnlKey.Controls.Add(Me.lblGenbaCd)
        Me.pnlKey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlKey.Location = New System.Drawing.Point(3, 16)
        Me.pnlKey.Name = "pnlKey"
        Me.pnlKey.Size = New System.Drawing.Size(1258, 87)
        Me.pnlKey.TabIndex = 0
        '
        'lblHenkYmd
        '
        Me.lblHenkYmd.BackColor = System.Drawing.Color.White
        Me.lblHenkYmd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHenkYmd.ForeColor = System.Drawing.Color.Black
        Me.lblHenkYmd.Location = New System.Drawing.Point(91, 22)
        Me.lblHenkYmd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHenkYmd.Name = "lblHenkYmd"
        Me.lblHenkYmd.Size = New System.Drawing.Size(95, 19)
        Me.lblHenkYmd.TabIndex = 22
        Me.lblHenkYmd.Text = "YYYY/MM/DD"
        Me.lblHenkYmd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHenkYmd_Title
        '
        Me.lblHenkYmd_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHenkYmd_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHenkYmd_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHenkYmd_Title.Location = New System.Drawing.Point(0, 22)
        Me.lblHenkYmd_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHenkYmd_Title.Name = "lblHenkYmd_Title"
        Me.lblHenkYmd_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblHenkYmd_Title.TabIndex = 21
        Me.lblHenkYmd_Title.Text = "返却日"
        Me.lblHenkYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTokskNm2
        '
        Me.lblTokskNm2.BackColor = System.Drawing.Color.White
        Me.lblTokskNm2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTokskNm2.ForeColor = System.Drawing.Color.Black
        Me.lblTokskNm2.Location = New System.Drawing.Point(519, 43)
        Me.lblTokskNm2.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTokskNm2.Name = "lblTokskNm2"
        Me.lblTokskNm2.Size = New System.Drawing.Size(290, 19)
        Me.lblTokskNm2.TabIndex = 18
        Me.lblTokskNm2.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ"
        Me.lblTokskNm2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTokskNm2.UseMnemonic = False
        '
        'lblTokskNm1
        '
        Me.lblTokskNm1.BackColor = System.Drawing.Color.White
        Me.lblTokskNm1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTokskNm1.ForeColor = System.Drawing.Color.Black
        Me.lblTokskNm1.Location = New System.Drawing.Point(229, 43)
        Me.lblTokskNm1.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTokskNm1.Name = "lblTokskNm1"
        Me.lblTokskNm1.Size = New System.Drawing.Size(290, 19)
        Me.lblTokskNm1.TabIndex = 17
        Me.lblTokskNm1.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ"
        Me.lblTokskNm1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTokskNm1.UseMnemonic = False
        '
        'lblGenbaNm2
        '
        Me.lblGenbaNm2.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblGenbaNm2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenbaNm2.ForeColor = System.Drawing.Color.Black
        Me.lblGenbaNm2.Location = New System.Drawing.Point(451, 64)
        Me.lblGenbaNm2.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblGenbaNm2.Name = "lblGenbaNm2"
        Me.lblGenbaNm2.Size = New System.Drawing.Size(290, 19)
        Me.lblGenbaNm2.TabIndex = 16
        Me.lblGenbaNm2.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ"
        Me.lblGenbaNm2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblGenbaNm2.UseMnemonic = False
        '
        'lblTokskCd
        '
        Me.lblTokskCd.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblTokskCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTokskCd.ForeColor = System.Drawing.Color.Black
        Me.lblTokskCd.Location = New System.Drawing.Point(91, 43)
        Me.lblTokskCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTokskCd.Name = "lblTokskCd"
        Me.lblTokskCd.Size = New System.Drawing.Size(135, 19)
        Me.lblTokskCd.TabIndex = 7
        Me.lblTokskCd.Text = "XXXXQXXXXQXXXX"
        Me.lblTokskCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblToksk_Title
        '
        Me.lblToksk_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblToksk_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblToksk_Title.ForeColor = System.Drawing.Color.Black
        Me.lblToksk_Title.Location = New System.Drawing.Point(0, 43)
        Me.lblToksk_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblToksk_Title.Name = "lblToksk_Title"
        Me.lblToksk_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblToksk_Title.TabIndex = 4
        Me.lblToksk_Title.Text = "得意先"
        Me.lblToksk_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGenbaNm1
        '
        Me.lblGenbaNm1.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblGenbaNm1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenbaNm1.ForeColor = System.Drawing.Color.Black
        Me.lblGenbaNm1.Location = New System.Drawing.Point(161, 64)
        Me.lblGenbaNm1.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblGenbaNm1.Name = "lblGenbaNm1"
        Me.lblGenbaNm1.Size = New System.Drawing.Size(290, 19)
        Me.lblGenbaNm1.TabIndex = 15
        Me.lblGenbaNm1.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ"
        Me.lblGenbaNm1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblGenbaNm1.UseMnemonic = False
        '
        'txtDenNo
        '
        Me.txtDenNo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtDenNo.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtDenNo.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtDenNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.txtDenNo.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.txtDenNo.DisabledForeColor = System.Drawing.Color.Black
        Me.txtDenNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtDenNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat
        Me.txtDenNo.Format = "9"
        Me.txtDenNo.HighlightText = True
        Me.txtDenNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDenNo.Location = New System.Drawing.Point(91, 1)
        Me.txtDenNo.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.txtDenNo.MaxLength = 9
        Me.txtDenNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtDenNo.Name = "txtDenNo"
        Me.txtDenNo.SideButtons.AddRange(New GrapeCity.Win.Editors.SideButtonBase() {Me.DropDownButton1})
        Me.txtDenNo.Size = New System.Drawing.Size(90, 19)
        Me.txtDenNo.TabIndex = 1
        Me.txtDenNo.Text = "999999999"
        '
        'DropDownButton1
        '
        Me.DropDownButton1.Name = "DropDownButton1"
        '
        'lblDenNo_Title
        '
        Me.lblDenNo_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblDenNo_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDenNo_Title.ForeColor = System.Drawing.Color.Black
        Me.lblDenNo_Title.Location = New System.Drawing.Point(0, 1)
        Me.lblDenNo_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblDenNo_Title.Name = "lblDenNo_Title"
        Me.lblDenNo_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblDenNo_Title.TabIndex = 0
        Me.lblDenNo_Title.Text = "伝票No"
        Me.lblDenNo_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGenba_Title
        '
        Me.lblGenba_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblGenba_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGenba_Title.ForeColor = System.Drawing.Color.Black
        Me.lblGenba_Title.Location = New System.Drawing.Point(0, 64)
        Me.lblGenba_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblGenba_Title.Name = "lblGenba_Title"
        Me.lblGenba_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblGenba_Title.TabIndex = 13
        Me.lblGenba_Title.Text = "現場"
        Me.lblGenba_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGenbaCd
        '
        Me.lblGenbaCd.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblGenbaCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenbaCd.ForeColor = System.Drawing.Color.Black
        Me.lblGenbaCd.Location = New System.Drawing.Point(91, 64)
        Me.lblGenbaCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblGenbaCd.Name = "lblGenbaCd"
        Me.lblGenbaCd.Size = New System.Drawing.Size(70, 19)
        Me.lblGenbaCd.TabIndex = 14
        Me.lblGenbaCd.Text = "XXXXQX"
        Me.lblGenbaCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSoukoCd
        '
        Me.lblSoukoCd.BackColor = System.Drawing.Color.White
        Me.lblSoukoCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSoukoCd.ForeColor = System.Drawing.Color.Black
        Me.lblSoukoCd.Location = New System.Drawing.Point(91, 1)
        Me.lblSoukoCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblSoukoCd.Name = "lblSoukoCd"
        Me.lblSoukoCd.Size = New System.Drawing.Size(55, 19)
        Me.lblSoukoCd.TabIndex = 25
        Me.lblSoukoCd.Text = "XXXX"
        Me.lblSoukoCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSoukoRm
        '
        Me.lblSoukoRm.ForeColor = System.Drawing.Color.Black
        Me.lblSoukoRm.Location = New System.Drawing.Point(146, 1)
        Me.lblSoukoRm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblSoukoRm.Name = "lblSoukoRm"
        Me.lblSoukoRm.Size = New System.Drawing.Size(80, 19)
        Me.lblSoukoRm.TabIndex = 24
        Me.lblSoukoRm.Text = "ＫＫＫＫＱ"
        Me.lblSoukoRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHikSouko_Title
        '
        Me.lblHikSouko_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHikSouko_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHikSouko_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHikSouko_Title.Location = New System.Drawing.Point(0, 1)
        Me.lblHikSouko_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHikSouko_Title.Name = "lblHikSouko_Title"
        Me.lblHikSouko_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblHikSouko_Title.TabIndex = 23
        Me.lblHikSouko_Title.Text = "倉庫"
        Me.lblHikSouko_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpHd
        '
        Me.grpHd.BackColor = System.Drawing.Color.Transparent
        Me.grpHd.Controls.Add(Me.pnlHd)
        Me.grpHd.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHd.Location = New System.Drawing.Point(0, 106)
        Me.grpHd.Name = "grpHd"
        Me.grpHd.Size = New System.Drawing.Size(1264, 173)
        Me.grpHd.TabIndex = 2
        Me.grpHd.TabStop = False
        Me.grpHd.Text = "基本情報"
        '
        'pnlHd
        '
        Me.pnlHd.AutoScroll = True
        Me.pnlHd.Controls.Add(Me.pnlHdLine_4)
        Me.pnlHd.Controls.Add(Me.pnlHdLine_2)
        Me.pnlHd.Controls.Add(Me.pnlHdLine_1)
        Me.pnlHd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHd.Location = New System.Drawing.Point(3, 16)
        Me.pnlHd.Name = "pnlHd"
        Me.pnlHd.Size = New System.Drawing.Size(1258, 154)
        Me.pnlHd.TabIndex = 0
        '
        'pnlHdLine_4
        '
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3Sirsk)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3Bikou)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3GenTanka)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3Tanka)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3Sur)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3HinNm)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3HinCd)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan3_Title)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2Sirsk)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2Bikou)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2GenTanka)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2Tanka)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2Sur)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2HinNm)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2HinCd)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan2_Title)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1Sirsk)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1Bikou)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1GenTanka)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1Tanka)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1Sur)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1HinNm)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1HinCd)
        Me.pnlHdLine_4.Controls.Add(Me.Label13)
        Me.pnlHdLine_4.Controls.Add(Me.Label3)
        Me.pnlHdLine_4.Controls.Add(Me.Label4)
        Me.pnlHdLine_4.Controls.Add(Me.lblHan1_Title)
        Me.pnlHdLine_4.Controls.Add(Me.Label8)
        Me.pnlHdLine_4.Controls.Add(Me.Label9)
        Me.pnlHdLine_4.Controls.Add(Me.Label7)
        Me.pnlHdLine_4.Controls.Add(Me.Label6)
        Me.pnlHdLine_4.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHdLine_4.Location = New System.Drawing.Point(0, 62)
        Me.pnlHdLine_4.Name = "pnlHdLine_4"
        Me.pnlHdLine_4.Size = New System.Drawing.Size(1258, 85)
        Me.pnlHdLine_4.TabIndex = 4
        '
        'lblHan3Sirsk
        '
        Me.lblHan3Sirsk.BackColor = System.Drawing.Color.White
        Me.lblHan3Sirsk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3Sirsk.ForeColor = System.Drawing.Color.Black
        Me.lblHan3Sirsk.Location = New System.Drawing.Point(977, 63)
        Me.lblHan3Sirsk.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3Sirsk.Name = "lblHan3Sirsk"
        Me.lblHan3Sirsk.Size = New System.Drawing.Size(276, 19)
        Me.lblHan3Sirsk.TabIndex = 88
        Me.lblHan3Sirsk.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan3Sirsk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan3Bikou
        '
        Me.lblHan3Bikou.BackColor = System.Drawing.Color.White
        Me.lblHan3Bikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3Bikou.ForeColor = System.Drawing.Color.Black
        Me.lblHan3Bikou.Location = New System.Drawing.Point(761, 63)
        Me.lblHan3Bikou.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3Bikou.Name = "lblHan3Bikou"
        Me.lblHan3Bikou.Size = New System.Drawing.Size(216, 19)
        Me.lblHan3Bikou.TabIndex = 87
        Me.lblHan3Bikou.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan3Bikou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan3GenTanka
        '
        Me.lblHan3GenTanka.BackColor = System.Drawing.Color.White
        Me.lblHan3GenTanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3GenTanka.ForeColor = System.Drawing.Color.Black
        Me.lblHan3GenTanka.Location = New System.Drawing.Point(678, 63)
        Me.lblHan3GenTanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3GenTanka.Name = "lblHan3GenTanka"
        Me.lblHan3GenTanka.Size = New System.Drawing.Size(83, 19)
        Me.lblHan3GenTanka.TabIndex = 86
        Me.lblHan3GenTanka.Text = "999,999"
        Me.lblHan3GenTanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan3Tanka
        '
        Me.lblHan3Tanka.BackColor = System.Drawing.Color.White
        Me.lblHan3Tanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3Tanka.ForeColor = System.Drawing.Color.Black
        Me.lblHan3Tanka.Location = New System.Drawing.Point(578, 63)
        Me.lblHan3Tanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3Tanka.Name = "lblHan3Tanka"
        Me.lblHan3Tanka.Size = New System.Drawing.Size(100, 19)
        Me.lblHan3Tanka.TabIndex = 85
        Me.lblHan3Tanka.Text = "999,999,999"
        Me.lblHan3Tanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan3Sur
        '
        Me.lblHan3Sur.BackColor = System.Drawing.Color.White
        Me.lblHan3Sur.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3Sur.ForeColor = System.Drawing.Color.Black
        Me.lblHan3Sur.Location = New System.Drawing.Point(495, 63)
        Me.lblHan3Sur.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3Sur.Name = "lblHan3Sur"
        Me.lblHan3Sur.Size = New System.Drawing.Size(83, 19)
        Me.lblHan3Sur.TabIndex = 84
        Me.lblHan3Sur.Text = "999,999"
        Me.lblHan3Sur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan3HinNm
        '
        Me.lblHan3HinNm.BackColor = System.Drawing.Color.White
        Me.lblHan3HinNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3HinNm.ForeColor = System.Drawing.Color.Black
        Me.lblHan3HinNm.Location = New System.Drawing.Point(205, 63)
        Me.lblHan3HinNm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3HinNm.Name = "lblHan3HinNm"
        Me.lblHan3HinNm.Size = New System.Drawing.Size(290, 19)
        Me.lblHan3HinNm.TabIndex = 83
        Me.lblHan3HinNm.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan3HinNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan3HinCd
        '
        Me.lblHan3HinCd.BackColor = System.Drawing.Color.White
        Me.lblHan3HinCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan3HinCd.ForeColor = System.Drawing.Color.Black
        Me.lblHan3HinCd.Location = New System.Drawing.Point(91, 63)
        Me.lblHan3HinCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3HinCd.Name = "lblHan3HinCd"
        Me.lblHan3HinCd.Size = New System.Drawing.Size(125, 19)
        Me.lblHan3HinCd.TabIndex = 82
        Me.lblHan3HinCd.Text = "XXXXXXXXXQXXXX"
        Me.lblHan3HinCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan3_Title
        '
        Me.lblHan3_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHan3_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHan3_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHan3_Title.Location = New System.Drawing.Point(0, 63)
        Me.lblHan3_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan3_Title.Name = "lblHan3_Title"
        Me.lblHan3_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblHan3_Title.TabIndex = 81
        Me.lblHan3_Title.Text = "販売③"
        Me.lblHan3_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHan2Sirsk
        '
        Me.lblHan2Sirsk.BackColor = System.Drawing.Color.White
        Me.lblHan2Sirsk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2Sirsk.ForeColor = System.Drawing.Color.Black
        Me.lblHan2Sirsk.Location = New System.Drawing.Point(977, 42)
        Me.lblHan2Sirsk.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2Sirsk.Name = "lblHan2Sirsk"
        Me.lblHan2Sirsk.Size = New System.Drawing.Size(276, 19)
        Me.lblHan2Sirsk.TabIndex = 80
        Me.lblHan2Sirsk.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan2Sirsk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan2Bikou
        '
        Me.lblHan2Bikou.BackColor = System.Drawing.Color.White
        Me.lblHan2Bikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2Bikou.ForeColor = System.Drawing.Color.Black
        Me.lblHan2Bikou.Location = New System.Drawing.Point(761, 42)
        Me.lblHan2Bikou.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2Bikou.Name = "lblHan2Bikou"
        Me.lblHan2Bikou.Size = New System.Drawing.Size(216, 19)
        Me.lblHan2Bikou.TabIndex = 79
        Me.lblHan2Bikou.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan2Bikou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan2GenTanka
        '
        Me.lblHan2GenTanka.BackColor = System.Drawing.Color.White
        Me.lblHan2GenTanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2GenTanka.ForeColor = System.Drawing.Color.Black
        Me.lblHan2GenTanka.Location = New System.Drawing.Point(678, 42)
        Me.lblHan2GenTanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2GenTanka.Name = "lblHan2GenTanka"
        Me.lblHan2GenTanka.Size = New System.Drawing.Size(83, 19)
        Me.lblHan2GenTanka.TabIndex = 78
        Me.lblHan2GenTanka.Text = "999,999"
        Me.lblHan2GenTanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan2Tanka
        '
        Me.lblHan2Tanka.BackColor = System.Drawing.Color.White
        Me.lblHan2Tanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2Tanka.ForeColor = System.Drawing.Color.Black
        Me.lblHan2Tanka.Location = New System.Drawing.Point(578, 42)
        Me.lblHan2Tanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2Tanka.Name = "lblHan2Tanka"
        Me.lblHan2Tanka.Size = New System.Drawing.Size(100, 19)
        Me.lblHan2Tanka.TabIndex = 77
        Me.lblHan2Tanka.Text = "999,999,999"
        Me.lblHan2Tanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan2Sur
        '
        Me.lblHan2Sur.BackColor = System.Drawing.Color.White
        Me.lblHan2Sur.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2Sur.ForeColor = System.Drawing.Color.Black
        Me.lblHan2Sur.Location = New System.Drawing.Point(495, 42)
        Me.lblHan2Sur.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2Sur.Name = "lblHan2Sur"
        Me.lblHan2Sur.Size = New System.Drawing.Size(83, 19)
        Me.lblHan2Sur.TabIndex = 76
        Me.lblHan2Sur.Text = "999,999"
        Me.lblHan2Sur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan2HinNm
        '
        Me.lblHan2HinNm.BackColor = System.Drawing.Color.White
        Me.lblHan2HinNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2HinNm.ForeColor = System.Drawing.Color.Black
        Me.lblHan2HinNm.Location = New System.Drawing.Point(205, 42)
        Me.lblHan2HinNm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2HinNm.Name = "lblHan2HinNm"
        Me.lblHan2HinNm.Size = New System.Drawing.Size(290, 19)
        Me.lblHan2HinNm.TabIndex = 75
        Me.lblHan2HinNm.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan2HinNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan2HinCd
        '
        Me.lblHan2HinCd.BackColor = System.Drawing.Color.White
        Me.lblHan2HinCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan2HinCd.ForeColor = System.Drawing.Color.Black
        Me.lblHan2HinCd.Location = New System.Drawing.Point(91, 42)
        Me.lblHan2HinCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2HinCd.Name = "lblHan2HinCd"
        Me.lblHan2HinCd.Size = New System.Drawing.Size(125, 19)
        Me.lblHan2HinCd.TabIndex = 74
        Me.lblHan2HinCd.Text = "XXXXXXXXXQXXXX"
        Me.lblHan2HinCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan2_Title
        '
        Me.lblHan2_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHan2_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHan2_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHan2_Title.Location = New System.Drawing.Point(0, 42)
        Me.lblHan2_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan2_Title.Name = "lblHan2_Title"
        Me.lblHan2_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblHan2_Title.TabIndex = 73
        Me.lblHan2_Title.Text = "販売②"
        Me.lblHan2_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHan1Sirsk
        '
        Me.lblHan1Sirsk.BackColor = System.Drawing.Color.White
        Me.lblHan1Sirsk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1Sirsk.ForeColor = System.Drawing.Color.Black
        Me.lblHan1Sirsk.Location = New System.Drawing.Point(977, 21)
        Me.lblHan1Sirsk.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1Sirsk.Name = "lblHan1Sirsk"
        Me.lblHan1Sirsk.Size = New System.Drawing.Size(276, 19)
        Me.lblHan1Sirsk.TabIndex = 72
        Me.lblHan1Sirsk.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan1Sirsk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan1Bikou
        '
        Me.lblHan1Bikou.BackColor = System.Drawing.Color.White
        Me.lblHan1Bikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1Bikou.ForeColor = System.Drawing.Color.Black
        Me.lblHan1Bikou.Location = New System.Drawing.Point(761, 21)
        Me.lblHan1Bikou.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1Bikou.Name = "lblHan1Bikou"
        Me.lblHan1Bikou.Size = New System.Drawing.Size(216, 19)
        Me.lblHan1Bikou.TabIndex = 71
        Me.lblHan1Bikou.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan1Bikou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan1GenTanka
        '
        Me.lblHan1GenTanka.BackColor = System.Drawing.Color.White
        Me.lblHan1GenTanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1GenTanka.ForeColor = System.Drawing.Color.Black
        Me.lblHan1GenTanka.Location = New System.Drawing.Point(678, 21)
        Me.lblHan1GenTanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1GenTanka.Name = "lblHan1GenTanka"
        Me.lblHan1GenTanka.Size = New System.Drawing.Size(83, 19)
        Me.lblHan1GenTanka.TabIndex = 70
        Me.lblHan1GenTanka.Text = "999,999"
        Me.lblHan1GenTanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan1Tanka
        '
        Me.lblHan1Tanka.BackColor = System.Drawing.Color.White
        Me.lblHan1Tanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1Tanka.ForeColor = System.Drawing.Color.Black
        Me.lblHan1Tanka.Location = New System.Drawing.Point(578, 21)
        Me.lblHan1Tanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1Tanka.Name = "lblHan1Tanka"
        Me.lblHan1Tanka.Size = New System.Drawing.Size(100, 19)
        Me.lblHan1Tanka.TabIndex = 69
        Me.lblHan1Tanka.Text = "999,999,999"
        Me.lblHan1Tanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan1Sur
        '
        Me.lblHan1Sur.BackColor = System.Drawing.Color.White
        Me.lblHan1Sur.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1Sur.ForeColor = System.Drawing.Color.Black
        Me.lblHan1Sur.Location = New System.Drawing.Point(495, 21)
        Me.lblHan1Sur.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1Sur.Name = "lblHan1Sur"
        Me.lblHan1Sur.Size = New System.Drawing.Size(83, 19)
        Me.lblHan1Sur.TabIndex = 68
        Me.lblHan1Sur.Text = "999,999"
        Me.lblHan1Sur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHan1HinNm
        '
        Me.lblHan1HinNm.BackColor = System.Drawing.Color.White
        Me.lblHan1HinNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1HinNm.ForeColor = System.Drawing.Color.Black
        Me.lblHan1HinNm.Location = New System.Drawing.Point(205, 21)
        Me.lblHan1HinNm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1HinNm.Name = "lblHan1HinNm"
        Me.lblHan1HinNm.Size = New System.Drawing.Size(290, 19)
        Me.lblHan1HinNm.TabIndex = 67
        Me.lblHan1HinNm.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblHan1HinNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHan1HinCd
        '
        Me.lblHan1HinCd.BackColor = System.Drawing.Color.White
        Me.lblHan1HinCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHan1HinCd.ForeColor = System.Drawing.Color.Black
        Me.lblHan1HinCd.Location = New System.Drawing.Point(91, 21)
        Me.lblHan1HinCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1HinCd.Name = "lblHan1HinCd"
        Me.lblHan1HinCd.Size = New System.Drawing.Size(125, 19)
        Me.lblHan1HinCd.TabIndex = 66
        Me.lblHan1HinCd.Text = "XXXXXXXXXQXXXX"
        Me.lblHan1HinCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(205, 2)
        Me.Label13.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(290, 19)
        Me.Label13.TabIndex = 65
        Me.Label13.Text = "品名"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(91, 2)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 19)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "商品コード"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(977, 2)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(276, 19)
        Me.Label4.TabIndex = 63
        Me.Label4.Text = "仕入先"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHan1_Title
        '
        Me.lblHan1_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHan1_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHan1_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHan1_Title.Location = New System.Drawing.Point(0, 21)
        Me.lblHan1_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHan1_Title.Name = "lblHan1_Title"
        Me.lblHan1_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblHan1_Title.TabIndex = 58
        Me.lblHan1_Title.Text = "販売①"
        Me.lblHan1_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(578, 2)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 19)
        Me.Label8.TabIndex = 60
        Me.Label8.Text = "単価"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(678, 2)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 19)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "原単価"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(495, 2)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 19)
        Me.Label7.TabIndex = 59
        Me.Label7.Text = "数量"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(761, 2)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(216, 19)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "備考"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlHdLine_2
        '
        Me.pnlHdLine_2.Controls.Add(Me.lblMemo)
        Me.pnlHdLine_2.Controls.Add(Me.lblTanCd)
        Me.pnlHdLine_2.Controls.Add(Me.btnMemo)
        Me.pnlHdLine_2.Controls.Add(Me.lblJigyouRm)
        Me.pnlHdLine_2.Controls.Add(Me.lblJigyou_Title)
        Me.pnlHdLine_2.Controls.Add(Me.lblTanRm)
        Me.pnlHdLine_2.Controls.Add(Me.lblTanto_Title)
        Me.pnlHdLine_2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHdLine_2.Location = New System.Drawing.Point(0, 41)
        Me.pnlHdLine_2.Name = "pnlHdLine_2"
        Me.pnlHdLine_2.Size = New System.Drawing.Size(1258, 21)
        Me.pnlHdLine_2.TabIndex = 1
        '
        'lblMemo
        '
        Me.lblMemo.AutoEllipsis = True
        Me.lblMemo.AutoSize = True
        Me.lblMemo.ForeColor = System.Drawing.Color.Blue
        Me.lblMemo.Location = New System.Drawing.Point(775, 4)
        Me.lblMemo.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblMemo.MaximumSize = New System.Drawing.Size(430, 17)
        Me.lblMemo.Name = "lblMemo"
        Me.lblMemo.Size = New System.Drawing.Size(77, 13)
        Me.lblMemo.TabIndex = 15
        Me.lblMemo.Text = "ＫＫＫＫＱ"
        Me.lblMemo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTanCd
        '
        Me.lblTanCd.BackColor = System.Drawing.Color.White
        Me.lblTanCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTanCd.ForeColor = System.Drawing.Color.Black
        Me.lblTanCd.Location = New System.Drawing.Point(91, 1)
        Me.lblTanCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTanCd.Name = "lblTanCd"
        Me.lblTanCd.Size = New System.Drawing.Size(55, 19)
        Me.lblTanCd.TabIndex = 14
        Me.lblTanCd.Text = "XXXX"
        Me.lblTanCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnMemo
        '
        Me.btnMemo.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnMemo.ForeColor = System.Drawing.Color.White
        Me.btnMemo.Location = New System.Drawing.Point(678, 0)
        Me.btnMemo.Name = "btnMemo"
        Me.btnMemo.Size = New System.Drawing.Size(94, 21)
        Me.btnMemo.TabIndex = 4
        Me.btnMemo.Text = "メモ 有"
        Me.btnMemo.UseVisualStyleBackColor = False
        '
        'lblJigyouRm
        '
        Me.lblJigyouRm.ForeColor = System.Drawing.Color.Black
        Me.lblJigyouRm.Location = New System.Drawing.Point(496, 1)
        Me.lblJigyouRm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblJigyouRm.Name = "lblJigyouRm"
        Me.lblJigyouRm.Size = New System.Drawing.Size(80, 19)
        Me.lblJigyouRm.TabIndex = 4
        Me.lblJigyouRm.Text = "ＫＫＫＫＱ"
        Me.lblJigyouRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJigyou_Title
        '
        Me.lblJigyou_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblJigyou_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblJigyou_Title.ForeColor = System.Drawing.Color.Black
        Me.lblJigyou_Title.Location = New System.Drawing.Point(405, 1)
        Me.lblJigyou_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblJigyou_Title.Name = "lblJigyou_Title"
        Me.lblJigyou_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblJigyou_Title.TabIndex = 3
        Me.lblJigyou_Title.Text = "事業所"
        Me.lblJigyou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTanRm
        '
        Me.lblTanRm.ForeColor = System.Drawing.Color.Black
        Me.lblTanRm.Location = New System.Drawing.Point(146, 1)
        Me.lblTanRm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTanRm.Name = "lblTanRm"
        Me.lblTanRm.Size = New System.Drawing.Size(80, 19)
        Me.lblTanRm.TabIndex = 2
        Me.lblTanRm.Text = "ＫＫＫＫＱ"
        Me.lblTanRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTanto_Title
        '
        Me.lblTanto_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblTanto_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTanto_Title.ForeColor = System.Drawing.Color.Black
        Me.lblTanto_Title.Location = New System.Drawing.Point(0, 1)
        Me.lblTanto_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTanto_Title.Name = "lblTanto_Title"
        Me.lblTanto_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblTanto_Title.TabIndex = 0
        Me.lblTanto_Title.Text = "担当者"
        Me.lblTanto_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlHdLine_1
        '
        Me.pnlHdLine_1.Controls.Add(Me.lblKensyuYmd)
        Me.pnlHdLine_1.Controls.Add(Me.lblKensyuYmd_Title)
        Me.pnlHdLine_1.Controls.Add(Me.lblNotice)
        Me.pnlHdLine_1.Controls.Add(Me.lblLeaseEndYmd)
        Me.pnlHdLine_1.Controls.Add(Me.lblSoukoCd)
        Me.pnlHdLine_1.Controls.Add(Me.lblLeaseEndYmd_Title)
        Me.pnlHdLine_1.Controls.Add(Me.lblSoukoRm)
        Me.pnlHdLine_1.Controls.Add(Me.lblHikSouko_Title)
        Me.pnlHdLine_1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHdLine_1.Location = New System.Drawing.Point(0, 0)
        Me.pnlHdLine_1.Name = "pnlHdLine_1"
        Me.pnlHdLine_1.Size = New System.Drawing.Size(1258, 41)
        Me.pnlHdLine_1.TabIndex = 0
        '
        'lblKensyuYmd
        '
        Me.lblKensyuYmd.BackColor = System.Drawing.Color.White
        Me.lblKensyuYmd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKensyuYmd.ForeColor = System.Drawing.Color.Black
        Me.lblKensyuYmd.Location = New System.Drawing.Point(91, 22)
        Me.lblKensyuYmd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblKensyuYmd.Name = "lblKensyuYmd"
        Me.lblKensyuYmd.Size = New System.Drawing.Size(95, 19)
        Me.lblKensyuYmd.TabIndex = 44
        Me.lblKensyuYmd.Text = "YYYY/MM/DD"
        Me.lblKensyuYmd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblKensyuYmd_Title
        '
        Me.lblKensyuYmd_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblKensyuYmd_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKensyuYmd_Title.ForeColor = System.Drawing.Color.Black
        Me.lblKensyuYmd_Title.Location = New System.Drawing.Point(0, 22)
        Me.lblKensyuYmd_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblKensyuYmd_Title.Name = "lblKensyuYmd_Title"
        Me.lblKensyuYmd_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblKensyuYmd_Title.TabIndex = 43
        Me.lblKensyuYmd_Title.Text = "検収日"
        Me.lblKensyuYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNotice
        '
        Me.lblNotice.ForeColor = System.Drawing.Color.Red
        Me.lblNotice.Location = New System.Drawing.Point(648, 3)
        Me.lblNotice.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Size = New System.Drawing.Size(290, 38)
        Me.lblNotice.TabIndex = 42
        Me.lblNotice.Text = "※この伝票は既に削除されています。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　最終履歴データの内容を表示しています。"
        Me.lblNotice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotice.Visible = False
        '
        'lblLeaseEndYmd
        '
        Me.lblLeaseEndYmd.BackColor = System.Drawing.Color.White
        Me.lblLeaseEndYmd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLeaseEndYmd.ForeColor = System.Drawing.Color.Black
        Me.lblLeaseEndYmd.Location = New System.Drawing.Point(496, 22)
        Me.lblLeaseEndYmd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblLeaseEndYmd.Name = "lblLeaseEndYmd"
        Me.lblLeaseEndYmd.Size = New System.Drawing.Size(95, 19)
        Me.lblLeaseEndYmd.TabIndex = 13
        Me.lblLeaseEndYmd.Text = "YYYY/MM/DD"
        Me.lblLeaseEndYmd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLeaseEndYmd_Title
        '
        Me.lblLeaseEndYmd_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblLeaseEndYmd_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLeaseEndYmd_Title.ForeColor = System.Drawing.Color.Black
        Me.lblLeaseEndYmd_Title.Location = New System.Drawing.Point(405, 22)
        Me.lblLeaseEndYmd_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblLeaseEndYmd_Title.Name = "lblLeaseEndYmd_Title"
        Me.lblLeaseEndYmd_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblLeaseEndYmd_Title.TabIndex = 5
        Me.lblLeaseEndYmd_Title.Text = "ﾘｰｽ止日"
        Me.lblLeaseEndYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpBd
        '
        Me.grpBd.BackColor = System.Drawing.Color.Transparent
        Me.grpBd.Controls.Add(Me.pnlBd_Spd)
        Me.grpBd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBd.Location = New System.Drawing.Point(0, 279)
        Me.grpBd.Name = "grpBd"
        Me.grpBd.Size = New System.Drawing.Size(1264, 177)
        Me.grpBd.TabIndex = 3
        Me.grpBd.TabStop = False
        Me.grpBd.Text = "明細情報"
        '
        'pnlBd_Spd
        '
        Me.pnlBd_Spd.Controls.Add(Me.btnEditor_Seibi)
        Me.pnlBd_Spd.Controls.Add(Me.btnEditor)
        Me.pnlBd_Spd.Controls.Add(Me.spd1)
        Me.pnlBd_Spd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBd_Spd.Location = New System.Drawing.Point(3, 16)
        Me.pnlBd_Spd.Name = "pnlBd_Spd"
        Me.pnlBd_Spd.Size = New System.Drawing.Size(1258, 158)
        Me.pnlBd_Spd.TabIndex = 0
        '
        'btnEditor_Seibi
        '
        Me.btnEditor_Seibi.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnEditor_Seibi.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEditor_Seibi.ForeColor = System.Drawing.Color.White
        Me.btnEditor_Seibi.Location = New System.Drawing.Point(422, 74)
        Me.btnEditor_Seibi.Name = "btnEditor_Seibi"
        Me.btnEditor_Seibi.Size = New System.Drawing.Size(50, 22)
        Me.btnEditor_Seibi.TabIndex = 104
        Me.btnEditor_Seibi.Text = "詳細"
        Me.btnEditor_Seibi.UseVisualStyleBackColor = False
        Me.btnEditor_Seibi.Visible = False
        '
        'btnEditor
        '
        Me.btnEditor.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnEditor.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEditor.ForeColor = System.Drawing.Color.White
        Me.btnEditor.Location = New System.Drawing.Point(366, 74)
        Me.btnEditor.Name = "btnEditor"
        Me.btnEditor.Size = New System.Drawing.Size(50, 22)
        Me.btnEditor.TabIndex = 103
        Me.btnEditor.Text = "詳細"
        Me.btnEditor.UseVisualStyleBackColor = False
        Me.btnEditor.Visible = False
        '
        'spd1
        '
        Me.spd1.AccessibleDescription = "spd1, Main, Row 0, Column 0"
        Me.spd1.AllowUserZoom = False
        Me.spd1.AutoClipboard = False
        Me.spd1.BackColor = System.Drawing.Color.LightSkyBlue
        Me.spd1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.spd1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spd1.Location = New System.Drawing.Point(0, 0)
        Me.spd1.Name = "spd1"
        Me.spd1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spd1.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None
        Me.spd1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spd1_Main})
        Me.spd1.Size = New System.Drawing.Size(1258, 158)
        Me.spd1.TabIndex = 8
        Me.spd1.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1.SetViewportLeftColumn(0, 0, 3)
        Me.spd1.SetActiveViewport(0, 0, -1)
        '
        'spd1_Main
        '
        Me.spd1_Main.Reset()
        Me.spd1_Main.SheetName = "Main"
        Me.spd1_Main.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.spd1_Main.ColumnCount = 35
        Me.spd1_Main.ColumnHeader.RowCount = 2
        Me.spd1_Main.RowCount = 46
        Me.spd1_Main.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("FKMultiLineSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer)), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.spd1_Main.Cells.Get(0, 0).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Cells.Get(0, 0).Value = "XXXXXXXXXQXXXX"
        Me.spd1_Main.Cells.Get(0, 1).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 1).CellType = TextCellType5
        Me.spd1_Main.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Cells.Get(0, 1).Value = "ＫＫＫＫＫＫＫＫＫＱ"
        Me.spd1_Main.Cells.Get(0, 2).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 2).CellType = TextCellType6
        Me.spd1_Main.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Cells.Get(0, 2).Value = "ＫＫＫＫＫＫＫＫＫＱ"
        Me.spd1_Main.Cells.Get(0, 3).Value = "XXXXXXXXX"
        Me.spd1_Main.Cells.Get(0, 4).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 4).CellType = TextCellType7
        Me.spd1_Main.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 4).Value = "9999/99/99"
        Me.spd1_Main.Cells.Get(0, 5).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 5).CellType = TextCellType8
        Me.spd1_Main.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spd1_Main.Cells.Get(0, 5).Value = "□"
        Me.spd1_Main.Cells.Get(0, 7).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 9).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 9).CellType = TextCellType9
        Me.spd1_Main.Cells.Get(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 10).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 10).CellType = TextCellType10
        Me.spd1_Main.Cells.Get(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 11).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 11).CellType = TextCellType11
        Me.spd1_Main.Cells.Get(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 11).Value = "　"
        Me.spd1_Main.Cells.Get(0, 12).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 12).CellType = TextCellType12
        Me.spd1_Main.Cells.Get(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 12).Value = "　"
        Me.spd1_Main.Cells.Get(0, 13).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(0, 13).CellType = TextCellType13
        Me.spd1_Main.Cells.Get(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(0, 13).Value = "　"
        Me.spd1_Main.Cells.Get(1, 0).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 0).CellType = TextCellType14
        Me.spd1_Main.Cells.Get(1, 0).ColumnSpan = 3
        Me.spd1_Main.Cells.Get(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Cells.Get(1, 0).Value = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.spd1_Main.Cells.Get(1, 1).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 2).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 3).Value = 999
        Me.spd1_Main.Cells.Get(1, 5).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 5).CellType = TextCellType15
        Me.spd1_Main.Cells.Get(1, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 5).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 6).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 6).CellType = TextCellType16
        Me.spd1_Main.Cells.Get(1, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Cells.Get(1, 6).Value = "ＫＫＫＫＫＫＫＫＫＱ"
        Me.spd1_Main.Cells.Get(1, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 7).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 7).CellType = TextCellType17
        Me.spd1_Main.Cells.Get(1, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 7).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 8).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 8).CellType = TextCellType18
        Me.spd1_Main.Cells.Get(1, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 8).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 9).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 9).CellType = TextCellType19
        Me.spd1_Main.Cells.Get(1, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 9).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 10).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 10).CellType = TextCellType20
        Me.spd1_Main.Cells.Get(1, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 10).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 11).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 11).CellType = TextCellType21
        Me.spd1_Main.Cells.Get(1, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 11).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 12).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 12).CellType = TextCellType22
        Me.spd1_Main.Cells.Get(1, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 12).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Cells.Get(1, 13).BackColor = System.Drawing.Color.White
        Me.spd1_Main.Cells.Get(1, 13).CellType = TextCellType23
        Me.spd1_Main.Cells.Get(1, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Cells.Get(1, 13).Value = "'-,---,--9.---9"
        Me.spd1_Main.Cells.Get(1, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spd1_Main.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.spd1_Main.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.spd1_Main.ColumnFooter.DefaultStyle.Locked = False
        Me.spd1_Main.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.spd1_Main.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spd1_Main.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spd1_Main.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.spd1_Main.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.spd1_Main.ColumnFooterSheetCornerStyle.Locked = False
        Me.spd1_Main.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.spd1_Main.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 0).Value = "商品コード"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 1).Value = "管理番号"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 2).Value = "仕入先略名"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 3).Value = "受注No"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 4).Value = "リース止日"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 5).Value = "赤伝対象"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 6).Value = " "
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 7).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 7).Value = "滅失"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 8).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 8).Value = "全損"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 9).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 9).Value = "整備済数"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 10).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 10).Value = "整備"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 11).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 11).Value = "社内整備１ＫＫＫＫＱ"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 12).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 12).Value = "社内整備２ＫＫＫＫＱ"
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 13).RowSpan = 2
        Me.spd1_Main.ColumnHeader.Cells.Get(0, 13).Value = "社内整備３ＫＫＫＫＱ"
        Me.spd1_Main.ColumnHeader.Cells.Get(1, 0).ColumnSpan = 3
        Me.spd1_Main.ColumnHeader.Cells.Get(1, 0).Value = "品名"
        Me.spd1_Main.ColumnHeader.Cells.Get(1, 3).Value = "受注行No"
        Me.spd1_Main.ColumnHeader.Cells.Get(1, 4).Value = " "
        Me.spd1_Main.ColumnHeader.Cells.Get(1, 5).Value = "今回返却数"
        Me.spd1_Main.ColumnHeader.Cells.Get(1, 6).Value = "備考"
        Me.spd1_Main.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1_Main.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spd1_Main.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spd1_Main.ColumnHeader.DefaultStyle.Locked = False
        Me.spd1_Main.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spd1_Main.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1_Main.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1_Main.ColumnHeader.Rows.Get(0).Height = 21.0!
        Me.spd1_Main.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Columns.Get(0).Label = "品名"
        Me.spd1_Main.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Columns.Get(0).Width = 100.0!
        Me.spd1_Main.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Columns.Get(1).Width = 140.0!
        Me.spd1_Main.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Columns.Get(2).Width = 150.0!
        Me.spd1_Main.Columns.Get(3).Label = "受注行No"
        Me.spd1_Main.Columns.Get(3).Width = 71.0!
        Me.spd1_Main.Columns.Get(4).Label = " "
        Me.spd1_Main.Columns.Get(4).Width = 82.0!
        Me.spd1_Main.Columns.Get(5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.spd1_Main.Columns.Get(5).Label = "今回返却数"
        Me.spd1_Main.Columns.Get(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.Columns.Get(5).Width = 90.0!
        Me.spd1_Main.Columns.Get(6).Label = "備考"
        Me.spd1_Main.Columns.Get(6).Width = 148.0!
        Me.spd1_Main.Columns.Get(7).Width = 80.0!
        Me.spd1_Main.Columns.Get(8).Width = 80.0!
        Me.spd1_Main.Columns.Get(9).Width = 80.0!
        Me.spd1_Main.Columns.Get(10).Width = 80.0!
        Me.spd1_Main.Columns.Get(11).Width = 80.0!
        Me.spd1_Main.Columns.Get(12).Width = 80.0!
        Me.spd1_Main.Columns.Get(13).Width = 80.0!
        Me.spd1_Main.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.spd1_Main.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spd1_Main.DefaultStyle.Locked = False
        Me.spd1_Main.DefaultStyle.Parent = "DataAreaDefault"
        Me.spd1_Main.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.spd1_Main.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.spd1_Main.FilterBar.DefaultStyle.Locked = False
        Me.spd1_Main.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.spd1_Main.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spd1_Main.FilterBarHeaderStyle.BackColor = System.Drawing.Color.Empty
        Me.spd1_Main.FilterBarHeaderStyle.ForeColor = System.Drawing.Color.Empty
        Me.spd1_Main.FilterBarHeaderStyle.Locked = False
        Me.spd1_Main.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.spd1_Main.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spd1_Main.FrozenColumnCount = 3
        Me.spd1_Main.GrayAreaBackColor = System.Drawing.SystemColors.AppWorkspace
        Me.spd1_Main.Protect = True
        Me.spd1_Main.RowHeader.Columns.Default.Resizable = False
        Me.spd1_Main.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1_Main.RowHeader.Columns.Get(0).Width = 36.0!
        Me.spd1_Main.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spd1_Main.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spd1_Main.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.spd1_Main.RowHeader.DefaultStyle.Locked = False
        Me.spd1_Main.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spd1_Main.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1_Main.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[On]
        Me.spd1_Main.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.spd1_Main.SelectionForeColor = System.Drawing.Color.White
        Me.spd1_Main.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.[Single]
        Me.spd1_Main.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spd1_Main.SheetCornerStyle.ForeColor = System.Drawing.Color.Black
        Me.spd1_Main.SheetCornerStyle.Locked = False
        Me.spd1_Main.SheetCornerStyle.Parent = "HeaderDefault"
        Me.spd1_Main.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spd1_Main.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.[On]
        '
        'pnlRireki
        '
        Me.pnlRireki.Controls.Add(Me.btnMoveLast)
        Me.pnlRireki.Controls.Add(Me.btnMoveNext)
        Me.pnlRireki.Controls.Add(Me.lblLogFl)
        Me.pnlRireki.Controls.Add(Me.lblMntYmd)
        Me.pnlRireki.Controls.Add(Me.lblInpManRm)
        Me.pnlRireki.Controls.Add(Me.Label1)
        Me.pnlRireki.Controls.Add(Me.lblRirekiCnt)
        Me.pnlRireki.Controls.Add(Me.Label2)
        Me.pnlRireki.Controls.Add(Me.lblRirekiPos)
        Me.pnlRireki.Controls.Add(Me.btnMovePrevious)
        Me.pnlRireki.Controls.Add(Me.btnMoveFirst)
        Me.pnlRireki.Location = New System.Drawing.Point(244, 0)
        Me.pnlRireki.Name = "pnlRireki"
        Me.pnlRireki.Size = New System.Drawing.Size(394, 42)
        Me.pnlRireki.TabIndex = 0
        '
        'btnMoveLast
        '
        Me.btnMoveLast.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnMoveLast.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveLast.ForeColor = System.Drawing.Color.White
        Me.btnMoveLast.Location = New System.Drawing.Point(350, 3)
        Me.btnMoveLast.Name = "btnMoveLast"
        Me.btnMoveLast.Size = New System.Drawing.Size(37, 35)
        Me.btnMoveLast.TabIndex = 18
        Me.btnMoveLast.Text = ">|"
        Me.btnMoveLast.UseVisualStyleBackColor = False
        '
        'btnMoveNext
        '
        Me.btnMoveNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnMoveNext.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveNext.ForeColor = System.Drawing.Color.White
        Me.btnMoveNext.Location = New System.Drawing.Point(312, 3)
        Me.btnMoveNext.Name = "btnMoveNext"
        Me.btnMoveNext.Size = New System.Drawing.Size(37, 35)
        Me.btnMoveNext.TabIndex = 17
        Me.btnMoveNext.Text = ">"
        Me.btnMoveNext.UseVisualStyleBackColor = False
        '
        'lblLogFl
        '
        Me.lblLogFl.BackColor = System.Drawing.Color.White
        Me.lblLogFl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLogFl.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLogFl.ForeColor = System.Drawing.Color.Black
        Me.lblLogFl.Location = New System.Drawing.Point(250, 21)
        Me.lblLogFl.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.lblLogFl.Name = "lblLogFl"
        Me.lblLogFl.Size = New System.Drawing.Size(57, 19)
        Me.lblLogFl.TabIndex = 16
        Me.lblLogFl.Text = "ＫＫＫ"
        Me.lblLogFl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMntYmd
        '
        Me.lblMntYmd.BackColor = System.Drawing.Color.White
        Me.lblMntYmd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMntYmd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMntYmd.ForeColor = System.Drawing.Color.Black
        Me.lblMntYmd.Location = New System.Drawing.Point(89, 21)
        Me.lblMntYmd.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.lblMntYmd.Name = "lblMntYmd"
        Me.lblMntYmd.Size = New System.Drawing.Size(148, 19)
        Me.lblMntYmd.TabIndex = 15
        Me.lblMntYmd.Text = "YYYY/DD/DD HH:MM:SS"
        Me.lblMntYmd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInpManRm
        '
        Me.lblInpManRm.BackColor = System.Drawing.Color.White
        Me.lblInpManRm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInpManRm.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInpManRm.ForeColor = System.Drawing.Color.Black
        Me.lblInpManRm.Location = New System.Drawing.Point(227, 1)
        Me.lblInpManRm.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.lblInpManRm.Name = "lblInpManRm"
        Me.lblInpManRm.Size = New System.Drawing.Size(80, 19)
        Me.lblInpManRm.TabIndex = 14
        Me.lblInpManRm.Text = "ＫＫＫＫＱ"
        Me.lblInpManRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(189, 1)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 19)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "件中"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRirekiCnt
        '
        Me.lblRirekiCnt.BackColor = System.Drawing.Color.White
        Me.lblRirekiCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRirekiCnt.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRirekiCnt.ForeColor = System.Drawing.Color.Black
        Me.lblRirekiCnt.Location = New System.Drawing.Point(157, 1)
        Me.lblRirekiCnt.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.lblRirekiCnt.Name = "lblRirekiCnt"
        Me.lblRirekiCnt.Size = New System.Drawing.Size(32, 19)
        Me.lblRirekiCnt.TabIndex = 12
        Me.lblRirekiCnt.Text = "999"
        Me.lblRirekiCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(121, 1)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 19)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "件目"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRirekiPos
        '
        Me.lblRirekiPos.BackColor = System.Drawing.Color.White
        Me.lblRirekiPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRirekiPos.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRirekiPos.ForeColor = System.Drawing.Color.Black
        Me.lblRirekiPos.Location = New System.Drawing.Point(89, 1)
        Me.lblRirekiPos.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.lblRirekiPos.Name = "lblRirekiPos"
        Me.lblRirekiPos.Size = New System.Drawing.Size(32, 19)
        Me.lblRirekiPos.TabIndex = 10
        Me.lblRirekiPos.Text = "999"
        Me.lblRirekiPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnMovePrevious
        '
        Me.btnMovePrevious.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnMovePrevious.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMovePrevious.ForeColor = System.Drawing.Color.White
        Me.btnMovePrevious.Location = New System.Drawing.Point(46, 3)
        Me.btnMovePrevious.Name = "btnMovePrevious"
        Me.btnMovePrevious.Size = New System.Drawing.Size(37, 35)
        Me.btnMovePrevious.TabIndex = 6
        Me.btnMovePrevious.Text = "<"
        Me.btnMovePrevious.UseVisualStyleBackColor = False
        '
        'btnMoveFirst
        '
        Me.btnMoveFirst.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnMoveFirst.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveFirst.ForeColor = System.Drawing.Color.White
        Me.btnMoveFirst.Location = New System.Drawing.Point(8, 3)
        Me.btnMoveFirst.Name = "btnMoveFirst"
        Me.btnMoveFirst.Size = New System.Drawing.Size(37, 35)
        Me.btnMoveFirst.TabIndex = 5
        Me.btnMoveFirst.Text = "|<"
        Me.btnMoveFirst.UseVisualStyleBackColor = False
        '
        'pnlSetumei
        '
        Me.pnlSetumei.BackColor = System.Drawing.Color.Transparent
        Me.pnlSetumei.Controls.Add(Me.lblSetumei)
        Me.pnlSetumei.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSetumei.Location = New System.Drawing.Point(0, 492)
        Me.pnlSetumei.Name = "pnlSetumei"
        Me.pnlSetumei.Size = New System.Drawing.Size(1266, 27)
        Me.pnlSetumei.TabIndex = 5
        '
        'lblSetumei
        '
        Me.lblSetumei.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSetumei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSetumei.Location = New System.Drawing.Point(0, 0)
        Me.lblSetumei.Name = "lblSetumei"
        Me.lblSetumei.Size = New System.Drawing.Size(1266, 27)
        Me.lblSetumei.TabIndex = 22
        Me.lblSetumei.Text = "項目説明文"
        Me.lblSetumei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMntPgId
        '
        Me.lblMntPgId.AutoSize = True
        Me.lblMntPgId.BackColor = System.Drawing.Color.Transparent
        Me.lblMntPgId.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMntPgId.ForeColor = System.Drawing.Color.DimGray
        Me.lblMntPgId.Location = New System.Drawing.Point(930, 4)
        Me.lblMntPgId.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblMntPgId.Name = "lblMntPgId"
        Me.lblMntPgId.Size = New System.Drawing.Size(63, 13)
        Me.lblMntPgId.TabIndex = 59
        Me.lblMntPgId.Text = "更新PGID"
        Me.lblMntPgId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMntPcNm
        '
        Me.lblMntPcNm.AutoSize = True
        Me.lblMntPcNm.BackColor = System.Drawing.Color.Transparent
        Me.lblMntPcNm.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMntPcNm.ForeColor = System.Drawing.Color.DimGray
        Me.lblMntPcNm.Location = New System.Drawing.Point(930, 21)
        Me.lblMntPcNm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblMntPcNm.Name = "lblMntPcNm"
        Me.lblMntPcNm.Size = New System.Drawing.Size(63, 13)
        Me.lblMntPcNm.TabIndex = 60
        Me.lblMntPcNm.Text = "更新PC名"
        Me.lblMntPcNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSimeType
        '
        Me.lblSimeType.BackColor = System.Drawing.Color.White
        Me.lblSimeType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSimeType.ForeColor = System.Drawing.Color.Black
        Me.lblSimeType.Location = New System.Drawing.Point(908, 43)
        Me.lblSimeType.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblSimeType.Name = "lblSimeType"
        Me.lblSimeType.Size = New System.Drawing.Size(90, 19)
        Me.lblSimeType.TabIndex = 116
        Me.lblSimeType.Text = "月締"
        Me.lblSimeType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblZeiKbn_Title
        '
        Me.lblZeiKbn_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblZeiKbn_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblZeiKbn_Title.ForeColor = System.Drawing.Color.Black
        Me.lblZeiKbn_Title.Location = New System.Drawing.Point(818, 43)
        Me.lblZeiKbn_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblZeiKbn_Title.Name = "lblZeiKbn_Title"
        Me.lblZeiKbn_Title.Size = New System.Drawing.Size(90, 19)
        Me.lblZeiKbn_Title.TabIndex = 115
        Me.lblZeiKbn_Title.Text = "締切形式"
        Me.lblZeiKbn_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FRM_DR53_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1266, 561)
        Me.Controls.Add(Me.pnlSetumei)
        Me.MinimumSize = New System.Drawing.Size(600, 560)
        Me.Name = "FRM_DR53_001"
        Me.Text = "検収更新履歴照会"
        Me.Controls.SetChildIndex(Me.pnlTitle, 0)
        Me.Controls.SetChildIndex(Me.pnlFoot, 0)
        Me.Controls.SetChildIndex(Me.pnlSetumei, 0)
        Me.Controls.SetChildIndex(Me.pnl1, 0)
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlFoot.PerformLayout()
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnl1.ResumeLayout(False)
        Me.grpKey.ResumeLayout(False)
        Me.pnlKey.ResumeLayout(False)
        CType(Me.txtDenNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHd.ResumeLayout(False)
        Me.pnlHd.ResumeLayout(False)
        Me.pnlHdLine_4.ResumeLayout(False)
        Me.pnlHdLine_2.ResumeLayout(False)
        Me.pnlHdLine_2.PerformLayout()
        Me.pnlHdLine_1.ResumeLayout(False)
        Me.grpBd.ResumeLayout(False)
        Me.pnlBd_Spd.ResumeLayout(False)
        CType(Me.spd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spd1_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRireki.ResumeLayout(False)
        Me.pnlSetumei.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
