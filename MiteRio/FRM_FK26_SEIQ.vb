' Shows the sales detail behind one billing destination's invoice in a Spread sheet, with the
' invoice header amounts in labels above it. The constructor restores the saved window geometry,
' calls FK26_GetData_Meisai with the destination code and closing date, and then calls ShowData.
' ShowData has MakeUriDtMeisai build an intermediate DataTable from the SeqUriage and IdleKikan
' tables of m_dsFK26_Seqsyo, then copies that table row by row into the sheet. MakeUriDtMeisai
' groups rows by customer and site and accumulates amounts in a typGokei that it passes by
' reference to MakeHyojiDataRow. Double-clicking a detail row starts a separate entry program for
' that sales number and polls ReadPgHandle until the program registers; closing the form writes
' the geometry back to the INI file.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Public Class FRM_FK26_SEIQ
    ''' <summary>
    ''' 明細列挙型
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmCol
        ''' <summary>
        ''' Column indexes of the sheet. ShowData reaches cells and columns only through these
        ''' values, so reordering members moves data into other designer columns. DenBnrCd and
        ''' DataNo are hidden but are read back by spd1_CellDoubleClick.
        ''' </summary>
        DenBnrCd = 0
        DataNo = 1
        UriKbn = 2
        Ymd = 3
        Hinmei = 4
        Keizoku_Henk = 5
        zenZanSur = 6
        kasiSur = 7
        henkSur = 8
        konZanSur = 9
        HinSyuRm = 10
        Kikan = 11
        Nissu = 12
        Sur = 13
        Tanka = 14
        UriKin = 15
        Tanka_Kihon = 16
        UriKin_Kihon = 17
        Bikou = 18
        DenkuNm = 19
        Kazei = 20
        Zeirit = 21

        JyuNo = 22
        DenNo = 23
        KensyuNo = 24

        ListEnd
    End Enum
    ''' <summary>
    ''' 見出し用明細小計項目作業用
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure typGokei
        ''' <summary>
        ''' Running totals and heading names shared by MakeUriDtMeisai and MakeHyojiDataRow while
        ''' the intermediate table is built. Site amounts are cleared after each site total row, and
        ''' Initialize clears everything after each customer total row. The lease, sales and
        ''' maintenance amounts are zeroed before their own sections.
        ''' </summary>
        Dim tokskNm As String         ' 得意先名
        Dim genbaNm As String      ' 現場名
        ''' <summary>
        ''' The customer and site amounts add the tax-excluded KIN of every detail row, plus the
        ''' base-fee row's KIN for lease rows. The tax amounts grow only for rows whose TAX_PROC_FL
        ''' is 4.
        ''' </summary>
        Dim tokskZeioff As Decimal  ' 得意先合計金額（税抜き）
        Dim genbaZeioff As Decimal  ' 現場合計金額（税抜き）
        Dim tokskZei As Decimal     ' 得意先合計消費税
        Dim genbaZei As Decimal     ' 現場合計消費税
        Dim zeioffLease As Decimal  ' リース金額合計（税抜き）
        Dim zeioffLease_Kihon As Decimal  ' リース基本料金額合計（税抜き）
        Dim zeioffHanbai As Decimal ' 販売金額合計（税抜き）
        Dim zeioffSeibi As Decimal  ' 整備金額合計（税抜き）

        ''' <summary>
        ''' Sets names to empty strings and all amounts to zero. MakeUriDtMeisai calls it right
        ''' after writing a customer total row, so the next customer starts from zero.
        ''' </summary>
        Public Sub Initialize()
            tokskNm = ""
            genbaNm = ""
            tokskZeioff = 0
            genbaZeioff = 0
            tokskZei = 0
            genbaZei = 0
            zeioffLease = 0
            zeioffLease_Kihon = 0
            zeioffHanbai = 0
            zeioffSeibi = 0
        End Sub
    End Structure

    ''' <summary>
    ''' 選択した請求先データ
    ''' </summary>
    ''' <remarks></remarks>
    Private m_seqskDr As DataRow

    Private m_denKei As Decimal
    Private m_denZei As Decimal
    Private m_tokskKei As Decimal
    Private m_tokskZei As Decimal
    Private m_genbaKei As Decimal
    Private m_genbaZei As Decimal

    ''' <summary>
    ''' The row passed in must carry SEQSK_CD, TOKSK_RM, the name, amount, flag and date columns
    ''' that ShowData reads later. Any message left in WW_MsgBuf, from the loader or from an
    ''' exception, is shown by Finally and turns the dialog result into Abort.
    ''' </summary>
    Public Sub New(ByRef PI_SeqskDr As DataRow)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim WW_MsgBuf As String = ""
        ' One buffer receives each INI value in turn. A value is used only when Com05_IniGet
        ' returns 0 and the value is not empty.
        Dim WW_WinState As String = ""

        Try
            '---------------------------------------------------
            'ｳｨﾝﾄﾞｳｻｲｽﾞ復元（処理後もサイズ保存のこと）
            '---------------------------------------------------
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", WW_WinState) = 0 _
                    And WW_WinState <> "" Then
                ' A stored Maximized state is reapplied without size or position, and a stored
                ' Minimized state restores nothing. Any other stored state restores whichever of
                ' width, height, top and left were found. A non-numeric stored value makes CInt
                ' throw, which ends in the Abort path.
                If WW_WinState = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf WW_WinState <> CStr(FormWindowState.Minimized) Then
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", WW_WinState) = 0 _
                            And WW_WinState <> "" Then
                        Me.Width = CInt(WW_WinState)
                    End If

                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", WW_WinState) = 0 _
                            And WW_WinState <> "" Then
                        Me.Height = CInt(WW_WinState)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", WW_WinState) = 0 _
                            And WW_WinState <> "" Then
                        Me.Top = CInt(WW_WinState)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", WW_WinState) = 0 _
                            And WW_WinState <> "" Then
                        Me.Left = CInt(WW_WinState)
                        Me.StartPosition = FormStartPosition.Manual   '中央表示では復元した位置が使われないため
                    End If
                End If
            End If

            ' Sheet setup uses the shared SpdComm helpers for focus display and key mapping. The
            ' user may resize columns, but row heights stay fixed.
            spd1.TabStripPlacement = TabStripPlacement.Top
            SpdComm.SetFocusIndicator(spd1)
            SpdComm.ChangeInputmap(spd1)
            spd1_Sheet1.Columns.Default.Resizable = True
            spd1_Sheet1.Rows.Default.Resizable = False

            ' Stored before loading because ShowData fills its header labels from this row. When
            ' FK26_GetData_Meisai returns a negative result, ShowData is skipped, and whether the
            ' dialog aborts depends on the message that call left in the buffer.
            m_seqskDr = PI_SeqskDr

            '売上情報取得 (伝票データ)
            If FK26_GetData_Meisai(CStr(m_seqskDr("SEQSK_CD")), MDL_LU11_Main.m_Joken.SimeYmd, WW_MsgBuf) < 0 Then Exit Sub

            ' データを表示
            Call ShowData()

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            ' GetFrame(0) is the frame of the method that created the StackTrace, so the message
            ' names this method and its declaring type, not the caller.
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' Construction still completes; the Abort result is only a signal to whoever shows the
            ' form.
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Formクローズ前処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FRM_FK26_SEIQ_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        '-------------------------------------------
        'ウィンドウサイズメモリ（サイズ保存）
        '-------------------------------------------
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))
        ' These values are read back by the constructor. They are saved even when the form is
        ' maximized or minimized, but the constructor applies them only when the stored state is
        ' neither of those.
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))

    End Sub

    ''' <summary>
    ''' FormKeyDown
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FRM_FK26_SEIQ_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    ''' <summary>
    ''' 閉じるボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click

        Dim WW_MsgBuf As String = ""

        Try

            ' Setting DialogResult before Close ends a modal ShowDialog with OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub


    ''' <summary>
    ''' 画面下段を作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ShowData() As Integer

        ' Builds the intermediate table, fills the header labels from m_seqskDr, and then writes
        ' one sheet row per table row. Returns 0 on success. Returns C_ERR_MINUS when the table
        ' build fails, an exception occurs, or the progress form's cancel button is clicked.
        Dim WW_MsgBuf As String = ""

        Dim WW_Ret As Integer = C_ERR_MINUS

        Try

            '請求データ(売上明細データ)をテーブルに読み込み
            Dim WW_dt As New DataTable
            ' MakeUriDtMeisai shows its own errors, so a failure here leaves the labels and sheet
            ' unchanged and just returns C_ERR_MINUS.
            If MakeUriDtMeisai(WW_dt) < 0 Then
                Exit Try
            End If
            '締日
            lblSimeYmd.Text = Com06.Com06_DayFmt(MDL_LU11_Main.m_Joken.SimeYmd)
            '得意先
            lblTokskRm.Text = CStr(m_seqskDr("TOKSK_RM")).Trim
            '請求先コード
            lblSeqskCd.Text = CStr(m_seqskDr("SEQSK_CD")).Trim
            '請求先名1
            lblSeqskNm1.Text = CStr(m_seqskDr("SEQSK_NM1"))
            '請求先名2
            lblSeqskNm2.Text = CStr(m_seqskDr("SEQSK_NM2"))
            '前回請求金額
            lblZenkai.BackColor = CtlDef.lockedBackColor
            ' Header amounts come straight from m_seqskDr. CDec throws on DBNull, which would land
            ' in the Catch block and stop the whole fill.
            lblZenkai.Text = Com06.ToCurrency(CDec(m_seqskDr("ZENZAN")))                  '前回請求額
            '今回入金額
            lblKonkaiNyu.BackColor = CtlDef.lockedBackColor
            lblKonkaiNyu.Text = Com06.ToCurrency(CDec(m_seqskDr("NYU_KIN")))              '今回入金額
            '繰越金額
            lblKurikosi.BackColor = CtlDef.lockedBackColor
            lblKurikosi.Text = Com06.ToCurrency(CDec(m_seqskDr("KURIKOSI")))              '繰越金額

            '今回売上額(税抜き)
            lblKonkaiUri_Nuki.BackColor = CtlDef.lockedBackColor
            ' The tax-excluded amount is derived rather than read. For example, URI_KIN 110,000
            ' with IKKATUZEI 10,000 shows 100,000 here, while the tax-included label shows URI_KIN
            ' itself.
            lblKonkaiUri_Nuki.Text = Com06.ToCurrency(CDec(m_seqskDr("URI_KIN")) - CDec(m_seqskDr("IKKATUZEI"))) '売上額(税抜)
            '今回消費税額
            lblKonkaiZei.BackColor = CtlDef.lockedBackColor
            lblKonkaiZei.Text = Com06.ToCurrency(CDec(m_seqskDr("IKKATUZEI")))            '消費税額
            '今回請求額(税込み)
            lblKonkaiUri_Komi.BackColor = CtlDef.lockedBackColor
            lblKonkaiUri_Komi.Text = Com06.ToCurrency(CDec(m_seqskDr("URI_KIN")))         '今回売上額
            '今回請求金額
            lblKonkaiZan.BackColor = CtlDef.lockedBackColor
            lblKonkaiZan.Text = Com06.ToCurrency(CDec(m_seqskDr("KONZAN")))              '今回請求額

            lblHakkoKbn.BackColor = CtlDef.lockedBackColor
            ' Only SEIQ_FL = 1 counts as issued; any other value shows the unissued text.
            If CInt(m_seqskDr("SEIQ_FL")) = 1 Then
                lblHakkoKbn.Text = "発行済"
            Else
                lblHakkoKbn.Text = "未発行"
            End If

            '(10月31日締切分)
            lblTokskSeiqSimYmd.Text = "(" & Com06.ToYMDFormat(Com06.Com06_99toDD(CStr(m_seqskDr("SEIQ_SIM_YMD"))), Com06.FORMAT_DATE_TYPE.JP_MD) & "締切分)"   '請求FLに紐づく締日

            lblJigyoRm.BackColor = CtlDef.lockedBackColor
            lblJigyoRm.Text = CStr(m_seqskDr("JIGYOU_RM"))  '事業所略名

            Dim WW_sheet As SheetView = Nothing
            WW_sheet = spd1_Sheet1

            WW_sheet.Columns(enmCol.DenBnrCd).Visible = False
            WW_sheet.Columns(enmCol.DataNo).Visible = False
            WW_sheet.Columns(enmCol.UriKbn).Visible = False

            ' Setting RowCount to 0 first removes the previous rows before the sheet is sized to
            ' exactly one row per table row.
            WW_sheet.RowCount = 0
            WW_sheet.RowCount = WW_dt.Rows.Count


            '2013/8/16 課税対応 Add Str -------------------------------------------
            CType(WW_sheet.Columns(enmCol.Sur).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP
            ' Quantity columns share one display precision and unit-price columns another, both
            ' taken from FK01 globals. CType throws InvalidCastException if the designer gave one
            ' of these columns a non-currency cell type.
            CType(WW_sheet.Columns(enmCol.zenZanSur).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP
            CType(WW_sheet.Columns(enmCol.kasiSur).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP
            CType(WW_sheet.Columns(enmCol.henkSur).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP
            CType(WW_sheet.Columns(enmCol.konZanSur).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP
            CType(WW_sheet.Columns(enmCol.Tanka).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaTANKA_SYOSU_DISP
            CType(WW_sheet.Columns(enmCol.Tanka_Kihon).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaTANKA_SYOSU_DISP
            '2013/8/16 課税対応 Add End -------------------------------------------

            Dim WW_gyo As Integer = 0                           '現在行数

            m_denKei = 0
            m_denZei = 0
            m_tokskKei = 0
            m_tokskZei = 0
            m_genbaKei = 0
            m_genbaZei = 0

            Dim WW_dr As DataRow

            ' WW_gyo advances once per table row, including blank spacer rows, so sheet row n
            ' always mirrors table row n.
            For WW_i As Integer = 0 To WW_dt.Rows.Count - 1

                WW_dr = WW_dt.Rows(WW_i)

                Dim WW_dr_Before As DataRow = Nothing
                If WW_i <> 0 Then
                    WW_dr_Before = WW_dt.Rows(WW_i - 1)
                End If

                '見出し行
                If CInt(WW_dr("TitleKbn")) = 1 AndAlso CStr(WW_dr("Hinmei")).EndsWith("合計】") Then

                    ' Total rows are heading rows whose name ends with "合計】". They show the
                    ' tax-excluded amount, and the lease total also shows its base-fee amount. The
                    ' three section totals get the light-blue background; site and customer
                    ' totals, whose names are built from the key, fall to Case Else and get the
                    ' total background.
                    WW_sheet.Cells(WW_gyo, enmCol.Hinmei).Text = CStr(WW_dr("Hinmei"))
                    WW_sheet.Cells(WW_gyo, enmCol.UriKin).Value = CDec(WW_dr("UriKin"))
                    If CStr(WW_dr("Hinmei")).Trim = "【リース合計】" Then
                        WW_sheet.Cells(WW_gyo, enmCol.UriKin_Kihon).Value = CDec(WW_dr("UriKin_Kihon"))
                    End If

                    Select Case CStr(WW_dr("Hinmei"))
                        Case "【リース合計】", "【販売合計】", "【整備合計】"
                            WW_sheet.Rows(WW_gyo).BackColor = FK01.gcolorLightBlue
                        Case Else
                            WW_sheet.Rows(WW_gyo).BackColor = FK01.gcolorGokeiBack
                    End Select

                ElseIf CInt(WW_dr("TitleKbn")) = 1 Then
                    ' Site and section headings show only their name, in blue.
                    WW_sheet.Cells(WW_gyo, enmCol.Hinmei).Text = CStr(WW_dr("Hinmei"))
                    WW_sheet.Rows(WW_gyo).ForeColor = Color.Blue

                ElseIf CStr(WW_dr("Hinmei")).Trim <> "" OrElse CStr(WW_dr("DenNo")) <> "" Then
                    '明細行
                    WW_sheet.Cells(WW_gyo, enmCol.DenBnrCd).Value = CStr(WW_dr("DenBnrCd"))
                    ' A row counts as detail when its name or its slip number is non-blank. A
                    ' lease row with no name therefore still shows when DenNo is set. Spacer rows
                    ' have both fields blank and get only the common columns written below.
                    WW_sheet.Cells(WW_gyo, enmCol.DataNo).Value = CInt(WW_dr("DataNo"))

                    WW_sheet.Cells(WW_gyo, enmCol.UriKbn).Value = CInt(WW_dr("UriKbn"))
                    WW_sheet.Cells(WW_gyo, enmCol.Ymd).Text = Com06.Com06_DayFmt(CStr(WW_dr("Ymd")))      '売上日
                    WW_sheet.Cells(WW_gyo, enmCol.Hinmei).Text = CStr(WW_dr("Hinmei"))
                    WW_sheet.Cells(WW_gyo, enmCol.Keizoku_Henk).Text = CStr(WW_dr("Keizoku_Henk"))
                    ' Only lease rows fill the quantity, period and base-fee columns. The four
                    ' quantity columns are written only on rows that carry a name. The maintenance
                    ' case adds nothing beyond the common columns.
                    Select Case CInt(WW_dr("UriKbn"))
                        Case enmFk26UriKbn.Lease
                            If CStr(WW_dr("Hinmei")).Trim <> "" Then
                                WW_sheet.Cells(WW_gyo, enmCol.zenZanSur).Value = CStr(WW_dr("zenZanSur"))
                                WW_sheet.Cells(WW_gyo, enmCol.kasiSur).Value = CStr(WW_dr("kasiSur"))
                                WW_sheet.Cells(WW_gyo, enmCol.henkSur).Value = CStr(WW_dr("henkSur"))
                                WW_sheet.Cells(WW_gyo, enmCol.konZanSur).Value = CStr(WW_dr("konZanSur"))
                            End If
                            WW_sheet.Cells(WW_gyo, enmCol.Kikan).Value = CStr(WW_dr("Kikan"))            '貸出期間
                            WW_sheet.Cells(WW_gyo, enmCol.Nissu).Value = CStr(WW_dr("Nissu"))

                            WW_sheet.Cells(WW_gyo, enmCol.Tanka_Kihon).Value = CDec(WW_dr("Tanka_Kihon"))
                            WW_sheet.Cells(WW_gyo, enmCol.UriKin_Kihon).Value = CDec(WW_dr("UriKin_Kihon"))
                        Case enmFk26UriKbn.Seibi

                    End Select

                    WW_sheet.Cells(WW_gyo, enmCol.HinSyuRm).Text = CStr(WW_dr("HinSyuRm"))    '品種名(PACK,コンプレッサー等)

                    '2013/8/16 課税対応 Upd Str -------------------------------------------
                    WW_sheet.Cells(WW_gyo, enmCol.Sur).Value = CDec(WW_dr("Sur"))
                    WW_sheet.Cells(WW_gyo, enmCol.Tanka).Value = CDec(WW_dr("Tanka"))
                    WW_sheet.Cells(WW_gyo, enmCol.UriKin).Value = CDec(WW_dr("UriKin"))
                    '2013/8/16 課税対応 Upd End -------------------------------------------

                End If

                ' These columns are written for every row type. On heading and spacer rows they
                ' hold the blanks from MakeNewHyojiRow, except total rows, whose Bikou carries the
                ' consumption-tax text.
                WW_sheet.Cells(WW_gyo, enmCol.Bikou).Text = CStr(WW_dr("Bikou"))          '備考（月後返却分に期間追加）
                WW_sheet.Cells(WW_gyo, enmCol.Kazei).Text = CStr(WW_dr("Kazei"))      '課税項目

                '課税項目に課税区分がなければ、税率は表示しない
                If Trim(CStr(WW_dr("Kazei"))) <> "" Then
                    ' Zeirit defaults to 0 on heading and spacer rows, so without this test those
                    ' rows would all show a zero rate.
                    WW_sheet.Cells(WW_gyo, enmCol.Zeirit).Text = CStr(WW_dr("Zeirit"))
                End If

                WW_sheet.Cells(WW_gyo, enmCol.DenkuNm).Text = CStr(WW_dr("DenkuNm"))

                WW_sheet.Cells(WW_gyo, enmCol.JyuNo).Text = CStr(WW_dr("JyuNo"))
                WW_sheet.Cells(WW_gyo, enmCol.DenNo).Text = CStr(WW_dr("DenNo"))

                '2018/05/10 検収伝票番号列追加 Add Str -------------------------------------------
                If CStr(WW_dr("KensyuNo")).Trim <> "" Then
                    WW_sheet.Cells(WW_gyo, enmCol.KensyuNo).Text = CStr(WW_dr("KensyuNo"))
                End If
                '2018/05/10 検収伝票番号列追加 Add End -------------------------------------------

                WW_gyo += 1
                ' While a progress form is open, each row advances it, and DoEvents lets its
                ' cancel button respond. A cancel ends the fill early with a message, keeps the
                ' rows written so far, and returns C_ERR_MINUS.
                If MDL_LU11_Main.m_frmSyori IsNot Nothing Then
                    MDL_LU11_Main.m_frmSyori.CountUp(1)
                    Application.DoEvents()                  'CPU解放
                    If MDL_LU11_Main.m_frmSyori.CancelClicked Then
                        WW_MsgBuf = "処理を中止しました。"
                        Exit Try
                    End If
                End If
            Next

            WW_sheet = Nothing
            ' Reached only when every row was written. Puts the active cell on the date column of
            ' the first row and scrolls it into view.
            spd1.ActiveSheet.SetActiveCell(0, enmCol.Ymd)   '日付
            spd1.ShowActiveCell(VerticalPosition.Nearest,
                                HorizontalPosition.Nearest)
            WW_Ret = 0

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return WW_Ret

    End Function
    ''' <summary>
    ''' 請求明細表示用テーブルの作成(請求データ)
    ''' </summary>
    ''' <param name="PO_dt">請求データテーブル</param>
    ''' <remarks></remarks>
    Private Function MakeUriDtMeisai(ByRef PO_dt As DataTable) As Integer

        ' Builds the display table. For each customer/site key it writes a site heading (with idle
        ' periods), then lease, sales and maintenance sections. Each section has a heading, its
        ' detail rows, a total row and a blank row. Site and customer total rows are emitted on
        ' key breaks and once more after the last key. Returns C_ERR_NONE or C_ERR_MINUS.
        Dim WW_MsgBuf As String = ""
        Dim WW_Ret As Integer = C_ERR_MINUS

        Dim WW_LstHinSumKey As List(Of typFk26HinKasiInfo) = New List(Of typFk26HinKasiInfo)
        Dim WW_dr As DataRow
        ' Assigning Nothing gives a structure with zero amounts and no names, so the first key
        ' starts from zero totals.
        Dim WW_totalGokei As typGokei = Nothing

        Try
            ' PO_dt is replaced at once, so the caller receives this table even when the build
            ' stops partway.
            PO_dt = New DataTable
            ' Columns are addressed by name everywhere, so their order here need not match enmCol.
            ' MakeNewHyojiRow gives numeric columns a starting value of 0 and string columns "".
            PO_dt.Columns.Add("DenBnrCd", Type.GetType("System.String"))        '0　伝票区分コード
            PO_dt.Columns.Add("DataNo", Type.GetType("System.Int32"))           '1    売上DataNo
            PO_dt.Columns.Add("UriKbn", Type.GetType("System.Int32"))           '2    売上区分（レンタル・リース、整備、売上（販売））
            PO_dt.Columns.Add("TitleKbn", Type.GetType("System.Int32"))         '3    見出し行
            PO_dt.Columns.Add("Ymd", Type.GetType("System.String"))            '4    売上日付
            PO_dt.Columns.Add("Hinmei", Type.GetType("System.String"))          '5    品名（得意先請求情報、現場請求情報用）
            PO_dt.Columns.Add("Keizoku_Henk", Type.GetType("System.String"))    '6 継続or返却（’継続’or'返却'）ブランクの場合は（見出し）
            PO_dt.Columns.Add("zenZanSur", Type.GetType("System.String"))    '7    前残数量
            PO_dt.Columns.Add("kasiSur", Type.GetType("System.String"))         '8    当月貸出数量
            PO_dt.Columns.Add("henkSur", Type.GetType("System.String"))         '9    当月返却数量
            PO_dt.Columns.Add("konZanSur", Type.GetType("System.String"))       '10    数量
            PO_dt.Columns.Add("HinSyuRm", Type.GetType("System.String"))        '11　品種名（PACK,等）
            PO_dt.Columns.Add("Kikan", Type.GetType("System.String"))           '表示用期間
            PO_dt.Columns.Add("Nissu", Type.GetType("System.String"))           '表示用請求日数

            PO_dt.Columns.Add("Sur", Type.GetType("System.Decimal"))            '12　数量
            PO_dt.Columns.Add("Tanka", Type.GetType("System.Decimal"))          '13　単価
            PO_dt.Columns.Add("UriKin", Type.GetType("System.Decimal"))         '14　売上金額
            PO_dt.Columns.Add("Tanka_Kihon", Type.GetType("System.Decimal"))          '13' 基本料単価
            PO_dt.Columns.Add("UriKin_Kihon", Type.GetType("System.Decimal"))         '14' 基本料売上金額
            PO_dt.Columns.Add("DenkuNm", Type.GetType("System.String"))         '伝票区分
            PO_dt.Columns.Add("Kazei", Type.GetType("System.String"))           '課税
            PO_dt.Columns.Add("Zeirit", Type.GetType("System.Int32"))           '税率
            PO_dt.Columns.Add("Bikou", Type.GetType("System.String"))           '備考
            PO_dt.Columns.Add("JyuNo", Type.GetType("System.String"))           '受注No
            PO_dt.Columns.Add("DenNo", Type.GetType("System.String"))           '売上伝票番号
            PO_dt.Columns.Add("KensyuNo", Type.GetType("System.String"))        '2018/05/10 検収伝票番号列追加 
            PO_dt.Columns.Add("HinSyuBnr", Type.GetType("System.Int32"))        '品種分類

            Dim WW_Kamoku As String = ""

            ' Sorting by codes and then names makes equal keys adjacent, which the next loop needs
            ' in order to collapse them into one list entry.
            Dim WW_SeqskData As System.Data.DataRow() = m_dsFK26_Seqsyo.Tables("SeqUriage").Select("", "TOKSK_CD ASC, GENBA_CD ASC, TOKSK_MST_NM12 ASC, GENBA_MST_NM12 ASC")
            '得意先・現場ごとに抽出する
            Dim lstTokuisaki As List(Of String) = New List(Of String) From {}
            '+----------------------------+
            '|得意先コード % 現場コード|
            '+----------------------------+
            Dim TokskGenbaKey As String = ""
            ' Collects distinct keys in sort order: consecutive rows with the same codes and names
            ' give one entry, so rows A/1, A/1, A/2 give two entries. Fields are joined with "%"
            ' and split again below, giving customer code at index 0, site code at 1, customer
            ' name at 2 and site name at 3.
            For WW_i As Integer = 0 To WW_SeqskData.Length - 1
                Dim WW_TokskGenba As String = CStr(WW_SeqskData(WW_i)("TOKSK_CD")).Trim + "%" + CStr(WW_SeqskData(WW_i)("GENBA_CD")).Trim + "%" + CStr(WW_SeqskData(WW_i)("TOKSK_MST_NM12")).Trim + "%" + CStr(WW_SeqskData(WW_i)("GENBA_MST_NM12")).Trim     '得意先コード+現場コードをキーとした文字列
                If TokskGenbaKey <> WW_TokskGenba Then
                    TokskGenbaKey = WW_TokskGenba
                    lstTokuisaki.Add(TokskGenbaKey)
                End If
            Next
            ' Holds the previous key's customer and site codes. Break checks start only from the
            ' second key, so the initial empty values are never compared.
            Dim WW_TokskGenba_Before As String() = {"", ""}  '1つ前の得意先コード配列
            For I As Integer = 0 To lstTokuisaki.Count - 1
                Dim WW_TokskGenba As String() = lstTokuisaki(I).Split("%"c)          '得意先コード、現場コード

                If I <> 0 Then
                    ' Site totals are written before customer totals, so a customer change emits
                    ' site total, blank row, then customer total. With keys A/1, A/2, B/1: at A/2
                    ' only the A/1 site total is written. At B/1 the A/2 site total and the A
                    ' customer total are written. The B/1 site total and B customer total come
                    ' after the loop.
                    If WW_TokskGenba_Before(0).Trim <> WW_TokskGenba(0).Trim OrElse
                        WW_TokskGenba_Before(1).Trim <> WW_TokskGenba(1).Trim Then  '現場がかわるときのみ（2：現場変わりの時ブレイク）
                        '--------------------------------------------------
                        '明細用営業所小計（現場）【営業所名   合計】
                        '--------------------------------------------------
                        WW_dr = MakeNewHyojiRow(PO_dt)
                        WW_dr("Hinmei") = "【" & WW_totalGokei.genbaNm & " 合計】"
                        WW_dr("TitleKbn") = 1
                        WW_dr("UriKin") = WW_totalGokei.genbaZeioff
                        If WW_totalGokei.genbaZei <> 0 Then
                            WW_dr("Bikou") = "(消費税　" & WW_totalGokei.genbaZei.ToString("#,##0") & ")"
                        End If
                        PO_dt.Rows.Add(WW_dr)

                        '--------------------------------------------------
                        '明細用空白行
                        '--------------------------------------------------
                        WW_dr = MakeNewHyojiRow(PO_dt)
                        PO_dt.Rows.Add(WW_dr)

                        '金額クリア
                        WW_totalGokei.genbaZeioff = 0
                        WW_totalGokei.genbaZei = 0

                    End If

                    If WW_TokskGenba_Before(0).Trim <> WW_TokskGenba(0).Trim Then  '得意先がかわるときのみ（1：得意先の変わり時ブレイク）
                        '--------------------------------------------------
                        '明細用営業所小計（得意先）【営業所名   合計】
                        '--------------------------------------------------
                        WW_dr = MakeNewHyojiRow(PO_dt)
                        ' Initialize after this row also clears the names, which the lines below
                        ' set again from the current key.
                        WW_dr("Hinmei") = "【" & WW_totalGokei.tokskNm & " 合計】"
                        WW_dr("TitleKbn") = 1
                        WW_dr("UriKin") = WW_totalGokei.tokskZeioff
                        If WW_totalGokei.tokskZei <> 0 Then
                            WW_dr("Bikou") = "(消費税　" & WW_totalGokei.tokskZei.ToString("#,##0") & ")"
                        End If
                        PO_dt.Rows.Add(WW_dr)

                        '金額クリア
                        WW_totalGokei.Initialize()

                    End If

                End If

                ' Names are taken from the current key, so the total rows written at the next
                ' break carry the names of the key that just finished.
                WW_totalGokei.tokskNm = WW_TokskGenba(2)    '見出し名【得意先名   合計】
                WW_totalGokei.genbaNm = WW_TokskGenba(3)    '見出し名【得意先名　>　現場名   合計】

                ' A site heading is written for the first key and whenever either code changes.
                If I = 0 OrElse (WW_TokskGenba_Before(0).Trim <> WW_TokskGenba(0).Trim OrElse
                                WW_TokskGenba_Before(1).Trim <> WW_TokskGenba(1).Trim) Then
                    '--------------------------------------------------
                    '明細用見出し（現場）【得意先　>　　現場名】
                    '--------------------------------------------------
                    Dim resultLst As System.Data.DataRow() = m_dsFK26_Seqsyo.Tables("IdleKikan").Select("TOKSK_CD = '" & WW_TokskGenba(0) &
                                                                                                     "' AND GENBA_CD = '" & WW_TokskGenba(1) &
                                                                                                     "' AND IDLE_ON_FL = 1 ",
                                                                                                     "IDLE_KIKAN_FROM ASC ")
                    ' Idle periods for this site with IDLE_ON_FL = 1 are joined in start order.
                    ' Two periods become "遊休期間：from1～to1,from2～to2" appended to the site heading;
                    ' with none, the heading is just the site name in brackets.
                    WW_Kamoku = ""
                    For iTemp As Integer = 0 To resultLst.Length - 1
                        If WW_Kamoku.Trim <> "" Then WW_Kamoku += ","
                        WW_Kamoku += Com06.ToYMDFormat(CStr(resultLst(iTemp)("IDLE_KIKAN_FROM")).Trim, Com06.FORMAT_DATE_TYPE.SLASH_MD) + "～" +
                                        Com06.ToYMDFormat(CStr(resultLst(iTemp)("IDLE_KIKAN_TO")).Trim, Com06.FORMAT_DATE_TYPE.SLASH_MD)
                    Next

                    If WW_Kamoku.Trim <> "" Then WW_Kamoku = "遊休期間：" + WW_Kamoku

                    WW_dr = MakeNewHyojiRow(PO_dt)
                    WW_dr("Hinmei") = "【" & WW_totalGokei.genbaNm & "】" + WW_Kamoku
                    WW_dr("TitleKbn") = 1
                    PO_dt.Rows.Add(WW_dr)

                End If

                ' Lease amounts restart for every key, so the lease total row covers only this
                ' key's rows.
                WW_totalGokei.zeioffLease = 0
                WW_totalGokei.zeioffLease_Kihon = 0

                '--------------------------------------------------
                '明細用見出し（リース）【リース】
                '--------------------------------------------------
                Dim WW_LeaseData As System.Data.DataRow() = m_dsFK26_Seqsyo.Tables("SeqUriage").Select("TOKSK_CD = '" & WW_TokskGenba(0) &
                                                                                                        "' AND GENBA_CD = '" & WW_TokskGenba(1) &
                                                                                                        "' AND URI_KBN = 0",
                                                                                                        "HIN_SUM_KEY ASC,  SORT_YMD ASC, DATA_NO ASC, MEI_SEQ ASC, GYO_SYU_FL ASC")

                ' The item list is rebuilt for this site's lease rows. A negative result from
                ' MakeHinKasiList abandons the whole build with its message.
                WW_LstHinSumKey.Clear()
                If MakeHinKasiList(WW_LeaseData, WW_LstHinSumKey, WW_MsgBuf) < 0 Then
                    Exit Try
                End If

                '● 見出し(リース)
                WW_dr = MakeNewHyojiRow(PO_dt)
                ' Section headings and totals are written even when a section has no rows, so
                ' every site shows all three sections.
                WW_dr("Hinmei") = "【リース】"
                WW_dr("TitleKbn") = 1
                PO_dt.Rows.Add(WW_dr)

                For WW_K As Integer = 0 To WW_LeaseData.Length - 1
                    Dim WW_hinKasiInfo As typFk26HinKasiInfo = New typFk26HinKasiInfo
                    WW_hinKasiInfo.Initialize()
                    ' Item info is looked up only for the first row of each HIN_SUM_KEY run; the
                    ' rows are sorted by that key first. Later rows of the same run pass the value
                    ' produced by Initialize instead. List.Find returns the type's default value
                    ' when no entry matches.
                    If WW_K = 0 OrElse CStr(WW_LeaseData(WW_K - 1)("HIN_SUM_KEY")).Trim <> CStr(WW_LeaseData(WW_K)("HIN_SUM_KEY")).Trim Then
                        Dim WW_HinSumKey As String = CStr(WW_LeaseData(WW_K)("HIN_SUM_KEY")).Trim
                        WW_hinKasiInfo = WW_LstHinSumKey.Find(Function(x) x.HinSumKey = WW_HinSumKey)
                    End If

                    '明細行追加（次明細行が基本料行の場合）
                    If WW_K < WW_LeaseData.Length - 1 AndAlso CInt(WW_LeaseData(WW_K + 1)("GYO_SYU_FL")) = 1 Then
                        MakeHyojiDataRow(WW_LeaseData(WW_K), WW_LeaseData(WW_K + 1), PO_dt, WW_totalGokei, WW_hinKasiInfo)
                        ' VB honours a change to the For variable, so together with Next this
                        ' skips the base-fee row already consumed.
                        WW_K += 1

                    Else
                        '次明細行が子行でない場合
                        MakeHyojiDataRow(WW_LeaseData(WW_K), Nothing, PO_dt, WW_totalGokei, WW_hinKasiInfo)
                    End If
                Next

                '小計行追加
                WW_dr = MakeNewHyojiRow(PO_dt)
                ' The lease total carries both the lease amount and the base-fee amount. ShowData
                ' shows the base-fee amount only on this total row.
                WW_dr("Hinmei") = "【リース合計】"
                WW_dr("TitleKbn") = 1
                WW_dr("UriKin") = WW_totalGokei.zeioffLease
                WW_dr("UriKin_Kihon") = WW_totalGokei.zeioffLease_Kihon
                PO_dt.Rows.Add(WW_dr)

                '明細用空白行
                WW_dr = MakeNewHyojiRow(PO_dt)
                PO_dt.Rows.Add(WW_dr)


                WW_totalGokei.zeioffHanbai = 0
                '--------------------------------------------------
                '明細用見出し（販売）【販売】
                '--------------------------------------------------
                Dim WW_HanbaiData As System.Data.DataRow() = m_dsFK26_Seqsyo.Tables("SeqUriage").Select("TOKSK_CD = '" & WW_TokskGenba(0) &
                                                                                                            "' AND GENBA_CD = '" & WW_TokskGenba(1) &
                                                                                                            "' AND URI_KBN = 1",
                                                                                                            "SORT_YMD ASC, DATA_NO ASC, LINE_NO ASC")
                'ブレイクキー　売上日、伝票番号、行番号（日付順）
                '● 見出し(販売)
                WW_dr = MakeNewHyojiRow(PO_dt)
                WW_dr("Hinmei") = "【販売】"
                WW_dr("TitleKbn") = 1
                PO_dt.Rows.Add(WW_dr)

                ' Sales and maintenance rows are passed singly with no base-fee row and no item
                ' info. MakeHyojiDataRow adds them to the customer and site totals and to their
                ' own section total.
                For WW_K As Integer = 0 To WW_HanbaiData.Length - 1

                    '明細行追加
                    MakeHyojiDataRow(WW_HanbaiData(WW_K), Nothing, PO_dt, WW_totalGokei, Nothing)

                Next

                '小計行追加
                WW_dr = MakeNewHyojiRow(PO_dt)
                WW_dr("Hinmei") = "【販売合計】"
                WW_dr("TitleKbn") = 1
                WW_dr("UriKin") = WW_totalGokei.zeioffHanbai
                PO_dt.Rows.Add(WW_dr)

                '明細用空白行
                WW_dr = MakeNewHyojiRow(PO_dt)
                PO_dt.Rows.Add(WW_dr)

                WW_totalGokei.zeioffSeibi = 0
                '--------------------------------------------------
                '明細用見出し（整備）【整備】
                '--------------------------------------------------
                Dim WW_SeibiData As System.Data.DataRow() = m_dsFK26_Seqsyo.Tables("SeqUriage").Select("TOKSK_CD = '" & WW_TokskGenba(0) &
                                                                                                          "' AND GENBA_CD = '" & WW_TokskGenba(1) &
                                                                                                          "' AND URI_KBN = 2",
                                                                                                          "SORT_YMD ASC, DATA_NO ASC, LINE_NO ASC")
                '● 見出し(整備)
                WW_dr = MakeNewHyojiRow(PO_dt)
                WW_dr("Hinmei") = "【整備】"
                WW_dr("TitleKbn") = 1
                PO_dt.Rows.Add(WW_dr)
                For WW_K As Integer = 0 To WW_SeibiData.Length - 1

                    '明細行追加
                    MakeHyojiDataRow(WW_SeibiData(WW_K), Nothing, PO_dt, WW_totalGokei, Nothing)

                Next

                '小計行追加
                WW_dr = MakeNewHyojiRow(PO_dt)
                WW_dr("Hinmei") = "【整備合計】"
                WW_dr("TitleKbn") = 1
                WW_dr("UriKin") = WW_totalGokei.zeioffSeibi
                PO_dt.Rows.Add(WW_dr)

                '明細用空白行
                WW_dr = MakeNewHyojiRow(PO_dt)
                PO_dt.Rows.Add(WW_dr)

                ' Remembered after all three sections so the next key's break checks compare
                ' against this key's codes.
                WW_TokskGenba_Before(0) = WW_TokskGenba(0)
                WW_TokskGenba_Before(1) = WW_TokskGenba(1)

            Next

            '--------------------------------------------------
            '明細用営業所小計（現場）【営業所名   合計】
            '--------------------------------------------------
            WW_dr = MakeNewHyojiRow(PO_dt)
            ' The final site and customer totals are written unconditionally to close the last
            ' key. With no SeqUriage rows they still appear, with zero amounts.
            WW_dr("Hinmei") = "【" & WW_totalGokei.genbaNm & " 合計】"
            WW_dr("TitleKbn") = 1
            WW_dr("UriKin") = WW_totalGokei.genbaZeioff
            If WW_totalGokei.genbaZei <> 0 Then
                WW_dr("Bikou") = "(消費税　" & WW_totalGokei.genbaZei.ToString("#,##0") & ")"
            End If
            PO_dt.Rows.Add(WW_dr)

            '--------------------------------------------------
            '明細用営業所小計（得意先）【営業所名   合計】
            '--------------------------------------------------
            WW_dr = MakeNewHyojiRow(PO_dt)
            WW_dr("Hinmei") = "【" & WW_totalGokei.tokskNm & " 合計】"
            WW_dr("TitleKbn") = 1
            WW_dr("UriKin") = WW_totalGokei.tokskZeioff
            If WW_totalGokei.tokskZei <> 0 Then
                WW_dr("Bikou") = "(消費税　" & WW_totalGokei.tokskZei.ToString("#,##0") & ")"
            End If
            PO_dt.Rows.Add(WW_dr)


            WW_Ret = C_ERR_NONE

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return WW_Ret
    End Function

    ''' <summary>
    ''' 画面に表示するデータを作成する
    ''' </summary>
    ''' <param name="PI_dr"></param>
    ''' <param name="PI_drKihon">基本料行</param>
    ''' <param name="PO_dt"></param>
    ''' <param name="PO_gokei"></param>
    ''' <param name="PI_HinKasiInfo"></param>
    ''' <remarks></remarks>
    Private Function MakeHyojiDataRow(ByRef PI_dr As DataRow, ByRef PI_drKihon As DataRow,
                                      ByRef PO_dt As DataTable, ByRef PO_gokei As typGokei,
                                      Optional PI_HinKasiInfo As typFk26HinKasiInfo = Nothing) As Integer

        ' Builds one display row from a SeqUriage row, plus an optional base-fee row for lease,
        ' and adds its amounts to PO_gokei. PO_gokei is ByRef, so the caller's running totals
        ' change. Lease rows with DougetuIkkatuHenk = 1 are skipped entirely: no row, no totals,
        ' and a result of 0. On failure it returns C_ERR_MINUS and adds nothing to PO_dt.
        Dim WW_MsgBuf As String = ""
        Dim WW_Ret As Integer = C_ERR_MINUS
        Dim WW_dr As DataRow
        Dim WW_TankaKihon As Decimal = 0
        Dim WW_UriKinKihon As Decimal = 0
        Dim WW_IkkatuKihonZei As Decimal = 0

        Try
            '行作成
            WW_dr = MakeNewHyojiRow(PO_dt)

            ' Without a base-fee row, the base unit price, amount and tax stay 0, so the sums
            ' below add nothing extra.
            If PI_drKihon IsNot Nothing Then
                WW_TankaKihon = CDec(PI_drKihon("TANKA"))
                WW_UriKinKihon = CDec(PI_drKihon("KIN"))
                WW_IkkatuKihonZei = CDec(PI_drKihon("IKKATUZEI"))
            End If

            ' Every row built here gets routing code "5", which spd1_CellDoubleClick uses to
            ' choose the sales entry program.
            WW_dr("DenBnrCd") = "5"
            WW_dr("DataNo") = CInt(PI_dr("DATA_NO"))
            WW_dr("UriKbn") = CInt(PI_dr("URI_KBN"))
            ' SORT_YMD is stored unformatted; ShowData formats it with Com06_DayFmt.
            WW_dr("Ymd") = CStr(PI_dr("SORT_YMD"))

            Select Case CInt(PI_dr("URI_KBN"))
                Case enmFk26UriKbn.Lease

                    If CInt(PI_dr("DougetuIkkatuHenk")) = 1 Then  '同一月内一括返却の場合次の明細が一括返却の対象である
                        Return 0                                         '同一月内一括返却の場合は行を作らない
                    End If

                    '一覧表重複出力対応 PI_HinKasiInfo.HinNmがnullの場合更新しないこと
                    If PI_HinKasiInfo.HinNm IsNot Nothing Then
                        ' When HinNm is Nothing, the name and quantity columns keep the blanks
                        ' from MakeNewHyojiRow. ShowData still treats the row as detail when
                        ' DEN_NO is non-blank.
                        WW_dr("Hinmei") = PI_HinKasiInfo.HinNm
                        WW_dr("zenZanSur") = PI_HinKasiInfo.zenZanSur
                        WW_dr("kasiSur") = PI_HinKasiInfo.kasiSur
                        WW_dr("henkSur") = PI_HinKasiInfo.henkSur
                        WW_dr("konZanSur") = PI_HinKasiInfo.konZanSur
                    End If

                    ' For item classes 101 and 102, GetData_HenkyakuZumi decides returned or not;
                    ' if that call fails, the row is abandoned before any total changes. Other
                    ' classes treat a non-blank HENK_YMD as returned. In both paths, a row that is
                    ' not returned shows shipped when KEIZOKU_FL is 0 and continued otherwise.
                    If CInt(PI_dr("HIN_SYU_BNR")) = 101 Or CInt(PI_dr("HIN_SYU_BNR")) = 102 Then

                        Dim WW_HenkyakuZumi As Boolean = False
                        If GetData_HenkyakuZumi(PI_dr, WW_HenkyakuZumi, WW_MsgBuf) < 0 Then
                            Exit Try
                        End If

                        '返却済の場合
                        If WW_HenkyakuZumi Then
                            WW_dr("Keizoku_Henk") = "返却"

                            '返却以外の場合
                        Else
                            If CInt(PI_dr("KEIZOKU_FL")) = 0 Then
                                WW_dr("Keizoku_Henk") = "出荷"
                            Else
                                WW_dr("Keizoku_Henk") = "継続"
                            End If
                        End If
                    ElseIf CStr(PI_dr("HENK_YMD")).Trim <> "" Then
                        '総額変更行などで返却日がセットされている場合、返却として表示する  （見積りの場合は返却年月日が入っており、選択データの契約品名もかわらないせいで選択される）
                        WW_dr("Keizoku_Henk") = "返却"
                    Else
                        If CInt(PI_dr("KEIZOKU_FL")) = 0 Then
                            WW_dr("Keizoku_Henk") = "出荷"
                        Else
                            WW_dr("Keizoku_Henk") = "継続"
                        End If
                    End If

                    WW_dr("HinSyuRm") = CStr(PI_dr("HIN_SYU_RM"))

                    Dim WW_blnHosyo As Boolean = False
                    ' Only HOSYO_SEIQ_FL = 0 can mark the period as within warranty. It does so
                    ' only when HOSYO_TEKIYOU_NISSU is non-zero and both KIKAN_FROM and KIKAN_TO
                    ' are blank. Otherwise the period is shown as from～to in slash month/day form.
                    Select Case CInt(PI_dr("HOSYO_SEIQ_FL"))
                        Case 0
                            '適用日数があり、期間が未設定の場合は保証期間内とする
                            If CDec(PI_dr("HOSYO_TEKIYOU_NISSU")) <> 0 AndAlso Trim(PI_dr("KIKAN_FROM").ToString) = "" AndAlso Trim(PI_dr("KIKAN_TO").ToString) = "" Then
                                WW_blnHosyo = True
                            End If

                        Case Else

                    End Select

                    If WW_blnHosyo = True Then
                        WW_dr("Kikan") = "保証期間内"
                    Else
                        WW_dr("Kikan") = Com06.ToYMDFormat(PI_dr("KIKAN_FROM").ToString, Com06.FORMAT_DATE_TYPE.SLASH_MD) & "～" & Com06.ToYMDFormat(PI_dr("KIKAN_TO").ToString, Com06.FORMAT_DATE_TYPE.SLASH_MD)
                    End If

                    ' Rent_Ikkatu shows NISSU unless it is 0, and Rent_TukigimeOnly leaves the
                    ' column blank. Other classes show TUKISU months when positive; otherwise they
                    ' show the day count, with the warranty prefix only when the full warranty
                    ' days were billed. With Syu, HAIT_YMD set, NISSU 10 and HOSYO_NISSU 10, the
                    ' result is "保証 10"; with NISSU 7 it is "7". Nyu tests HENK_YMD instead. Nissu
                    ' is a String column, so integers are stored as text.
                    Select Case CInt(PI_dr("HIN_SYU_BNR"))
                        Case FKDef.genmHinSyuBnr.Rent_Ikkatu
                            If CInt(PI_dr("NISSU")) <> 0 Then
                                WW_dr("Nissu") = CInt(PI_dr("NISSU"))
                            End If

                        Case FKDef.genmHinSyuBnr.Rent_TukigimeOnly

                        Case Else
                            If CDec(PI_dr("TUKISU")) > 0 Then
                                WW_dr("Nissu") = CStr(PI_dr("TUKISU")) & "ヶ月"
                            Else
                                Select Case CInt(PI_dr("HOSYO_SEIQ_FL"))
                                    Case FKDef.genmHosyoSeqFl.Syu
                                        If CStr(PI_dr("HAIT_YMD")).Trim <> "" AndAlso CDec(PI_dr("NISSU")) = CDec(PI_dr("HOSYO_NISSU")) Then '適用日数と請求日数が同じなら(全期間であれば保証表記をする)
                                            WW_dr("Nissu") = "保証 " & CStr(PI_dr("NISSU"))                     '一括でない場合は保証表記をつける
                                        Else
                                            WW_dr("Nissu") = CStr(PI_dr("NISSU"))
                                        End If
                                    Case FKDef.genmHosyoSeqFl.Nyu
                                        If CStr(PI_dr("HENK_YMD")).Trim <> "" AndAlso CDec(PI_dr("NISSU")) = CDec(PI_dr("HOSYO_NISSU")) Then '適用日数と請求日数が同じなら(全期間であれば保証表記をする)
                                            WW_dr("Nissu") = "保証 " & CStr(PI_dr("NISSU"))                     '一括でない場合は保証表記をつける
                                        Else
                                            WW_dr("Nissu") = CStr(PI_dr("NISSU"))
                                        End If
                                    Case Else
                                        WW_dr("Nissu") = CInt(PI_dr("NISSU"))
                                End Select
                            End If
                    End Select

                    '2013/8/16 課税対応 Upd Str -------------------------------------------
                    WW_dr("Sur") = CDec(PI_dr("SUR"))
                    WW_dr("Tanka") = CDec(PI_dr("TANKA"))
                    WW_dr("UriKin") = CDec(PI_dr("KIN"))

                    ' Base-fee price and amount go into their own columns; ShowData displays them
                    ' only on lease rows.
                    WW_dr("Tanka_Kihon") = WW_TankaKihon
                    WW_dr("UriKin_Kihon") = WW_UriKinKihon
                    '2013/8/16 課税対応 Upd End -------------------------------------------

                    PO_gokei.tokskZeioff += (CDec(PI_dr("KIN")) + WW_UriKinKihon)
                    PO_gokei.genbaZeioff += (CDec(PI_dr("KIN")) + WW_UriKinKihon)

                    ' Customer and site totals above take the lease amount plus its base fee,
                    ' while the lease and base-fee totals keep the two apart. For example, KIN
                    ' 10,000 with a base-fee KIN of 2,000 adds 12,000 to the customer and site
                    ' totals, 10,000 to the lease total and 2,000 to the base-fee total.
                    PO_gokei.zeioffLease += CDec(PI_dr("KIN"))
                    PO_gokei.zeioffLease_Kihon += WW_UriKinKihon

                    ' Tax totals grow only when TAX_PROC_FL is 4, and for lease they include the
                    ' base-fee row's IKKATUZEI. Rows with any other value add nothing to the tax
                    ' shown on the site and customer totals.
                    If CInt(PI_dr("TAX_PROC_FL")) = 4 Then
                        PO_gokei.tokskZei += (CDec(PI_dr("IKKATUZEI")) + WW_IkkatuKihonZei)
                        PO_gokei.genbaZei += (CDec(PI_dr("IKKATUZEI")) + WW_IkkatuKihonZei)
                    End If

                ' Maintenance rows join the item name, the inspection item name and the inspection
                ' specification with spaces, and add to the maintenance total.
                Case enmFk26UriKbn.Seibi
                    '整備の品名に検収品名を追加する
                    WW_dr("Hinmei") = CStr(PI_dr("HIN_NM1")) & " " &
                                        CStr(PI_dr("Kensyu_HIN_NM")) & " " &
                                        CStr(PI_dr("Kensyu_KIKAKU"))        '品名
                    WW_dr("Sur") = CDec(PI_dr("SUR"))
                    WW_dr("Tanka") = CDec(PI_dr("TANKA"))
                    WW_dr("UriKin") = CDec(PI_dr("KIN"))
                    WW_dr("HinSyuRm") = CStr(PI_dr("HIN_SYU_RM"))
                    PO_gokei.tokskZeioff += CDec(PI_dr("KIN"))
                    PO_gokei.genbaZeioff += CDec(PI_dr("KIN"))

                    PO_gokei.zeioffSeibi += CDec(PI_dr("KIN"))

                    If CInt(PI_dr("TAX_PROC_FL")) = 4 Then
                        PO_gokei.tokskZei += CDec(PI_dr("IKKATUZEI"))
                        PO_gokei.genbaZei += CDec(PI_dr("IKKATUZEI"))
                    End If

                ' Every category other than lease and maintenance lands here, including the
                ' URI_KBN 1 rows that MakeUriDtMeisai selects for the sales section.
                Case Else                                       '販売
                    WW_dr("Hinmei") = CStr(PI_dr("HIN_NM1")) & " " &
                                      CStr(PI_dr("KIKAKU"))         '品名
                    WW_dr("Sur") = CDec(PI_dr("SUR"))
                    WW_dr("Tanka") = CDec(PI_dr("TANKA"))
                    WW_dr("UriKin") = CDec(PI_dr("KIN"))
                    WW_dr("HinSyuRm") = CStr(PI_dr("HIN_SYU_RM"))
                    PO_gokei.tokskZeioff += CDec(PI_dr("KIN"))
                    PO_gokei.genbaZeioff += CDec(PI_dr("KIN"))

                    PO_gokei.zeioffHanbai += CDec(PI_dr("KIN"))

                    If CInt(PI_dr("TAX_PROC_FL")) = 4 Then
                        PO_gokei.tokskZei += CDec(PI_dr("IKKATUZEI"))
                        PO_gokei.genbaZei += CDec(PI_dr("IKKATUZEI"))
                    End If

            End Select

            ' These columns are copied for every category. CStr and CInt throw on DBNull, so a
            ' null in any of them abandons the row through the Catch block after the totals were
            ' already added.
            WW_dr("DenkuNm") = CStr(PI_dr("DENKU_RM"))

            WW_dr("Kazei") = CStr(PI_dr("KAZEI_RM"))
            WW_dr("Zeirit") = CInt(PI_dr("ZEIRIT"))
            WW_dr("Bikou") = CStr(PI_dr("BIKOU"))

            WW_dr("JyuNo") = CStr(PI_dr("JYU_NO"))
            WW_dr("DenNo") = CStr(PI_dr("DEN_NO"))
            WW_dr("KensyuNo") = CStr(PI_dr("KENSYU_NO"))

            WW_dr("HinSyuBnr") = CInt(PI_dr("HIN_SYU_BNR"))

            PO_dt.Rows.Add(WW_dr)

            WW_Ret = C_ERR_NONE

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return WW_Ret
    End Function


    ''' <summary>
    ''' 新規行を作成する
    ''' </summary>
    ''' <param name="PO_dt"></param>
    ''' <remarks></remarks>
    Private Function MakeNewHyojiRow(ByRef PO_dt As DataTable) As DataRow

        ' Creates a row with the table's schema, setting every String column to "" and every
        ' Decimal or Int32 column to 0, so later CStr and CDec reads never meet DBNull. The row is
        ' not added to the table; callers add it after filling it. On an exception it shows the
        ' message and returns Nothing.
        Dim WW_MsgBuf As String = ""
        Dim WW_NewRow As DataRow = Nothing

        Try

            '行作成
            Dim WW_dr As DataRow = PO_dt.NewRow
            Dim WW_ColIdx As Integer
            ' Columns of any other type would stay DBNull; the display table defines only String,
            ' Int32 and Decimal columns.
            For WW_ColIdx = 0 To PO_dt.Columns.Count - 1
                Select Case PO_dt.Columns(WW_ColIdx).DataType.Name
                    Case "String"
                        WW_dr(WW_ColIdx) = ""
                    Case "Decimal", "Int32"
                        WW_dr(WW_ColIdx) = 0
                End Select
            Next

            WW_NewRow = WW_dr

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return WW_NewRow
    End Function
    ''' <summary>
    ''' スプレッドダブルクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub spd1_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spd1.CellDoubleClick

        ' Opens the entry program for the clicked row's sales number after checks for permission,
        ' an already-open screen and a run elsewhere, then waits for the program to register. The
        ' form is disabled with a wait cursor meanwhile. Every Exit Sub still runs Finally, which
        ' re-enables the form and shows any message.
        Dim WW_MsgBuf As String = ""

        Dim WW_ErrCode As Integer = 0
        Dim WW_RetWndHandle As IntPtr
        Dim WW_PID As Integer

        Dim WW_Args As String            '起動時引数
        Dim WW_DataNo As String          '売上番号
        Dim WW_PgId As String
        Dim WW_PgNm As String
        Dim WW_DenbnrCd As String
        Dim WW_DenbnrNm As String
        Dim WW_PgExeName As String

        Try
            ' Header clicks leave at once; Finally still runs, so Enabled and the cursor are
            ' simply set back.
            If e.ColumnHeader Then Exit Sub
            Me.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Rows whose hidden routing code is "5" open the sales program; all rows from
            ' MakeHyojiDataRow carry that code. Any other value, including the blank code on
            ' heading rows, selects the deposit program.
            If Trim(spd1_Sheet1.Cells(e.Row, CInt(enmCol.DenBnrCd)).Text) = "5" Then
                WW_DenbnrCd = "D11"
                WW_DenbnrNm = "売上"
                WW_PgExeName = "FkHb_D11.exe"
            Else
                WW_DenbnrCd = "D71"
                WW_DenbnrNm = "入金"
                WW_PgExeName = "FkHb_D71.exe"
            End If

            '権限チェック
            WW_ErrCode = FK01_GetKengen(WW_DenbnrCd, gstrInpMan, WW_PID, WW_MsgBuf)
            ' A non-zero result from FK01_GetKengen ends the handler, and the message box appears
            ' only if that call filled the buffer.
            If WW_ErrCode <> C_ERR_NONE Then
                Exit Sub
            End If

            '起動するプログラムの大本パスを取得
            Dim WW_KidoolFilePath As String = ""                 '起動PGのﾌｧｲﾙ名
            Call Com05.Com05_PathBuild(gstrExeDirNm, WW_PgExeName, WW_KidoolFilePath)

            '編集・照会権限が無ければダブルクリックしても何もしない
            If Not (FK01.FK01_Kengen_CanEdit(WW_PID) Or FK01.FK01_Kengen_CanSyokai(WW_PID)) Then
                Exit Sub
            End If

            ' Heading, total and spacer rows have no DataNo text, so double-clicking them stops
            ' here without launching anything.
            WW_DataNo = Trim(spd1_Sheet1.Cells(e.Row, enmCol.DataNo).Text)
            If WW_DataNo = "" Then
                Exit Sub
            End If

            ' Arguments are joined with single spaces in this order: company code, input user,
            ' terminal, terminal name, "0", "即時修正" and the sales number.
            WW_Args = gstrKaiCd & " " _
               & gstrInpMan & " " _
               & gstrTanmatu & " " _
               & gstrTanmatuName & " " _
               & "0" & " " _
               & "即時修正" & " " _
               & WW_DataNo

            '起動中チェック
            WW_ErrCode = FK01_FncCheckHyojiPG(WW_DenbnrCd, WW_RetWndHandle, WW_MsgBuf)
            ' A result of 15 from FK01_FncCheckHyojiPG shows the request to close the open entry
            ' screen first. A negative result stops with whatever message that call set.
            If WW_ErrCode < 0 Then
                Exit Sub
            ElseIf WW_ErrCode = 15 Then
                MessageBox.Show(WW_DenbnrNm + "入力画面は表示中です。先に" + WW_DenbnrNm + "入力画面を閉じてください", "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            WW_PgId = ""
            WW_PgNm = ""
            WW_ErrCode = FK01_FncEntry_PGID(WW_DenbnrCd, WW_PgId, WW_PgNm, WW_MsgBuf,
                                            False)
            ' A positive result replaces the message with one naming the program that blocks the
            ' start. A negative result keeps the message set by FK01_FncEntry_PGID.
            If WW_ErrCode <> C_ERR_NONE Then
                If WW_ErrCode > 0 Then
                    WW_MsgBuf = "他の端末で 『" + WW_PgNm + "』 が起動されているため、" & vbCrLf _
                                + "この端末で 『" + WW_DenbnrNm + "入力』 を起動することはできません。"
                End If
                Exit Sub
            End If

            Dim WW_Proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(WW_KidoolFilePath, WW_Args)
            ' Process.Start returns Nothing when no new process was started. The handle is
            ' released at once because the form waits for the program's registration, not for the
            ' process.
            If WW_Proc Is Nothing Then
                WW_MsgBuf = "プログラムの起動に失敗しました。" & vbCrLf & WW_MsgBuf
                Exit Sub
            End If
            WW_Proc.Dispose()

            Dim WW_Cnt As Integer = 0
            ' Polls every 100 ms. C_ERR_NONE ends the wait. A result of 15 retries until the 51st
            ' such result, about 5 seconds, and then stops silently. Any other result returns with
            ' the buffer cleared, because ReadPgHandle has already shown its message. The UI
            ' thread sleeps during the wait.
            Do
                System.Threading.Thread.Sleep(100)
                WW_ErrCode = ReadPgHandle(WW_DenbnrCd, WW_MsgBuf)
                Select Case WW_ErrCode
                    Case C_ERR_NONE
                        Exit Do

                    Case 15
                        WW_Cnt = WW_Cnt + 1
                        If WW_Cnt > 50 Then
                            Exit Do
                        End If
                        Continue Do

                    Case Else
                        WW_MsgBuf = ""
                        Exit Sub

                End Select
            Loop


        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            WW_MsgBuf = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If WW_MsgBuf <> "" Then
                MessageBox.Show(WW_MsgBuf, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' プログラム多重起動防止
    ''' </summary>
    ''' <param name="PI_PgId"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadPgHandle(ByVal PI_PgId As String, ByRef PO_ErrMsg As String) As Integer

        ' Looks in C14_ACTIVE_PG for a non-zero window handle registered under this program id,
        ' terminal and company. Returns C_ERR_NONE when ExecuteAdapter succeeds, and 15 when it
        ' reports Com01Err.Inv. Returns C_ERR_MINUS with a message for a blank id, a negative
        ' result or an exception. Messages are shown here, so callers should not show them again.
        Dim WW_DS As DataSet = Nothing
        Dim WW_SQL As String
        Dim WW_Rtn As Com01Def.Com01Err

        'エラーコードのデフォルトは-255
        Dim WW_ErrCode As Integer = C_ERR_MINUS

        Try
            PO_ErrMsg = ""

            PI_PgId = Trim(PI_PgId)

            PO_ErrMsg = ""

            'プログラムIDが未入力の場合
            If PI_PgId = "" Then
                PO_ErrMsg = "プログラムIDが指定されていません。"
                Exit Try
            End If

            'プログラムID毎のウィンドウハンドルを取得するSQL文
            WW_SQL = ""
            WW_SQL += "SELECT HWND FROM C14_ACTIVE_PG "
            WW_SQL += " WHERE"
            WW_SQL += "   HWND <> 0 AND "
            ' Single quotes in each value are doubled before being placed inside the SQL literal.
            WW_SQL += "   PG_ID = '" & Replace(PI_PgId, "'", "''") & "' AND "
            WW_SQL += "   TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND "
            WW_SQL += "   KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' "

            '起動中のprogramidの情報を取得する

            WW_DS = New DataSet
            ' Only ExecuteAdapter's result code is used; the rows filled into WW_DS are never
            ' read.
            WW_Rtn = gcnnMain.ExecuteAdapter(WW_SQL, WW_DS, "")

            If WW_Rtn < 0 Then
                'データがないか取得に失敗した場合は、エラー終了
                PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
                Exit Try
            End If
            ' spd1_CellDoubleClick keeps polling on 15 and stops on any other non-zero result.
            If WW_Rtn = Com01Def.Com01Err.Inv Then
                WW_ErrCode = 15
                Exit Try
            End If
            WW_ErrCode = C_ERR_NONE

        Catch ex As Exception
            '呼び出し元のモジュール名
            Dim st As New StackTrace
            Dim sf As StackFrame = st.GetFrame(0)

            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "請求一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return WW_ErrCode

    End Function

End Class
