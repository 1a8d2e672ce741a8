<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DR53_003
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_DR53_003))
        Me.tlpFoot = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblHinNm_Title = New System.Windows.Forms.Label()
        Me.lblHinCd_Title = New System.Windows.Forms.Label()
        Me.lblSirsk_Title = New System.Windows.Forms.Label()
        Me.lblTanka_Title = New System.Windows.Forms.Label()
        Me.lblGenTanka_Title = New System.Windows.Forms.Label()
        Me.lblBikou_Title = New System.Windows.Forms.Label()
        Me.lblHinNm = New System.Windows.Forms.Label()
        Me.lblHinCd = New System.Windows.Forms.Label()
        Me.lblSirskCd = New System.Windows.Forms.Label()
        Me.lblBikou = New System.Windows.Forms.Label()
        Me.lblTanka = New System.Windows.Forms.Label()
        Me.lblGenTanka = New System.Windows.Forms.Label()
        Me.lblSirskRm = New System.Windows.Forms.Label()
        Me.tlpFoot.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpFoot
        '
        Me.tlpFoot.BackColor = System.Drawing.Color.Transparent
        Me.tlpFoot.ColumnCount = 3
        Me.tlpFoot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFoot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 124.0!))
        Me.tlpFoot.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 124.0!))
        Me.tlpFoot.Controls.Add(Me.btnCancel, 2, 0)
        Me.tlpFoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpFoot.Location = New System.Drawing.Point(0, 87)
        Me.tlpFoot.Name = "tlpFoot"
        Me.tlpFoot.RowCount = 1
        Me.tlpFoot.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFoot.Size = New System.Drawing.Size(622, 34)
        Me.tlpFoot.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(501, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(117, 27)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "閉じる(Esc)"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lblHinNm_Title
        '
        Me.lblHinNm_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHinNm_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHinNm_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHinNm_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHinNm_Title.Location = New System.Drawing.Point(127, 3)
        Me.lblHinNm_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHinNm_Title.Name = "lblHinNm_Title"
        Me.lblHinNm_Title.Size = New System.Drawing.Size(290, 19)
        Me.lblHinNm_Title.TabIndex = 77
        Me.lblHinNm_Title.Text = "品名"
        Me.lblHinNm_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHinCd_Title
        '
        Me.lblHinCd_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblHinCd_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHinCd_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHinCd_Title.ForeColor = System.Drawing.Color.Black
        Me.lblHinCd_Title.Location = New System.Drawing.Point(3, 3)
        Me.lblHinCd_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHinCd_Title.Name = "lblHinCd_Title"
        Me.lblHinCd_Title.Size = New System.Drawing.Size(125, 19)
        Me.lblHinCd_Title.TabIndex = 76
        Me.lblHinCd_Title.Text = "商品コード"
        Me.lblHinCd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSirsk_Title
        '
        Me.lblSirsk_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblSirsk_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSirsk_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSirsk_Title.ForeColor = System.Drawing.Color.Black
        Me.lblSirsk_Title.Location = New System.Drawing.Point(342, 45)
        Me.lblSirsk_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblSirsk_Title.Name = "lblSirsk_Title"
        Me.lblSirsk_Title.Size = New System.Drawing.Size(276, 19)
        Me.lblSirsk_Title.TabIndex = 75
        Me.lblSirsk_Title.Text = "仕入先"
        Me.lblSirsk_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTanka_Title
        '
        Me.lblTanka_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblTanka_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTanka_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTanka_Title.ForeColor = System.Drawing.Color.Black
        Me.lblTanka_Title.Location = New System.Drawing.Point(416, 3)
        Me.lblTanka_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTanka_Title.Name = "lblTanka_Title"
        Me.lblTanka_Title.Size = New System.Drawing.Size(100, 19)
        Me.lblTanka_Title.TabIndex = 72
        Me.lblTanka_Title.Text = "単価"
        Me.lblTanka_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGenTanka_Title
        '
        Me.lblGenTanka_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblGenTanka_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenTanka_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGenTanka_Title.ForeColor = System.Drawing.Color.Black
        Me.lblGenTanka_Title.Location = New System.Drawing.Point(515, 3)
        Me.lblGenTanka_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblGenTanka_Title.Name = "lblGenTanka_Title"
        Me.lblGenTanka_Title.Size = New System.Drawing.Size(83, 19)
        Me.lblGenTanka_Title.TabIndex = 73
        Me.lblGenTanka_Title.Text = "原単価"
        Me.lblGenTanka_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBikou_Title
        '
        Me.lblBikou_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblBikou_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBikou_Title.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou_Title.ForeColor = System.Drawing.Color.Black
        Me.lblBikou_Title.Location = New System.Drawing.Point(127, 45)
        Me.lblBikou_Title.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblBikou_Title.Name = "lblBikou_Title"
        Me.lblBikou_Title.Size = New System.Drawing.Size(216, 19)
        Me.lblBikou_Title.TabIndex = 74
        Me.lblBikou_Title.Text = "備考"
        Me.lblBikou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHinNm
        '
        Me.lblHinNm.BackColor = System.Drawing.Color.White
        Me.lblHinNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHinNm.ForeColor = System.Drawing.Color.Black
        Me.lblHinNm.Location = New System.Drawing.Point(127, 21)
        Me.lblHinNm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHinNm.Name = "lblHinNm"
        Me.lblHinNm.Size = New System.Drawing.Size(290, 19)
        Me.lblHinNm.TabIndex = 78
        Me.lblHinNm.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ"
        Me.lblHinNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblHinNm.UseMnemonic = False
        '
        'lblHinCd
        '
        Me.lblHinCd.BackColor = System.Drawing.Color.White
        Me.lblHinCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHinCd.ForeColor = System.Drawing.Color.Black
        Me.lblHinCd.Location = New System.Drawing.Point(3, 21)
        Me.lblHinCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblHinCd.Name = "lblHinCd"
        Me.lblHinCd.Size = New System.Drawing.Size(125, 19)
        Me.lblHinCd.TabIndex = 79
        Me.lblHinCd.Text = "XXXXXXXXXQXXXX"
        Me.lblHinCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSirskCd
        '
        Me.lblSirskCd.BackColor = System.Drawing.Color.White
        Me.lblSirskCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSirskCd.ForeColor = System.Drawing.Color.Black
        Me.lblSirskCd.Location = New System.Drawing.Point(342, 63)
        Me.lblSirskCd.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblSirskCd.Name = "lblSirskCd"
        Me.lblSirskCd.Size = New System.Drawing.Size(125, 19)
        Me.lblSirskCd.TabIndex = 80
        Me.lblSirskCd.Text = "XXXXXXXXXQXXXX"
        Me.lblSirskCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBikou
        '
        Me.lblBikou.BackColor = System.Drawing.Color.White
        Me.lblBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBikou.ForeColor = System.Drawing.Color.Black
        Me.lblBikou.Location = New System.Drawing.Point(127, 63)
        Me.lblBikou.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(216, 19)
        Me.lblBikou.TabIndex = 81
        Me.lblBikou.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ"
        Me.lblBikou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTanka
        '
        Me.lblTanka.BackColor = System.Drawing.Color.White
        Me.lblTanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTanka.ForeColor = System.Drawing.Color.Black
        Me.lblTanka.Location = New System.Drawing.Point(416, 21)
        Me.lblTanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblTanka.Name = "lblTanka"
        Me.lblTanka.Size = New System.Drawing.Size(100, 19)
        Me.lblTanka.TabIndex = 82
        Me.lblTanka.Text = "999,999"
        Me.lblTanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGenTanka
        '
        Me.lblGenTanka.BackColor = System.Drawing.Color.White
        Me.lblGenTanka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenTanka.ForeColor = System.Drawing.Color.Black
        Me.lblGenTanka.Location = New System.Drawing.Point(515, 21)
        Me.lblGenTanka.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblGenTanka.Name = "lblGenTanka"
        Me.lblGenTanka.Size = New System.Drawing.Size(83, 19)
        Me.lblGenTanka.TabIndex = 83
        Me.lblGenTanka.Text = "999,999"
        Me.lblGenTanka.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSirskRm
        '
        Me.lblSirskRm.BackColor = System.Drawing.Color.White
        Me.lblSirskRm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSirskRm.ForeColor = System.Drawing.Color.Black
        Me.lblSirskRm.Location = New System.Drawing.Point(466, 63)
        Me.lblSirskRm.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lblSirskRm.Name = "lblSirskRm"
        Me.lblSirskRm.Size = New System.Drawing.Size(152, 19)
        Me.lblSirskRm.TabIndex = 84
        Me.lblSirskRm.Text = "ＫＫＫＫＫＫＫＫＫＱ"
        Me.lblSirskRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FRM_DR53_003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(622, 121)
        Me.Controls.Add(Me.lblSirskRm)
        Me.Controls.Add(Me.lblGenTanka)
        Me.Controls.Add(Me.lblTanka)
        Me.Controls.Add(Me.lblBikou)
        Me.Controls.Add(Me.lblSirskCd)
        Me.Controls.Add(Me.lblHinCd)
        Me.Controls.Add(Me.lblHinNm)
        Me.Controls.Add(Me.lblHinNm_Title)
        Me.Controls.Add(Me.lblHinCd_Title)
        Me.Controls.Add(Me.lblSirsk_Title)
        Me.Controls.Add(Me.lblTanka_Title)
        Me.Controls.Add(Me.lblGenTanka_Title)
        Me.Controls.Add(Me.lblBikou_Title)
        Me.Controls.Add(Me.tlpFoot)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_DR53_003"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "検収更新履歴照会－整備詳細"
        Me.tlpFoot.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpFoot As TableLayoutPanel
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblHinNm_Title As Label
    Friend WithEvents lblHinCd_Title As Label
    Friend WithEvents lblSirsk_Title As Label
    Friend WithEvents lblTanka_Title As Label
    Friend WithEvents lblGenTanka_Title As Label
    Friend WithEvents lblBikou_Title As Label
    Friend WithEvents lblHinNm As Label
    Friend WithEvents lblHinCd As Label
    Friend WithEvents lblSirskCd As Label
    Friend WithEvents lblBikou As Label
    Friend WithEvents lblTanka As Label
    Friend WithEvents lblGenTanka As Label
    Friend WithEvents lblSirskRm As Label
End Class
