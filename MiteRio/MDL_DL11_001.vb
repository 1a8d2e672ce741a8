' Prints sales slips through a VBReport8 CellReport template, once for each of two document titles
' whose checkbox is on, either as a preview or straight to a printer. PrintJikko_DL11 drives each
' run: for a single order or sale number, SokudenSyori resets m_Joken, reads the saved settings
' and puts one header row into m_dtPrintOn, after which the template is located, printers are
' checked and GetData_Meisai loads the detail rows for those headers. For each document, PrintData
' walks m_dtPrintOn and PrintDenpyo lays out one slip at a time, using MakeNewPage for each page
' header and AddToTotalByZeirit for per-rate subtotals. The methods share state through module
' fields (m_Joken, m_ds and its tables, m_JokenSql, m_XlsxReport1, m_frmSyori, m_nowDocNm), so
' they only work when called in that order. Print settings round-trip through an INI section and
' the operation-info store by way of the Read/Write method pairs.
Imports System.Text

Module MDL_DL11_001

    ''' <summary>
    ''' Section name for every INI read and write in this module; ReadIni_DL11, WriteIni_DL11 and
    ''' CheckZenkaiPritner all pair it with gstrMyPgIniFullPath.
    ''' </summary>
    Private Const INI_SECTION As String = "FRM_DL11_001"

    '帳票種類
    Public Const C_DOCUMENT_TITLE_NOUHIN_SEI As String = "納品請求書（正）"
    Public Const C_DOCUMENT_TITLE_NOUHIN_HIKAE As String = "納品請求書（控）"
    ''' <summary>
    ''' Template sheet used for the original document; MakeNewPage selects it when m_nowDocNm equals
    ''' C_DOCUMENT_TITLE_NOUHIN_SEI, while the copy title uses a sheet of its own.
    ''' </summary>
    Private Const C_XLS_SHEET_NM As String = "納品請求書"
    ''' <summary>
    ''' Number of template rows, counted from row 1, that MakeNewPage repeats on every page through
    ''' Page.Repeat; both document titles use the same value.
    ''' </summary>
    Private Const C_DSN_PAGEROW As Integer = 53
    ''' <summary>
    ''' Detail lines per page. PrintDenpyo counts used lines in pageLinVal starting from 1 and
    ''' breaks the page when pageLinVal Mod 30 = 1, that is at 31, 61, 91 and so on, so each page
    ''' takes 30 lines.
    ''' </summary>
    Private Const C_DSN_MEISAI_CNT As Integer = 30

    ' Report objects:
    Public WithEvents m_XlsxReport1 As New AdvanceSoftware.VBReport8.CellReport

    'デザインファイル名（Xmlのテンプレートファイル名）
    Private m_ExcelTemplateNm As String

    '消費税ごとの集計テーブル
    Private m_TotalByZeirit As New List(Of typTotalByZeirit)

    ''' <summary>
    ''' Read by SubMakeJokenSql, PrintData, PrintDenpyo, MakeNewPage and the settings Read/Write
    ''' methods; SokudenSyori resets it at the start of every single-slip run.
    ''' </summary>
    Public m_Joken As New Joken '抽出条件。NEW時点の値で初期値となる

    '抽出条件SQL
    Public m_JokenSql As New StringBuilder

    '抽出条件格納Structure
    Public Structure Joken
        ''' <summary>
        ''' A nonzero SokudenJDataNo or SokudenDataNo switches SubMakeJokenSql to single-slip mode,
        ''' where only that number is filtered; SokudenJDataNo is tested first, so when both are set
        ''' SokudenDataNo has no effect.
        ''' </summary>
        Public SokudenJDataNo As Integer
        Public SokudenDataNo As Integer
        ''' <summary>
        ''' These criteria, and the internal-filter fields below, are turned into SQL only when both
        ''' Sokuden numbers are 0; an empty string means the condition is left out.
        ''' </summary>
        Public HaitYmdFr As String
        Public HaitYmdTo As String
        Public TokskCd As String
        Public GenbaNm_Like As String
        Public ChgYmdFr As String
        Public ChgYmdTo As String

        Public SurInjiDecZero As enmInjiDecimalZero '数量小数点以下の印字で0の時
        Public TankaInjiDecZero As enmInjiDecimalZero '単価小数点以下の印字で0の時
        Public injiKubunKisai As Boolean '課税区分の印字 on/off
        Public injiTaxInvoiceNo As Boolean '新税率 ライフサイクル管理No.92 登録番号印字追加 登録番号の印字 on/off

        '内部絞込み時
        Public DenNoFr As String
        Public DenNoTo As String
        Public JyuNoFr As String
        Public JyuNoTo As String
        Public DenYmdFr As String
        Public DenYmdTo As String
        Public JyuYmdFr As String
        Public JyuYmdTo As String
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public Tekiyou_Like As String
        Public TokskTno As String
        Public HinCd As String
        Public HinNm_Like As String
        Public Kenmei_Like As String
        Public Bikou_Like As String
        Public Inpman As String

        ''' <summary>
        ''' Loaded from the INI key SortTokskCd; when it is on, PrintData orders slips by TOKSK_CD
        ''' and GENBA_CD before applying the delivery-date order.
        ''' </summary>
        Public SortTokskCd As Boolean '得意先現場コード順出力
        ''' <summary>
        ''' When a single-slip number is passed, PrintJikko_DL11 replaces its own preview argument
        ''' with this value; ReadIni_DL11 leaves it True unless the INI holds "0".
        ''' </summary>
        Public SokudenPreviewOn As Boolean 'プレビュー

        ''' <summary>
        ''' Resets the criteria to empty, the print flags to off and preview to on, then takes the
        ''' four print settings from storage; JigyouCd is the only field whose starting value
        ''' depends on a setting.
        ''' </summary>
        Public Sub Initialize()
            SokudenJDataNo = 0
            SokudenDataNo = 0
            HaitYmdFr = ""
            HaitYmdTo = ""
            TokskCd = ""
            GenbaNm_Like = ""
            HinCd = ""
            ChgYmdFr = ""
            ChgYmdTo = ""

            SurInjiDecZero = enmInjiDecimalZero.Space '数量小数点以下の印字で0の時
            TankaInjiDecZero = enmInjiDecimalZero.Space '単価小数点以下の印字で0の時
            injiKubunKisai = False '課税区分の印字 on/off
            injiTaxInvoiceNo = False '新税率 ライフサイクル管理No.92 登録番号印字追加 登録番号の印字 on/off

            ' ReadUnyo_Kyoyu writes into the module field m_Joken, so it must come after the four
            ' defaults above to override them; it reaches this instance only because SokudenSyori
            ' calls Initialize on m_Joken itself, not on a copy.
            MDL_DL11_001.ReadUnyo_Kyoyu()

            '内部絞込み時
            DenNoFr = ""
            DenNoTo = ""
            JyuNoFr = ""
            JyuNoTo = ""
            DenYmdFr = ""
            DenYmdTo = ""
            JyuYmdFr = ""
            JyuYmdTo = ""
            ' gunyKNSK_INIT_JIGYOU decides whether the office code starts as gstrInpJigyou or as
            ' empty; any other setting value leaves it empty, so no office condition is added.
            If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                JigyouCd = gstrInpJigyou
            Else
                JigyouCd = ""
            End If
            BukaCd = ""
            TanCd = ""
            Tekiyou_Like = ""
            TokskTno = ""
            HinCd = ""
            HinNm_Like = ""
            Kenmei_Like = ""
            Bikou_Like = ""
            Inpman = ""

            SortTokskCd = False
            ' Preview starts on here; ReadIni_DL11 then applies the stored choice.
            SokudenPreviewOn = True 'プレビュー
        End Sub

    End Structure

    '消費税ごとの集計テーブル
    '同一消費税の合計金額をPUSH
    Private Structure typTotalByZeirit
        ''' <summary>
        ''' ZEIRIT together with KAZEI_CD is the grouping key in AddToTotalByZeirit; the amount
        ''' fields below are running sums for that key.
        ''' </summary>
        Public ZEIRIT As Decimal
        Public KAZEI_CD As String
        Public KAZEI_RM As String
        ''' <summary>
        ''' KIN and ZEI are the figures PrintDenpyo prints on each subtotal line; ZEIOFF and
        ''' IKKATUZEI are summed as well but not printed from this table.
        ''' </summary>
        Public KIN As Decimal
        Public ZEIOFF As Decimal
        Public ZEI As Decimal
        Public IKKATUZEI As Decimal

        ''' <summary>
        ''' Used only when a new entry is created, so every sum starts from zero before the first
        ''' row's amounts are assigned.
        ''' </summary>
        Public Sub Initialize()
            ZEIRIT = 0
            KAZEI_CD = ""
            KAZEI_RM = ""
            KIN = 0
            ZEIOFF = 0
            ZEI = 0
            IKKATUZEI = 0
        End Sub

    End Structure


    ''' <summary>
    ''' 数量/単価の表示形式(小数点以下0がある場合)
    ''' 新税率
    ''' ライフサイクル管理No.80
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enmInjiDecimalZero
        Nasi = 0 '小数点以下0はなしで印字
        Zero = 1 '0と印字
        Space = 2 'スペースと印字
    End Enum

    ''' <summary>
    ''' 新税率 ライフサイクル管理No.92 
    ''' マークの有無
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enmMark
        All = 0 'マーク付きもマークなしもすべて
        MarkOn = 1 'マーク付きのみ
        MarkOff = 2 'マークなしのみ
    End Enum

    ''' <summary>
    ''' Progress dialog for the document being produced: PrintJikko_DL11 creates a new one per
    ''' document, PrintData advances it and reads CancelClicked, and both the loop and the Finally
    ''' close it and set it back to Nothing.
    ''' </summary>
    Public m_frmSyori As FRM_COM09_001 = Nothing

    ''' <summary>
    ''' Recreated by GetData_Denpyo and then given the Meisai table by GetData_Meisai, so
    ''' GetData_Denpyo must run before GetData_Meisai.
    ''' </summary>
    Public m_ds As DataSet
    ''' <summary>
    ''' Header rows from GetData_Denpyo: one per order number with DATA_NO 0, or one per sale
    ''' without an order, with JDATA_NO 0.
    ''' </summary>
    Public m_dtDenpyo As DataTable 'PK DATA_NO
    ''' <summary>
    ''' Detail rows for all slips in m_dtPrintOn; PrintDenpyo filters them by JDATA_NO or DATA_NO
    ''' for each slip.
    ''' </summary>
    Public m_dtMeisai As DataTable
    ''' <summary>
    ''' Header rows that will actually be printed; SokudenSyori fills it with one row, and both
    ''' GetData_Meisai and PrintData iterate over it.
    ''' </summary>
    Public m_dtPrintOn As DataTable '印字対象
    Public m_dtKihon As DataTable


    '各帳票印刷ON
    Public m_iniKeyInsatuOn() As String = {"", ""}
    ''' <summary>
    ''' INI keys for each document's last printer, indexed like printDocumentTitle in
    ''' PrintJikko_DL11: 0 for the original and 1 for the copy.
    ''' </summary>
    Public m_iniKeyPrinterNm() As String = {"", ""}
    ''' <summary>
    ''' On/off state per document with the same indexing; CheckZenkaiPritner looks up a printer only
    ''' for checked entries, so an unchecked document is never output.
    ''' </summary>
    Public m_chkInsatuOn() As Ctl_ColorCheck = New Ctl_ColorCheck(1) {}

    ''' <summary>
    ''' Title of the document being built. It names the report in Report.Start, selects the document
    ''' that GetDocument returns, names the temp file passed to the preview form, and chooses the
    ''' sheet in MakeNewPage.
    ''' </summary>
    Private m_nowDocNm As String

    ''' <summary>
    ''' VBカードファイル印刷処理
    ''' </summary>
    ''' <returns>0:正常終了,-255:エラー</returns>
    ''' <remarks></remarks>
    Public Function PrintJikko_DL11(ByRef PI_OwnerForm As Form,
                                    ByVal PI_Sokuden_JDataNo As Integer,
                                    ByVal PI_Sokuden_DataNo As Integer,
                                    ByVal PI_Preview As Boolean,
                                    ByRef PO_ErrMsg As String) As Integer

        ' Starts at -255 and becomes 0 only after every checked document has been previewed or
        ' printed; each early Exit Function leaves -255, with the reason, if any, in PO_ErrMsg.
        PrintJikko_DL11 = -255

        Dim lngRtn As Integer

        Dim thisPrinter() As String = {"", ""} '今回のプリンタ
        Dim printDocumentTitle() As String = {C_DOCUMENT_TITLE_NOUHIN_SEI, C_DOCUMENT_TITLE_NOUHIN_HIKAE}

        Dim THISPROC As String
        Dim intc As Integer

        Dim frmPreview As FRM_COM01_Preview

        Try
            PO_ErrMsg = ""

            ' A nonzero order or sale number runs the single-slip path, which loads m_dtPrintOn
            ' itself. With both numbers 0, the caller must already have set m_Joken, m_chkInsatuOn
            ' and m_dtPrintOn, because the steps below read them.
            If PI_Sokuden_JDataNo <> 0 OrElse PI_Sokuden_DataNo <> 0 Then
                lngRtn = SokudenSyori(PI_Sokuden_JDataNo, PI_Sokuden_DataNo, PO_ErrMsg)
                If lngRtn < 0 Then
                    ' -100 means the header query found nothing; SokudenSyori sets no message for
                    ' it, so the call ends with an empty PO_ErrMsg and nothing is shown.
                    If lngRtn = -100 Then '-100は0件エラー。
                        lngRtn = 0
                    End If
                    Exit Function
                Else
                    'エラーなく戻ってきたらプレビュー（画面）条件の値を打ち消す
                    PI_Preview = m_Joken.SokudenPreviewOn
                End If
            End If

            ' クラス名をシートファイル名とする
            THISPROC = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.Name.Replace("MDL_", "").Replace("_001", "")
            ' THISPROC is the module name with its prefix and suffix removed: MDL_DL11_001 becomes
            ' DL11_001 and then DL11. GetPgNm looks that id up, and the template name becomes
            ' FkHb_ListFmtDL11_ followed by the program name and .xlsx; if the lookup fails, PgNm
            ' is empty, the name ends in _.xlsx, and the file check below decides whether the run
            ' continues.
            Dim PgNm As String = GetPgNm(THISPROC) '勿論ここで取っちゃダメだけど固定なのでやっちゃう

            m_ExcelTemplateNm = "FkHb_ListFmt" + THISPROC + "_" + PgNm + ".xlsx"

            'テンプレートファイルが無かったら中断
            If Com05_CheckFileExist(gstrXlsDirNm + "\" + m_ExcelTemplateNm, False) <> 0 Then
                ' The message includes the full path that was checked, so the missing file can be
                ' located.
                PO_ErrMsg = "デザインファイルがありません" + vbCrLf & "(" + gstrXlsDirNm + "\" + m_ExcelTemplateNm + ")"
                Exit Function
            End If

            'プレビュー or 直接印刷する場合、全回プリンタの存在チェック
            lngRtn = CheckZenkaiPritner(PI_Preview, thisPrinter, PO_ErrMsg)
            ' CheckZenkaiPritner fills thisPrinter per document; an entry stays empty when its
            ' document is unchecked, or when preview mode found no printer, and the loop below
            ' skips empty entries.
            If lngRtn < 0 Then
                Exit Function
            End If

            'データ取得
            lngRtn = GetData_Meisai(PO_ErrMsg)
            ' The details are loaded once for both documents, so the original and the copy are
            ' built from the same rows.
            If lngRtn < 0 Then
                Exit Function
            End If

            ' Index 0 is the original and 1 the copy, matching printDocumentTitle, m_chkInsatuOn
            ' and m_iniKeyPrinterNm.
            For intc = 0 To 1
                If thisPrinter(intc) <> "" Then

                    'ドキュメント名
                    m_nowDocNm = printDocumentTitle(intc)

                    ' 進捗ダイアログ
                    m_frmSyori = New FRM_COM09_001(PI_OwnerForm, True,
                                                   New String() {printDocumentTitle(intc) + "　出力中"})

                    'プリンタのセット
                    FK01_SetDefaultPrinter(thisPrinter(intc))

                    ' The default printer has just been switched for this document, and the
                    ' Finally switches back to gstrDefaultPrinterNm however the call ends.
                    ' PrintData fills m_XlsxReport1 under the name in m_nowDocNm and returns a
                    ' negative value on failure or cancel.
                    lngRtn = PrintData(PO_ErrMsg)
                    If lngRtn < 0 Then
                        Exit Function
                    End If

                    ' The progress dialog is closed and cleared before the preview opens; any
                    ' exception in this block is ignored so that it cannot stop the output.
                    Try
                        If Not m_frmSyori Is Nothing Then
                            Call FK01_FncToTopGamen(PI_OwnerForm.Handle, "")
                            m_frmSyori.Close()
                            m_frmSyori = Nothing
                        End If
                    Catch ex As Exception

                    End Try

                    'プレビュー or 印刷
                    frmPreview = New FRM_COM01_Preview(m_nowDocNm, gstrMyTmpDirNm + "\" + m_nowDocNm, thisPrinter(intc), True)

                    ' レポートのアタッチ
                    frmPreview.SetDocument(m_XlsxReport1.GetDocument(m_nowDocNm))

                    ' PI_Preview chooses between a modal preview, owned by PI_OwnerForm when one
                    ' is given, and sending straight to the printer; on the single-slip path it
                    ' holds m_Joken.SokudenPreviewOn.
                    If PI_Preview Then
                        If PI_OwnerForm Is Nothing Then
                            frmPreview.ShowDialog()
                        Else
                            frmPreview.ShowDialog(PI_OwnerForm)
                        End If
                    Else
                        frmPreview.PrintDirect()
                    End If
                    ' A new preview form is made for each document, so each one is disposed before
                    ' the next title.
                    frmPreview.Dispose()
                    frmPreview = Nothing
                End If
            Next
            ' Reached only when both document indexes were handled without an early exit.
            PrintJikko_DL11 = 0

        Catch ex As Exception
            ' The message joins the exception text with this method's declaring type and name,
            ' taken from the current stack frame; most methods in this module build their error
            ' text the same way.
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name
        Finally

            ' どーも、繰り返し繰り返し印刷した後にプリンタ設定を戻すと落ちる模様
            '   Windows10でも情況改善せず
            Call FK01_SetDefaultPrinter(gstrDefaultPrinterNm)

            ' Closes the progress dialog again for exits that skipped the close inside the loop,
            ' such as a PrintData failure or a cancel.
            Try
                If Not m_frmSyori Is Nothing Then
                    Call FK01_FncToTopGamen(PI_OwnerForm.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception

            End Try
        End Try

    End Function

    Private Function SokudenSyori(ByVal PI_Sokuden_JdataNo As Integer, _
                                  ByVal PI_Sokuden_dataNo As Integer, _
                                  ByRef PO_ErrMsg As String) As Integer

        ' Returns 0 when one header row is ready in m_dtPrintOn, -100 when nothing matched, and
        ' -255 on an error, with PO_ErrMsg set.
        SokudenSyori = -255

        Dim lngRtn As Integer

        Try
            PO_ErrMsg = ""

            '抽出条件初期化
            m_Joken.Initialize()
            ' Fresh checkboxes are created so that ReadIni_DL11 has objects to set; any earlier
            ' instances and their states are dropped.
            m_chkInsatuOn(0) = New Ctl_ColorCheck()
            m_chkInsatuOn(1) = New Ctl_ColorCheck()

            '前回の設定値（印字on等）読込
            ReadIni_DL11()

            ' Only one number is stored: a nonzero order number wins and the sale number stays 0,
            ' which matches the order in which SubMakeJokenSql tests them.
            If PI_Sokuden_JdataNo <> 0 Then
                m_Joken.SokudenJDataNo = PI_Sokuden_JdataNo
            Else
                m_Joken.SokudenDataNo = PI_Sokuden_dataNo
            End If

            'データ取得
            lngRtn = GetData_Denpyo(PO_ErrMsg)
            If lngRtn < 0 Then
                Exit Function
            End If

            'データが取得できなかったときはエラーメッセージを表示せず処理を終了
            If m_dtDenpyo.Rows.Count = 0 Then
                ' -100 lets PrintJikko_DL11 end quietly, without a message.
                SokudenSyori = -100 '-100は0件エラー
                Exit Function
            End If

            '印字対象テーブル新規作成　伝票一覧（m_dtPrintOn）＝＞取込元
            m_dtPrintOn = m_dtDenpyo.Clone
            ' Clone copies only the columns, so m_dtPrintOn starts empty and receives just the
            ' first row, which is the newest under the query's HAIT_YMD, HAIT_TIME and START_YMD
            ' descending order.
            m_dtPrintOn.ImportRow(m_dtDenpyo.Rows(0)) '取込

            SokudenSyori = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name
        End Try

    End Function
    ''' <summary>
    ''' 伝票一覧データの読み込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:リテラル文字列をローカライズ可能なリソースから取得する必要があります")>
    Public Function GetData_Denpyo(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        ' Builds a UNION ALL of two halves. The first half reports sales linked to an order, keyed
        ' by JDATA_NO with DATA_NO and DEN_NO set to 0; the second takes only sales with
        ' H.JDATA_NO = 0, keyed by DATA_NO. DISTINCT collapses the identical rows that the
        ' per-detail joins produce.
        GetData_Denpyo = -255

        Dim lngRtn As Integer

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0


            '----------------------------------------------------------------
            'グリッドの列　＝「得意先コード」＋「現場コード」（PK）では無くてすみません。
            'ヘッダー情報はすべてINDEX１行目のナンチャッテPKで表示します。
            'ですから、明細行単位でヘッダー情報が複数取得されるのです。
            '----------------------------------------------------------------
            strSQL.AppendLine("SELECT DISTINCT A.* FROM  ")
            strSQL.AppendLine(" ( ")
            '
            strSQL.AppendLine(" -------------------------------------------------->  ")
            strSQL.AppendLine(" /*  受注No単位で取得　Start    */ ")
            strSQL.AppendLine("  SELECT ")
            strSQL.AppendLine("   H.JDATA_NO, ")
            strSQL.AppendLine("   0 AS DATA_NO, ")
            strSQL.AppendLine("   IsNull(JH.JYU_NO, '') AS JYU_NO, ")
            strSQL.AppendLine("   0 AS DEN_NO, ")
            strSQL.AppendLine("   IsNull(JH.HAIT_YMD, '') AS HAIT_YMD, ")
            strSQL.AppendLine("   IsNull(JH.HAIT_TIME, '') AS HAIT_TIME, ")
            strSQL.AppendLine("   IsNull(JH.START_YMD, '') AS START_YMD, ")
            strSQL.AppendLine("   IsNull(JH.TOKSK_CD, '') AS TOKSK_CD, ")
            strSQL.AppendLine("   IsNull(JH.TOKSK_NM1, '') AS TOKSK_NM1, ")
            strSQL.AppendLine("   IsNull(JH.TOKSK_NM2, '') AS TOKSK_NM2, ")
            strSQL.AppendLine("   IsNull(JH.GENBA_CD, '') AS GENBA_CD, ")
            strSQL.AppendLine("   IsNull(JH.GENBA_NM1, '') AS GENBA_NM1, ")
            strSQL.AppendLine("   IsNull(JH.GENBA_NM2, '') AS GENBA_NM2, ")
            strSQL.AppendLine("   IsNull(TN.TAN_RM, '') AS TAN_RM, ")
            strSQL.AppendLine("   IsNull(INP.TAN_RM, '') AS INPMAN_RM ")
            strSQL.AppendLine("  FROM ")
            strSQL.AppendLine("    D11_URI_HD AS H ")
            ' Joining D12_URI_BD yields one row per detail, which lets the item conditions act on
            ' details; the aliases H, B, JH, TK and HN are the ones SubMakeJokenSql writes into
            ' its conditions.
            strSQL.AppendLine("    INNER JOIN D12_URI_BD AS B ON B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN D06_JYU_HD AS JH ON JH.JDATA_NO = H.JDATA_NO AND JH.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M29_TANTO AS INP ON INP.TAN_CD = H.INPMAN AND INP.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M62_HIN_SYU AS HNS ON HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")

            '抽出条件作成
            SubMakeJokenSql(PO_ErrMsg)

            ' m_JokenSql ends every condition with AND, so the company check after it closes the
            ' chain. Testing JH.KAISYA_CD here also drops sales that found no D06_JYU_HD row,
            ' which leaves sales without an order to the second half.
            strSQL.AppendLine("  WHERE ")
            strSQL.Append(m_JokenSql)
            strSQL.AppendLine("   JH.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    ")
            strSQL.AppendLine(" /*  受注No単位で取得　End      */ ")
            strSQL.AppendLine(" --------------------------------------------------<  ")
            strSQL.AppendLine("  UNION ALL  ")
            strSQL.AppendLine(" -------------------------------------------------->  ")
            strSQL.AppendLine(" /*  売上No単位で取得。受注ﾃﾞｰﾀNo=0のみ　Start    */ ")
            strSQL.AppendLine("  SELECT ")
            strSQL.AppendLine("   0 AS JDATA_NO, ")
            strSQL.AppendLine("   H.DATA_NO AS DATA_NO, ")
            strSQL.AppendLine("   '' AS JYU_NO, ")
            strSQL.AppendLine("   H.DEN_NO AS DEN_NO, ")
            strSQL.AppendLine("   H.HAIT_YMD, ")
            strSQL.AppendLine("   H.HAIT_TIME, ")
            strSQL.AppendLine("   H.START_YMD, ")
            strSQL.AppendLine("   H.TOKSK_CD, ")
            strSQL.AppendLine("   H.TOKSK_NM1, ")
            strSQL.AppendLine("   H.TOKSK_NM2, ")
            strSQL.AppendLine("   H.GENBA_CD, ")
            strSQL.AppendLine("   H.GENBA_NM1, ")
            strSQL.AppendLine("   H.GENBA_NM2, ")
            strSQL.AppendLine("   IsNull(TN.TAN_RM, '') AS TAN_RM, ")
            strSQL.AppendLine("   IsNull(INP.TAN_RM, '') AS INPMAN_RM ")
            strSQL.AppendLine("  FROM ")
            strSQL.AppendLine("    D11_URI_HD AS H ")
            strSQL.AppendLine("    INNER JOIN D12_URI_BD AS B ON B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN D06_JYU_HD AS JH ON JH.JDATA_NO = H.JDATA_NO AND JH.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M29_TANTO AS INP ON INP.TAN_CD = H.INPMAN AND INP.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("    LEFT JOIN M62_HIN_SYU AS HNS ON HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")

            '抽出条件作成
            SubMakeJokenSql(PO_ErrMsg)

            strSQL.AppendLine("  WHERE ")
            ' Keeps this half to sales without an order. In single-slip mode with an order number,
            ' this condition sits beside H.JDATA_NO = n, so only the first half can match; the
            ' criteria are rebuilt just above because SubMakeJokenSql clears m_JokenSql before
            ' writing.
            strSQL.AppendLine("   H.JDATA_NO = 0 AND ")
            strSQL.Append(m_JokenSql)
            strSQL.AppendLine("   H.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" /*  売上No単位で取得　End      */ ")
            strSQL.AppendLine(" --------------------------------------------------<  ")
            strSQL.AppendLine(") AS A ")
            strSQL.AppendLine(" ORDER BY ")
            ' Newest delivery date, time and start date come first; SokudenSyori relies on this
            ' when it takes the first row.
            strSQL.AppendLine("  HAIT_YMD DESC, HAIT_TIME DESC, START_YMD DESC, JDATA_NO DESC, DATA_NO DESC ")


            'DataSet再作成
            m_ds = New DataSet()

            ' A new DataSet is made on each call, so earlier Denpyo and Meisai tables are
            ' discarded; GetData_Meisai later adds its table to this same set.
            lngRtn = gcnnMain.ExecuteAdapter(strSQL.ToString, m_ds, "Denpyo")

            If lngRtn < 0 Then
                PO_ErrMsg = "伝票データの読み込みに失敗しました"
                Exit Function
            End If

            m_dtDenpyo = m_ds.Tables("Denpyo")

            GetData_Denpyo = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Writes the WHERE conditions into the shared m_JokenSql, each ending in AND, so the caller
    ''' must append at least one further condition. It clears the builder first, so each call
    ''' replaces the previous text, and the FROM clause of any query that uses it must define the
    ''' aliases H, B, JH, TK and HN.
    ''' </summary>
    Public Function SubMakeJokenSql(ByRef PO_ErrMsg As String) As Integer
        'ここのみ変更すればSelectとProcを一元管理できる

        m_JokenSql.Length = 0
        SubMakeJokenSql = -255

        With m_Joken
            '配達伝票票番号単位発行は無しで.

            m_JokenSql.AppendLine(" " & "TK.SIME_TYPE" & " = " & CStr(2) & " AND ")

            'NHN_SEQ_PRN_FLは「納品書発行対象」と読み替える
            m_JokenSql.AppendLine(" " & "TK.NHNSEQ_PRN_FL" & " <> " & CStr(0) & " AND ")

            ' These three conditions on TK and HN apply in both single-slip and filter modes; no
            ' criteria field changes them.
            m_JokenSql.AppendLine(" " & "HN.NOUHIN_PRIN_FL" & " = " & CStr(1) & " AND ")

            '即伝モードか否かによっても分かれる
            '即伝選択時

            If (.SokudenJDataNo <> 0) Then

                ' Single slip by order number: every sale and detail under that order qualifies,
                ' and none of the date or code criteria below are applied.
                m_JokenSql.AppendLine(" " & "H.JDATA_NO" & " = " & .SokudenJDataNo & " AND ")

            ElseIf (.SokudenDataNo <> 0) Then

                ' Single slip by sale number, used only when SokudenJDataNo is 0.
                m_JokenSql.AppendLine(" " & "H.DATA_NO" & " = " & .SokudenDataNo & " AND ")

            Else

                '即伝を伴わないときの処理条件取り込み

                m_JokenSql.AppendLine(" " & "H.KENSYU_DATA_NO" & " = 0 AND ")
                ' Filter mode: besides these fixed exclusions, each criterion below is added only
                ' when its field is non-empty, so an all-empty m_Joken leaves just the fixed
                ' conditions.
                m_JokenSql.AppendLine(" " & "H.KEIZOKU_FL" & " = 0 AND ")
                m_JokenSql.AppendLine(" " & "H.DEN_NO" & " <> " & CStr(999999999) & " AND ")

                '持越は無し

                '期間　配達日
                If (.HaitYmdFr <> "") Then
                    ' Single quotes in string values are doubled before the value is placed in
                    ' quotes, so a value such as ab'c becomes 'ab''c' in the SQL.
                    m_JokenSql.AppendLine(" " & "H.HAIT_YMD" & " >= '" & .HaitYmdFr.Replace("'", "''") & "' AND ")
                End If

                If (.HaitYmdTo <> "") Then
                    m_JokenSql.AppendLine(" " & "H.HAIT_YMD" & " <= '" & .HaitYmdTo.Replace("'", "''") & "' AND ")
                End If

                ' 得意先コードは該当するものを抽出
                If (.TokskCd <> "") Then
                    m_JokenSql.AppendLine(" " & "H.TOKSK_CD" & " = '" & .TokskCd.Replace("'", "''") & "' AND ")
                End If

                If (.GenbaNm_Like <> "") Then
                    ' Both name columns and the pattern are lowered so that the match ignores
                    ' case, and the OR is wrapped in parentheses so it cannot break out of the AND
                    ' chain; for abc this gives (LOWER(H.GENBA_NM1) LIKE LOWER('%abc%') OR
                    ' LOWER(H.GENBA_NM2) LIKE LOWER('%abc%')) AND.
                    m_JokenSql.AppendLine(" " & "(" & "LOWER(H.GENBA_NM1) LIKE LOWER('%" & .GenbaNm_Like.Replace("'", "''") & "%')" & " OR " &
                                          " " & "LOWER(H.GENBA_NM2) LIKE LOWER('%" & .GenbaNm_Like.Replace("'", "''") & "%')" & ")" & " AND ")
                End If

                If (.ChgYmdFr <> "") Then
                    ' Com06_DayFmt reformats the entered date, then 00:00:00 is appended to the
                    ' lower bound and 23:59:59 to the upper, so both end days of CHG_YMD are
                    ' covered in full.
                    m_JokenSql.AppendLine(" " & "H.CHG_YMD" & " >= '" & Com06_DayFmt(.ChgYmdFr).Replace("'", "''") & " 00:00:00' AND ")
                End If

                If (.ChgYmdTo <> "") Then
                    m_JokenSql.AppendLine(" " & "H.CHG_YMD" & " <= '" & Com06_DayFmt(.ChgYmdTo).Replace("'", "''") & " 23:59:59' AND ")
                End If

                If (.DenNoFr <> "") Then
                    ' Val turns the entered text into a number, so no quotes are needed; text with
                    ' no leading digits becomes 0.
                    m_JokenSql.AppendLine(" " & "H.DEN_NO" & " >= " & Val(.DenNoFr) & " AND ")
                End If

                If (.DenNoTo <> "") Then
                    m_JokenSql.AppendLine(" " & "H.DEN_NO" & " <= " & Val(.DenNoTo) & " AND ")
                End If

                ' Emptiness is judged after trimming, but the untrimmed value is written, so a
                ' value made only of spaces adds no condition.
                If (.JyuNoFr.Trim() <> "") Then
                    m_JokenSql.AppendLine(" " & "H.JYU_NO" & " >= '" & .JyuNoFr.Replace("'", "''") & "' AND ")
                End If

                If (.JyuNoTo.Trim() <> "") Then
                    m_JokenSql.AppendLine(" " & "H.JYU_NO" & " <= '" & .JyuNoTo.Replace("'", "''") & "' AND ")
                End If

                If (.DenYmdFr <> "") Then
                    m_JokenSql.AppendLine(" " & "H.DEN_YMD" & " >= '" & .DenYmdFr.Replace("'", "''") & "' AND ")
                End If

                If (.DenYmdTo <> "") Then
                    m_JokenSql.AppendLine(" " & "H.DEN_YMD" & " <= '" & .DenYmdTo.Replace("'", "''") & "' AND ")
                End If

                If (.JyuYmdFr <> "") Then
                    ' These compare the order header's JH.DEN_YMD, not the sale's date; for a sale
                    ' without an order the JH columns are null in the left join, so setting either
                    ' bound excludes that sale.
                    m_JokenSql.AppendLine(" " & "JH.DEN_YMD" & " >= '" & .JyuYmdFr.Replace("'", "''") & "' AND ")
                End If

                If (.JyuYmdTo <> "") Then
                    m_JokenSql.AppendLine(" " & "JH.DEN_YMD" & " <= '" & .JyuYmdTo.Replace("'", "''") & "' AND ")
                End If

                If (.JigyouCd <> "") Then
                    m_JokenSql.AppendLine(" " & "H.JIGYOU_CD" & " = '" & .JigyouCd.Replace("'", "''") & "' AND ")
                End If

                If (.BukaCd <> "") Then
                    m_JokenSql.AppendLine(" " & "H.BUKA_CD" & " = '" & .BukaCd.Replace("'", "''") & "' AND ")
                End If

                If (.TanCd <> "") Then
                    m_JokenSql.AppendLine(" " & "H.TAN_CD" & " = '" & .TanCd.Replace("'", "''") & "' AND ")
                End If

                If (.Tekiyou_Like <> "") Then
                    m_JokenSql.AppendLine(" " & "(" & "LOWER(H.TEKI_NM) LIKE LOWER('%" & .Tekiyou_Like.Replace("'", "''") & "%')" & ")" & " AND ")

                End If

                If (.TokskTno <> "") Then
                    m_JokenSql.AppendLine(" " & "(" & "LOWER(H.TOKSK_TNO) LIKE LOWER('%" & .TokskTno.Replace("'", "''") & "%')" & ")" & " AND ")
                End If

                If (.HinCd <> "") Then
                    ' The item code, item name and remark conditions test detail columns, so a
                    ' sale qualifies when any one of its details matches.
                    m_JokenSql.AppendLine(" " & "B.HIN_CD" & " = '" & .HinCd.Replace("'", "''") & "' AND ")
                End If

                If (.HinNm_Like <> "") Then
                    m_JokenSql.AppendLine(" " & "(" & "LOWER(HN.HIN_NM) LIKE LOWER('%" & .HinNm_Like.Replace("'", "''") & "%')" & ")" & " AND ")
                End If

                If (.Kenmei_Like <> "") Then
                    m_JokenSql.AppendLine(" " & "(" & "LOWER(H.KENMEI) LIKE LOWER('%" & .Kenmei_Like.Replace("'", "''") & "%')" & ")" & " AND ")
                End If

                If (.Bikou_Like <> "") Then
                    m_JokenSql.AppendLine(" " & "(" & "LOWER(B.BIKOU) LIKE LOWER('%" & .Bikou_Like.Replace("'", "''") & "%')" & ")" & " AND ")
                End If

                If (.Inpman <> "") Then
                    m_JokenSql.AppendLine(" " & "H.INPMAN" & " = '" & .Inpman.Replace("'", "''") & "' AND ")
                End If

                SubMakeJokenSql = 0
            End If
        End With

    End Function

    ''' <summary>
    ''' 売上伝票明細データの読み込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    ''' </history> 
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:リテラル文字列をローカライズ可能なリソースから取得する必要があります")>
    Public Function GetData_Meisai(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        ' Loads the detail rows, joined with header, company, office, tax-class and item-print
        ' columns, for the slips listed in m_dtPrintOn into m_ds as the Meisai table; PrintDenpyo
        ' and MakeNewPage read every printed value from these rows.
        GetData_Meisai = -255

        Dim lngRtn As Integer

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine(" H.TOKSK_CD, ")
            strSQL.AppendLine(" H.TOKSK_NM1, ")
            strSQL.AppendLine(" H.TOKSK_NM2, ")
            strSQL.AppendLine(" H.GENBA_CD, ")
            strSQL.AppendLine(" H.GENBA_NM1, ")
            strSQL.AppendLine(" H.GENBA_NM2, ")
            strSQL.AppendLine(" H.POST_NO, ")
            strSQL.AppendLine(" H.ADR1, ")
            strSQL.AppendLine(" H.ADR2, ")
            strSQL.AppendLine(" H.TELNO, ")
            strSQL.AppendLine(" H.GOTANTOU, ")
            strSQL.AppendLine(" H.TAX_PROC_FL, ")

            strSQL.AppendLine(" H.DEN_NO, ")
            strSQL.AppendLine(" H.JDATA_NO, ")
            strSQL.AppendLine(" H.DATA_NO, ")
            strSQL.AppendLine(" H.DEN_YMD, ")
            strSQL.AppendLine(" H.HAIT_YMD, ")
            strSQL.AppendLine(" H.HAIT_TIME, ")
            strSQL.AppendLine(" H.START_YMD, ")
            strSQL.AppendLine(" H.TOKSK_TNO, ")
            strSQL.AppendLine(" H.TEKI_NM, ")

            strSQL.AppendLine(" B.MEI_SEQ, ")
            strSQL.AppendLine(" B.LINE_NO, ")
            strSQL.AppendLine(" B.GYO_SYU_FL, ")
            strSQL.AppendLine(" B.HIN_CD, ")
            strSQL.AppendLine(" B.HIN_NM1, ")
            strSQL.AppendLine(" B.KIKAKU, ")
            strSQL.AppendLine(" B.SUR, ")
            strSQL.AppendLine(" B.TANKA, ")
            strSQL.AppendLine(" B.ZEIOFF, ")
            strSQL.AppendLine(" B.IKKATUZEI, ")
            strSQL.AppendLine(" B.KIN, ")
            strSQL.AppendLine(" B.BIKOU, ")
            strSQL.AppendLine(" B.ZEI, ")
            '新税率 ライフサイクル管理No.92
            strSQL.AppendLine(" B.KAZEI_CD, ")
            strSQL.AppendLine(" B.ZEIRIT, ")


            strSQL.AppendLine(" IsNull(HNS.HIN_SYU_RM, '') AS HIN_SYU_RM, ")
            ' A detail with no item-kind row gets HIN_SYU_BNR 0, which places it in PrintDenpyo's
            ' group below 61.
            strSQL.AppendLine(" IsNull(HNS.HIN_SYU_BNR, " & CStr(0) & ") AS HIN_SYU_BNR, ")
            strSQL.AppendLine(" IsNull(TN.TAN_NM, '') AS TAN_NM, ")
            ' The company join has no link to H, so the same company name and registration number
            ' repeat on every row; MakeNewPage reads them from whichever row starts a page.
            strSQL.AppendLine(" CO.KAISYA_NM AS KAISYA_NM, ")

            '新税率 ライフサイクル管理No.92
            strSQL.AppendLine(" IsNull(CO.TAXINVOICE_NO, '') AS TAXINVOICE_NO, ")

            strSQL.AppendLine(" IsNull(JG.JIGYOU_NM, '') AS JIGYOU_NM, ")
            strSQL.AppendLine(" IsNull(JG.PRINT_MOJI1, '') AS PRINT_MOJI1, ")
            strSQL.AppendLine(" IsNull(JG.PRINT_MOJI2, '') AS PRINT_MOJI2, ")
            strSQL.AppendLine(" IsNull(JG.PRINT_MOJI3, '') AS PRINT_MOJI3, ")

            strSQL.AppendLine(" IsNull(ZE.KAZEI_RM, '') AS KAZEI_RM, ")
            strSQL.AppendLine(" IsNull(ZE.ZEIRIT_KBN, '') AS ZEIRIT_KBN, ")

            strSQL.AppendLine(" IsNull(TK.KEISYO_NM, '') AS TOKSK_KEISYO_NM, ")
            strSQL.AppendLine(" IsNull(TK.SIME_TYPE, " & CStr(0) & ") AS SIME_TYPE, ")

            strSQL.AppendLine(" IsNull(INS.OUTHIN_CD, '') AS OUTHIN_CD, ")
            ' OUTHIN_NM1 comes from M09_TOKSK_HIN_INSATU for this customer and item; PrintDenpyo
            ' prints it in place of HIN_NM1 when it is not blank.
            strSQL.AppendLine(" IsNull(INS.HIN_NM, '') AS OUTHIN_NM1 ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine(" D11_URI_HD AS H ")
            strSQL.AppendLine(" INNER JOIN D12_URI_BD AS B ON B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M02_KAISYA AS CO ON CO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M09_TOKSK_HIN_INSATU AS INS ON INS.TOKSK_CD = H.TOKSK_CD AND INS.HIN_CD = B.HIN_CD AND INS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = H.JIGYOU_CD AND JG.KAISYA_CD = '" & gstrKaiCd & "' ")
            '共通_税区分M01の消費税区分（M01_KAZEI_HD ZEIBUN=1）との左外部結合とする
            strSQL.AppendLine(" LEFT JOIN M01_KAZEI_HD AS ZE ON ZE.KAZEI = B.KAZEI_CD AND ZE.ZEIBUN = " & CStr(1) & " ")
            strSQL.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS ON HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("WHERE ")
            ' These exclusions repeat the fixed filter-mode conditions of SubMakeJokenSql but
            ' apply here in single-slip mode too; a slip whose details are all excluded ends up
            ' with no rows, and PrintDenpyo prints nothing for it.
            strSQL.AppendLine(" H.KENSYU_DATA_NO = 0 AND ")
            strSQL.AppendLine(" H.KEIZOKU_FL = 0 AND ")
            strSQL.AppendLine(" H.DEN_NO <> " & CStr(999999999) & " AND ")

            '該当する売上データNOを取得してくれる
            Dim jDataNoIn As String = ""
            Dim dataNoIn As String = ""
            ' Builds two comma-separated lists from m_dtPrintOn: a row with a nonzero JDATA_NO
            ' adds to the order list, and one with a nonzero DATA_NO adds to the sale list. Rows
            ' (JDATA_NO 15, DATA_NO 0) and (0, 42) give (H.JDATA_NO IN (15)) OR (H.DATA_NO IN
            ' (42)).
            For intc As Integer = 0 To m_dtPrintOn.Rows.Count - 1

                If CStr(m_dtPrintOn.Rows(intc)("JDATA_NO")) <> "0" Then
                    If jDataNoIn.Length <> 0 Then
                        jDataNoIn &= ","
                    End If
                    jDataNoIn &= CStr(m_dtPrintOn.Rows(intc)("JDATA_NO"))
                End If

                If CStr(m_dtPrintOn.Rows(intc)("DATA_NO")) <> "0" Then
                    If dataNoIn.Length <> 0 Then
                        dataNoIn &= ","
                    End If
                    dataNoIn &= CStr(m_dtPrintOn.Rows(intc)("DATA_NO"))
                End If
            Next
            ' When both lists exist they are ORed inside one parenthesised group, so the group
            ' still sits inside the AND chain.
            If jDataNoIn.Length <> 0 AndAlso dataNoIn.Length <> 0 Then
                strSQL.AppendLine(" " & "(" &
                                  "  " & "(H.JDATA_NO IN (" & jDataNoIn & "))" &
                                  " " & "OR" &
                                  " " & "(H.DATA_NO IN (" & dataNoIn & "))" &
                                  "  " & ")" &
                                  " " & "AND ")
            ElseIf jDataNoIn.Length <> 0 Then
                strSQL.AppendLine(" " & "(H.JDATA_NO IN (" & jDataNoIn & ")) AND  ")
            ElseIf dataNoIn.Length <> 0 Then
                strSQL.AppendLine(" " & "(H.DATA_NO IN (" & dataNoIn & ")) AND  ")
            End If

            ' The same item flag as in SubMakeJokenSql, so details filtered out there cannot come
            ' back here.
            strSQL.AppendLine(" HN.NOUHIN_PRIN_FL = " & CStr(1) & " AND ")

            strSQL.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            'DataSet再作成
            Try
                ' Removes any Meisai table from an earlier run so that the new fill does not add
                ' to old rows; when the table does not exist yet, the exception is ignored.
                m_ds.Tables.Remove("Meisai")
            Catch ex As Exception

            End Try

            ' m_ds must be the DataSet created by GetData_Denpyo.
            lngRtn = gcnnMain.ExecuteAdapter(strSQL.ToString, m_ds, "Meisai")

            If lngRtn < 0 Then
                PO_ErrMsg = "明細データの読み込みに失敗しました"
                Exit Function
            End If

            m_dtMeisai = m_ds.Tables("Meisai")

            GetData_Meisai = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name
        End Try

    End Function

    Public Sub ReadUnyo_Kyoyu()
        ' Loads the four print settings into m_Joken through FK01_GetUnyoInfoOne under the D06
        ' section. Each value is read into a string that is cleared before each key; any exception
        ' outside the inner Try blocks is ignored and leaves the remaining settings untouched.
        Dim strYmd As String = ""
        Try
            '数量小数点以下が0のときの印字デフォルト表示
            Dim strSyousuuTenIkaZero As String = ""
            FK01_GetUnyoInfoOne("D06", "", "SUR_INJI_DEC_ZERO", strSyousuuTenIkaZero, strYmd, "", "", "")
            Try
                ' CInt throws on empty or non-numeric text, so the value already in m_Joken stays;
                ' a number outside the enum, say 5, is stored as is, and PrintDenpyo then treats
                ' it like Nasi through Case Else.
                m_Joken.SurInjiDecZero = CType(CInt(strSyousuuTenIkaZero), enmInjiDecimalZero)
            Catch ex As Exception

            End Try

            '単価小数点以下が0のときの印字デフォルト表示
            strSyousuuTenIkaZero = ""
            FK01_GetUnyoInfoOne("D06", "", "TANKA_INJI_DEC_ZERO", strSyousuuTenIkaZero, strYmd, "", "", "")
            Try
                m_Joken.TankaInjiDecZero = CType(CInt(strSyousuuTenIkaZero), enmInjiDecimalZero)
            Catch ex As Exception

            End Try
            '課税区分も印字する
            '新税率 ライフサイクル管理No.93 
            'フラグNULL可。0のみフラグoff
            strSyousuuTenIkaZero = ""
            FK01_GetUnyoInfoOne("D06", "", "INJI_KUBUN_KISAI", strSyousuuTenIkaZero, strYmd, "", "", "")
            ' Only "0" turns this flag off; any other text, including an empty or missing value,
            ' turns it on, and the registration-number flag below follows the same rule.
            If strSyousuuTenIkaZero = "0" Then
                m_Joken.injiKubunKisai = False
            Else
                m_Joken.injiKubunKisai = True
            End If

            '新税率 ライフサイクル管理No.92
            '登録番号を印字する
            strSyousuuTenIkaZero = ""
            FK01_GetUnyoInfoOne("D06", "", "INJI_TAXINVOICE_NO", strSyousuuTenIkaZero, strYmd, "", "", "")
            If strSyousuuTenIkaZero = "0" Then
                m_Joken.injiTaxInvoiceNo = False
            Else
                m_Joken.injiTaxInvoiceNo = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 印字設定を運用情報へ登録する
    ''' </summary>
    Public Sub WriteUnyo_Kyoyu()
        ' Stores the same four settings under the keys ReadUnyo_Kyoyu reads: the enums as their
        ' integer text (Space becomes 2) and the flags as "1" or "0". Any exception is ignored, so
        ' a failed write is silent.
        Dim strYmd As String = ""

        Try
            '数量小数点以下が0のときの印字デフォルト表示
            FK01_WriteUnyoInfo("D06", "", "SUR_INJI_DEC_ZERO", CInt(m_Joken.SurInjiDecZero).ToString, strYmd, True, True, "", "", "", "")

            '単価小数点以下が0のときの印字デフォルト表示
            FK01_WriteUnyoInfo("D06", "", "TANKA_INJI_DEC_ZERO", CInt(m_Joken.TankaInjiDecZero).ToString, strYmd, True, True, "", "", "", "")

            '課税区分も印字する
            If m_Joken.injiKubunKisai Then
                FK01_WriteUnyoInfo("D06", "", "INJI_KUBUN_KISAI", "1", strYmd, True, True, "", "", "", "")
            Else
                FK01_WriteUnyoInfo("D06", "", "INJI_KUBUN_KISAI", "0", strYmd, True, True, "", "", "", "")
            End If

            '新税率 ライフサイクル管理No.92
            '登録番号を印字する
            If m_Joken.injiTaxInvoiceNo Then
                FK01_WriteUnyoInfo("D06", "", "INJI_TAXINVOICE_NO", "1", strYmd, True, True, "", "", "", "")
            Else
                FK01_WriteUnyoInfo("D06", "", "INJI_TAXINVOICE_NO", "0", strYmd, True, True, "", "", "", "")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 印刷実行
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    ''' </history> 
    Private Function PrintData(ByRef PO_ErrMsg As String) As Integer

        ' Opens the report from the template under m_nowDocNm, lets PrintDenpyo add each slip's
        ' pages in turn, then ends the report so that PrintJikko_DL11 can fetch it with
        ' GetDocument. m_frmSyori must be set before the call, because the progress bar is sized
        ' from m_dtPrintOn's row count without a null check.
        PrintData = -255
        Try

            PO_ErrMsg = ""

            Call m_frmSyori.SetBarValue(m_dtPrintOn.Rows.Count, 0, 0)

            ' 2017/09/27 売上日降順に並び替え
            Dim dataRows() As DataRow
            ' With SortTokskCd on, slips are grouped by customer and site and only then ordered
            ' newest first; otherwise the order is delivery date, order number and sale number,
            ' all descending.
            If m_Joken.SortTokskCd Then
                dataRows = m_dtPrintOn.Select("", "TOKSK_CD ASC, GENBA_CD ASC, HAIT_YMD DESC, JDATA_NO DESC, DATA_NO DESC ")
            Else
                dataRows = m_dtPrintOn.Select("", "HAIT_YMD DESC, JDATA_NO DESC, DATA_NO DESC ")
            End If

            ' レポートオブジェクト
            Dim targetReport As AdvanceSoftware.VBReport8.CellReport = m_XlsxReport1

            ' The template path is set before the report starts; Start names the report with
            ' m_nowDocNm, the same name GetDocument uses afterwards.
            targetReport.FileName = gstrXlsDirNm + "\" + m_ExcelTemplateNm

            targetReport.Report.Start(m_nowDocNm)

            targetReport.Report.File()

            For intc As Integer = 0 To dataRows.Length - 1

                ' Each slip's numbers come from its header row. A negative result ends the run
                ' with -255 and an empty PO_ErrMsg, since PrintDenpyo shows its own errors in a
                ' message box.
                If PrintDenpyo(dataRows(intc)("JDATA_NO"), dataRows(intc)("DATA_NO")) < 0 Then
                    Exit Function
                End If

                'プログレスバーがある場合
                '終了していないかチェック
                If Not m_frmSyori Is Nothing Then
                    'プログレスバーを1進める
                    m_frmSyori.CountUp(0)
                    ' DoEvents lets the dialog process a cancel click before CancelClicked is
                    ' read; a cancel leaves the report started, and the Finally ends it.
                    Application.DoEvents()
                    If m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        Exit Function
                    End If
                End If

            Next

            ' Normal end of the report. The Finally calls Page.End and Report.End again, each in
            ' its own Try, so errors from repeating them, or from ending after a failure, are
            ' swallowed.
            targetReport.Report.End()
            targetReport = Nothing

            PrintData = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name
        Finally

            Try
                m_XlsxReport1.Page.End()
            Catch ex As Exception

            End Try

            Try
                m_XlsxReport1.Report.End()
            Catch ex As Exception

            End Try

        End Try

    End Function

    ''' <summary>
    ''' 伝票印刷
    ''' </summary>
    ''' <param name="PI_JDataNo">受注データ№</param>
    ''' <param name="PI_DataNo">売上データ№</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history> 
    ''' </history> 
    Private Function PrintDenpyo(ByVal PI_JDataNo As Integer, _
                                 ByVal PI_DataNo As Integer) As Integer

        Dim printLinVal As Integer '印字行値（改行位置）
        Dim pageNo As Integer = Nothing '現在のページ
        Dim ErrMsg As String = ""

        Dim taxProcFl As FKDef.genmTaxProcFl '外税内税処理区分
        Dim intgokei_zeinuki As Decimal = 0 '税抜合計
        Dim intgokei_syohizei As Decimal = 0 '消費税合計

        ' Lays out one slip. Details for the given order number, or for the sale number when the
        ' order number is 0, are split by HIN_SYU_BNR into a group below 61 and a group from 61
        ' up, each with a heading line, followed by per-rate subtotals and the footer totals.
        ' Returns 0 without starting a page when the slip has no detail rows.
        PrintDenpyo = -255
        Try
            ' The per-rate table belongs to one slip, so it is emptied before each slip.
            m_TotalByZeirit.Clear()

            'シートの出力開始
            Dim targetReport As AdvanceSoftware.VBReport8.CellReport = m_XlsxReport1

            '抽出
            Dim datarowsBuhinSyotiHin As DataRow()
            Dim datarowsHinMei As DataRow()

            If PI_JDataNo <> 0 Then
                ' Both groups are filtered from the shared m_dtMeisai; the second is also sorted
                ' by GYO_SYU_FL within each line number.
                datarowsBuhinSyotiHin = m_dtMeisai.Select("JDATA_NO =" & PI_JDataNo & "AND HIN_SYU_BNR < " & CStr(61),
                                          "LINE_NO ASC")

                datarowsHinMei = m_dtMeisai.Select("JDATA_NO =" & PI_JDataNo & "AND HIN_SYU_BNR >= " & CStr(61),
                                          "LINE_NO ASC, GYO_SYU_FL ASC")
            Else
                datarowsBuhinSyotiHin = m_dtMeisai.Select("DATA_NO =" & PI_DataNo & "AND HIN_SYU_BNR < " & CStr(61),
                                          "LINE_NO ASC")

                datarowsHinMei = m_dtMeisai.Select("DATA_NO =" & PI_DataNo & "AND HIN_SYU_BNR >= " & CStr(61),
                     "LINE_NO ASC, GYO_SYU_FL ASC")
            End If

            If datarowsBuhinSyotiHin.Length = 0 AndAlso datarowsHinMei.Length = 0 Then
                Return 0
            End If

            '伝票の頭書部分のSET
            pageNo = 1

            ' The first page header and the tax processing class come from the first row of the
            ' first non-empty group; taxProcFl is not read again for later rows, so that one class
            ' governs the whole slip's totals.
            If datarowsBuhinSyotiHin.Length = 0 Then
                MakeNewPage(pageNo, datarowsHinMei(0))
                taxProcFl = CType(CInt(datarowsHinMei(0).Item("TAX_PROC_FL")), FKDef.genmTaxProcFl)
            Else
                MakeNewPage(pageNo, datarowsBuhinSyotiHin(0))
                taxProcFl = CType(CInt(datarowsBuhinSyotiHin(0).Item("TAX_PROC_FL")), FKDef.genmTaxProcFl)
            End If

            Dim pageLinVal As Integer
            ' pageLinVal counts used lines across the whole slip and is never reset, while
            ' printLinVal is the row offset on the current page, starting at 0 as an uninitialised
            ' Integer and returning to 0 on each break.
            pageLinVal = 1 '当該ページの行数行数

            Dim gyosuu As Integer
            ' One pass over both groups: indexes below the first group's length address that
            ' group, and the rest address the second group shifted by that length. With 3 rows
            ' below 61 and 2 above, gyosuu 0 to 2 are the first group and gyosuu 3 and 4 map to
            ' datarowsHinMei(0) and (1).
            For gyosuu = 0 To datarowsBuhinSyotiHin.Length + datarowsHinMei.Length - 1

                Dim dsrow As DataRow
                If gyosuu >= datarowsBuhinSyotiHin.Length Then
                    dsrow = datarowsHinMei(gyosuu - datarowsBuhinSyotiHin.Length)
                Else
                    dsrow = datarowsBuhinSyotiHin(gyosuu)
                End If

                '（２）明細部---------------------------------------------------------------------------------------------

                '*レスポンスのため、切り替わり行が列頭に来ないよう、
                If gyosuu <> 0 AndAlso pageLinVal Mod C_DSN_MEISAI_CNT = 1 Then
                    pageNo += 1
                    MakeNewPage(pageNo, dsrow)
                    '改行（ResetAfterLine入れてるけど改行されないので、重ねて改行）
                    printLinVal = 0
                End If
                ' The first group's heading is written at gyosuu 0 with the row's HAIT_YMD;
                ' because of the ElseIf, a row gets at most one heading.
                If datarowsBuhinSyotiHin.Length > 0 AndAlso gyosuu = 0 Then
                    'レポートへ出力 *品名１欄に記入 
                    targetReport.Cell("**品名１+単品管理番号", 0, printLinVal).Value = "   【　販　売　品　　等】　　売上日：" & Com06_DayFmt(CStr(dsrow.Item("HAIT_YMD")).Trim)
                    printLinVal += 1
                    pageLinVal += 1

                ElseIf datarowsBuhinSyotiHin.Length = gyosuu Then
                    'レポートへ出力 *品名１欄に記入
                    targetReport.Cell("**品名１+単品管理番号", 0, printLinVal).Value = "   【　リース　】　　売上日：" & Com06_DayFmt(CStr(dsrow.Item("START_YMD")).Trim)
                    printLinVal += 1
                    pageLinVal += 1

                    ' The second group's heading is written when gyosuu reaches that group's first
                    ' row (gyosuu 0 if the first group is empty) and uses START_YMD. If the
                    ' heading took the page's last line, the break happens here so that the detail
                    ' row starts the next page.
                    If pageLinVal Mod C_DSN_MEISAI_CNT = 1 Then
                        pageNo += 1
                        MakeNewPage(pageNo, dsrow)
                        '改行（ResetAfterLine入れてるけど改行されないので、重ねて改行）
                        printLinVal = 0
                    End If
                End If

                '品目名
                'レポートへ出力 *品名１欄に記入
                If CStr(dsrow.Item("OUTHIN_NM1")).Trim = "" Then
                    ' The customer-specific name replaces the item name when present; KIKAKU is
                    ' appended after a space in both cases.
                    targetReport.Cell("**品名１+単品管理番号", 0, printLinVal).Value = CStr(dsrow.Item("HIN_NM1")) + " " + CStr(dsrow.Item("KIKAKU"))
                Else
                    targetReport.Cell("**品名１+単品管理番号", 0, printLinVal).Value = CStr(dsrow.Item("OUTHIN_NM1")) + " " + CStr(dsrow.Item("KIKAKU"))

                End If

                ' A zero quantity leaves the quantity cell blank, while the unit price below is
                ' always written.
                If CDec(dsrow.Item("SUR")) <> 0 Then
                    '新税率 ライフサイクル管理No.80
                    Select Case m_Joken.SurInjiDecZero
                        Case enmInjiDecimalZero.Zero  '数量小数点以下の印字で0の時:0と印字
                            targetReport.Cell("**数量", 0, printLinVal).Value = _
                                ToCurrency(ToEffectiveDigit_Zero(dsrow.Item("SUR").ToString, gKetaSUR_SYOSU_DISP)) '数量を表示
                        Case enmInjiDecimalZero.Space  '数量小数点以下の印字で0の時:スペース
                            targetReport.Cell("**数量", 0, printLinVal).Value = _
                                ToCurrency(ToEffectiveDigit(dsrow.Item("SUR").ToString, gKetaSUR_SYOSU_DISP)) '数量を表示
                        Case Else
                            ' For Nasi, and for any unexpected setting value, trailing zeros and
                            ' then a trailing point are trimmed, so text like 12.50 becomes 12.5
                            ' and 12.00 becomes 12. With gKetaSUR_SYOSU_DISP = 0 there is no
                            ' decimal part, so trimming is skipped; otherwise text such as 120
                            ' would lose its zero and print as 12.
                            If gKetaSUR_SYOSU_DISP = 0 Then
                                '印刷表記数量に小数点調整はいらないのである
                                targetReport.Cell("**数量", 0, printLinVal).Value = _
                                    ToCurrency(ToEffectiveDigit_Zero(dsrow.Item("SUR").ToString, gKetaSUR_SYOSU_DISP)) '数量を表示
                            Else
                                targetReport.Cell("**数量", 0, printLinVal).Value = _
                                    ToCurrency(ToEffectiveDigit_Zero(dsrow.Item("SUR").ToString, gKetaSUR_SYOSU_DISP)).TrimEnd("0").TrimEnd(".") '数量を表示
                            End If
                    End Select
                End If

                '新税率 ライフサイクル管理No.80
                targetReport.Cell("**単価", 0, printLinVal).Attr.Format = "#,##0"
                ' The same three-way choice as for the quantity, driven by TankaInjiDecZero and
                ' gKetaTANKA_SYOSU_DISP.
                Select Case m_Joken.TankaInjiDecZero
                    Case enmInjiDecimalZero.Zero  '単価小数点以下の印字で0の時:0と印字
                        targetReport.Cell("**単価", 0, printLinVal).Value = _
                            ToCurrency(ToEffectiveDigit_Zero(dsrow.Item("TANKA").ToString, gKetaTANKA_SYOSU_DISP))
                    Case enmInjiDecimalZero.Space  '単価小数点以下の印字で0の時:スペース
                        targetReport.Cell("**単価", 0, printLinVal).Value = _
                            ToCurrency(ToEffectiveDigit(dsrow.Item("TANKA").ToString, gKetaTANKA_SYOSU_DISP))
                    Case Else
                        If gKetaTANKA_SYOSU_DISP = 0 Then
                            targetReport.Cell("**単価", 0, printLinVal).Value = _
                                ToCurrency(ToEffectiveDigit_Zero(dsrow.Item("TANKA").ToString, gKetaTANKA_SYOSU_DISP))
                        Else
                            targetReport.Cell("**単価", 0, printLinVal).Value = _
                                ToCurrency(ToEffectiveDigit_Zero(dsrow.Item("TANKA").ToString, gKetaTANKA_SYOSU_DISP)).TrimEnd("0").TrimEnd(".")
                        End If
                End Select

                '金額
                targetReport.Cell("**金額", 0, printLinVal).Attr.Format = "#,##0"
                ' KIN is printed as stored on the line, while the footer's pre-tax total sums
                ' ZEIOFF instead.
                targetReport.Cell("**金額", 0, printLinVal).Value = CDec(dsrow.Item("KIN"))

                '消費税
                targetReport.Cell("**消費税", 0, printLinVal).Attr.Format = "#,##0"
                ' The tax column shows IKKATUZEI per line, the same column that intgokei_syohizei
                ' adds up for the footer.
                targetReport.Cell("**消費税", 0, printLinVal).Value = CDec(dsrow.Item("IKKATUZEI"))


                '合計金額（税抜、税、内税の一括消費時の合計消費税）再計算　明細行から単純に合計を算出
                intgokei_zeinuki = intgokei_zeinuki + CDec(dsrow.Item("ZEIOFF")) '真の税抜金額のみ加算
                intgokei_syohizei = intgokei_syohizei + CDec(dsrow.Item("IKKATUZEI"))

                '新税率 ライフサイクル管理No.31
                '直接納品先名印字モード時にも種別名称を印字する
                targetReport.Cell("**種別", 0, printLinVal).Value = CStr(dsrow.Item("HIN_SYU_RM"))

                '備考欄
                targetReport.Cell("**備考", 0, printLinVal).Value = CStr(dsrow.Item("BIKOU"))

                '新税率 ライフサイクル管理No.93 課税区分　設定がonか否かをもとに行い
                'オフの場合は、納品請求書に課税区分を印字しない。

                If m_Joken.injiKubunKisai Then
                    '課税区分の印字
                    If CInt(dsrow.Item("ZEIRIT")) <> 0 Then
                        ' A nonzero rate is shown as a whole number after the class name, so a row
                        ' with rate 10 prints (name 10%); a zero rate prints only the class name
                        ' in parentheses.
                        targetReport.Cell("**明細_課税+税率", 0, printLinVal).Value = _
                            "(" & CStr(dsrow.Item("KAZEI_RM")) & " " & CInt(dsrow.Item("ZEIRIT")) & "%" & ")"
                    Else
                        targetReport.Cell("**明細_課税+税率", 0, printLinVal).Value = _
                            "(" & CStr(dsrow.Item("KAZEI_RM")) & ")"
                    End If
                End If '新税率 ライフサイクル管理No.93 任意設定

                '新税率 ライフサイクル管理No.92
                'T34_KAZEI_KBNに依存しないようデータを取得するように変更し、合計金額（税抜、税、内税の一括消費時の合計消費税）再計算 
                If Trim(dsrow.Item("KAZEI_CD")) <> "" Then

                    ' Only rows with a non-blank KAZEI_CD reach the per-rate table, so other rows
                    ' count in the footer totals but get no subtotal line.
                    Call AddToTotalByZeirit(dsrow.Item("KAZEI_CD"), _
                                             dsrow.Item("KAZEI_RM"), _
                                             dsrow.Item("ZEIRIT"), _
                                             dsrow.Item("KIN"), _
                                             dsrow.Item("ZEIOFF"), _
                                             dsrow.Item("ZEI"), _
                                             dsrow.Item("IKKATUZEI") _
                                             )

                End If

                printLinVal = printLinVal + 1
                pageLinVal = pageLinVal + 1

                '新税率 ライフサイクル管理No.93 任意設定により消費税率内訳表示
                If gyosuu = datarowsBuhinSyotiHin.Length + datarowsHinMei.Length - 1 Then

                    '消費税毎の情報印字
                    If m_Joken.injiKubunKisai Then

                        ' After the slip's last detail, with class printing on, one subtotal line
                        ' follows for each rate and class entry. The gap step and each loop step
                        ' advance printLinVal before writing, so without a break the first
                        ' subtotal leaves two blank rows under the last detail; every step also
                        ' goes through the Mod 30 check, so subtotals can continue on a new page.
                        If m_TotalByZeirit.Count > 0 Then
                            If pageLinVal Mod C_DSN_MEISAI_CNT = 1 Then
                                pageNo += 1
                                MakeNewPage(pageNo, dsrow)
                                printLinVal = 0
                                pageLinVal = pageLinVal + 1
                            Else
                                printLinVal = printLinVal + 1
                                pageLinVal = pageLinVal + 1
                            End If

                            For imax As Integer = 0 To m_TotalByZeirit.Count - 1

                                ' On a break the subtotal is written at row 0 of the new page,
                                ' because printLinVal is set to 0 there instead of being advanced.
                                If pageLinVal Mod C_DSN_MEISAI_CNT = 1 Then
                                    pageNo += 1
                                    MakeNewPage(pageNo, dsrow)
                                    printLinVal = 0
                                    pageLinVal = pageLinVal + 1
                                Else
                                    printLinVal = printLinVal + 1
                                    pageLinVal = pageLinVal + 1
                                End If

                                '合計金額印字
                                targetReport.Cell("**金額", 0, printLinVal).Attr.Format = "#,##0"
                                '合計消費税印字
                                targetReport.Cell("**消費税", 0, printLinVal).Attr.Format = "#,##0"

                                Dim strKazei As String = ""
                                If m_TotalByZeirit(imax).ZEIRIT <> 0 Then
                                    ' The stored rate arrived as an Integer, so it prints without
                                    ' decimals, for example name 8%.
                                    strKazei = m_TotalByZeirit(imax).KAZEI_RM + " " + CStr(m_TotalByZeirit(imax).ZEIRIT) + "%"
                                Else
                                    strKazei = m_TotalByZeirit(imax).KAZEI_RM
                                End If

                                targetReport.Cell("**品名１+単品管理番号", 0, printLinVal).Value = _
                                    "売上金額 " & "(" & strKazei & ")"

                                targetReport.Cell("**金額", 0, printLinVal).Value = m_TotalByZeirit(imax).KIN
                                targetReport.Cell("**消費税", 0, printLinVal).Value = m_TotalByZeirit(imax).ZEI

                            Next
                        End If
                    End If
                End If
            Next

            ' Footer cells are written once per slip, before the final Page.End, so they go onto
            ' the slip's last page.
            targetReport.Cell("**税抜合計").Attr.Format = "#,##0"
            targetReport.Cell("**税抜合計").Value = intgokei_zeinuki
            '納品書印字見直し ライフサイクル管理No.15

            '消費税は行ごとに計上
            '従って、消費税欄の金額は明細データから外税と内税処理区分で区別して消費税を集計して求める

            If taxProcFl = FKDef.genmTaxProcFl.GyoSoto Then
                '明細部の消費税を合計ごとに印刷する
                targetReport.Cell("**消費税合計").Attr.Format = "#,##0"
                ' Only GyoSoto adds the summed line tax: with ZEIOFF summing to 1,000 and
                ' IKKATUZEI to 100, the total shows 1,100 and the tax total 100. Any other class
                ' prints 1,000 as the total and leaves the tax total cell unset.
                targetReport.Cell("**消費税合計").Value = intgokei_syohizei
                targetReport.Cell("**総合計").Attr.Format = "#,##0"
                targetReport.Cell("**総合計").Value = intgokei_zeinuki + intgokei_syohizei
            Else
                '総合計 *ヘッダーに集約*
                targetReport.Cell("**総合計").Attr.Format = "#,##0"
                targetReport.Cell("**総合計").Value = intgokei_zeinuki
            End If


            '抽出終了
            targetReport.Page.End()
            targetReport = Nothing

            PrintDenpyo = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name
        Finally

            ' Errors are shown here instead of being returned, so PrintData sees only -255, with
            ' no message text.
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Function
    Private Function MakeNewPage(ByVal PI_PageNo As Integer,
                                 ByVal PI_dr As DataRow) As Boolean

        ' Ends the previous page unless this is page 1, starts a page on the current document's
        ' sheet, repeats the template rows, and fills the header cells from PI_dr. PrintDenpyo
        ' calls it for the first page and for each break, so every page of a slip carries a full
        ' header.
        MakeNewPage = False

        Dim strSheetName As String = ""
        Dim intPageRowCount As Integer = 0

        Dim targetReport As AdvanceSoftware.VBReport8.CellReport = m_XlsxReport1

        ' Page 1 has no open page to end, since the previous slip's page was already closed by
        ' PrintDenpyo's own Page.End.
        If PI_PageNo <> 1 Then
            targetReport.Page.End()
        End If

        ' 2017/10/03 売上単位で改ページ
        Select Case m_nowDocNm
            ' PrintJikko_DL11 only ever sets m_nowDocNm to one of these two titles; any other
            ' value would leave the sheet name empty and the row count at 0.
            Case C_DOCUMENT_TITLE_NOUHIN_SEI
                strSheetName = C_XLS_SHEET_NM
                intPageRowCount = C_DSN_PAGEROW
            Case C_DOCUMENT_TITLE_NOUHIN_HIKAE
                strSheetName = "納品請求書_控"
                intPageRowCount = C_DSN_PAGEROW
        End Select

        ' 2017/10/03 売上単位で改ページ
        targetReport.Page.Start(strSheetName, "1")

        'レポートの行（最初から53行までをホールド）
        targetReport.Page.Repeat(1, intPageRowCount)

        'ページ
        targetReport.Cell("**Page", 0, 0).Value = PI_PageNo

        '自社名　（会社M）
        targetReport.Cell("**自社名", 0, 0).Value = CStr(PI_dr.Item("KAISYA_NM")).Trim
        '事業所名　（事業所M）
        targetReport.Cell("**事業所名", 0, 0).Value = CStr(PI_dr.Item("JIGYOU_NM")).Trim

        '印字文字（行単位）
        targetReport.Cell("**印字文字１", 0, 0).Value = CStr(PI_dr.Item("PRINT_MOJI1"))
        targetReport.Cell("**印字文字２", 0, 0).Value = CStr(PI_dr.Item("PRINT_MOJI2"))
        targetReport.Cell("**印字文字３", 0, 0).Value = CStr(PI_dr.Item("PRINT_MOJI3"))


        '新税率 ライフサイクル管理No.92 登録番号印字追加
        '会社設定に登録された登録番号を印字する時
        If m_Joken.injiTaxInvoiceNo Then
            ' This cell is written only when injiTaxInvoiceNo is on, and its value comes from the
            ' company row joined in GetData_Meisai.
            targetReport.Cell("**自社_登録番号").Value = "登録番号：" & CStr(PI_dr.Item("TAXINVOICE_NO"))
        End If


        '得意先コード
        targetReport.Cell("**得意先_コード", 0, 0).Value = "(" & CStr(PI_dr.Item("TOKSK_CD")).Trim & ")"
        '得意先名１＋得意先名２＋得意先敬称
        targetReport.Cell("**得意先_名称１＋２＋敬称", 0, 0).Value = CStr(PI_dr.Item("TOKSK_NM1")).Trim & " " & CStr(PI_dr.Item("TOKSK_NM2")).Trim & " " &
            CStr(PI_dr.Item("TOKSK_KEISYO_NM")).Trim

        '住所
        If CStr(PI_dr.Item("ADR2")).Trim = "" Then
            '現場住所２
            targetReport.Cell("**現場_住所２", 0, 0).Value = CStr(PI_dr.Item("ADR1")).Trim
        Else
            '現場住所１
            targetReport.Cell("**現場_住所１", 0, 0).Value = CStr(PI_dr.Item("ADR1")).Trim
            '現場住所２
            targetReport.Cell("**現場_住所２", 0, 0).Value = CStr(PI_dr.Item("ADR2")).Trim
        End If


        '納品先名 现場M
        '行単位現場名１＋現場名２
        If CStr(PI_dr.Item("GENBA_NM2")).Trim = "" Then
            '下段が入ってない場合上段空白無しで出力
            targetReport.Cell("**現場_名称２", 0, 0).Value = CStr(PI_dr.Item("GENBA_NM1")).Trim
        Else
            '現場名１
            targetReport.Cell("**現場_名称１", 0, 0).Value = CStr(PI_dr.Item("GENBA_NM1")).Trim
            '現場名２
            targetReport.Cell("**現場_名称２", 0, 0).Value = CStr(PI_dr.Item("GENBA_NM2")).Trim
        End If

        ' The site code is printed in parentheses only when present; as with the address and site
        ' name above, when one of the two values is blank the single remaining line goes into the
        ' lower cell and the upper cell is left untouched.
        If CStr(PI_dr.Item("GENBA_CD")).Trim <> "" Then
            '現場コード
            targetReport.Cell("**現場_コード", 0, 0).Value = "(" & CStr(PI_dr.Item("GENBA_CD")).Trim & ")"
        End If

        '売上伝票番号 
        targetReport.Cell("**売上伝票No", 0, 0).Value = CStr(PI_dr.Item("DEN_NO"))

        '日付　売上日
        targetReport.Cell("**売上日", 0, 0).Value = Com06_DayFmt(PI_dr.Item("DEN_YMD"))

        '　（数式置換）行単位配達日時と配達時間を組み合わせる
        targetReport.Cell("**配達日時", 0, 0).Value = Com06_DayFmt(PI_dr.Item("HAIT_YMD")) & " " & CStr(PI_dr.Item("HAIT_TIME"))

        '　開始日
        targetReport.Cell("**開始日", 0, 0).Value = Com06_DayFmt(PI_dr.Item("START_YMD"))

        '行単位
        '担当者名 *バインド*
        targetReport.Cell("**担当者名", 0, 0).Value = CStr(PI_dr.Item("TAN_NM")).Trim

        '行単位　ご担当者様＋敬称*バインド*
        If Not CStr(PI_dr.Item("GOTANTOU")).Trim = "" Then
            ' The honorific is added only when a name exists, so a blank GOTANTOU leaves the cell
            ' empty; the order number below follows the same rule with its label prefix.
            targetReport.Cell("**ご担当者名", 0, 0).Value = CStr(PI_dr.Item("GOTANTOU")).Trim & " 様"
        End If

        'TEL 納品先T 現場TEL
        targetReport.Cell("**現場TEL", 0, 0).Value = CStr(PI_dr.Item("TELNO"))

        '行単位　摘要名　<摘要M摘要>
        targetReport.Cell("**摘要名", 0, 0).Value = CStr(PI_dr.Item("TEKI_NM")).Trim

        '  ご注文№ *作成後入力欄
        If Not CStr(PI_dr.Item("TOKSK_TNO")).Trim = "" Then
            targetReport.Cell("**ご注文No", 0, 0).Value = "ご注文No: " & CStr(PI_dr.Item("TOKSK_TNO")).Trim
        End If
        targetReport = Nothing
    End Function

    ''' <summary>
    ''' ワーキングテーブル「m_TotalByZeirit」へPUSH
    ''' 集計かけられる
    ''' </summary>
    ''' <param name="PI_KazeiUriCd"></param>
    ''' <param name="PI_ZeiRit"></param>
    ''' <param name="PI_Kin"></param>
    ''' <param name="PI_Zeioff"></param>
    ''' <param name="PI_LineZei"></param>
    ''' <param name="PI_IkkatuZei"></param>
    ''' <remarks></remarks>
    ''' <history> 
    ''' </history> 
    Private Sub AddToTotalByZeirit(ByVal PI_KazeiUriCd As String, _
                                   ByVal PI_KazeiUriRm As String, _
                                   ByVal PI_Zeirit As Integer, _
                                   ByVal PI_Kin As Decimal, _
                                   ByVal PI_Zeioff As Decimal, _
                                   ByVal PI_LineZei As Decimal, _
                                   ByVal PI_IkkatuZei As Decimal)


        ' Finds an entry by rate and class code, then either adds a new entry or adds this row's
        ' four amounts to the existing one. Rows (10, A, KIN 1,000) and (10, A, KIN 500) end as
        ' one entry with KIN 1,500, while (8, A) gets its own entry; entries keep the order of
        ' their first row, which is the order PrintDenpyo prints them in.
        Dim THISPROC As String = ""
        Dim index As Integer = -1

        Try
            If m_TotalByZeirit.Count > 0 Then
                For intc As Integer = 0 To m_TotalByZeirit.Count - 1
                    If m_TotalByZeirit(intc).ZEIRIT = PI_Zeirit AndAlso m_TotalByZeirit(intc).KAZEI_CD = PI_KazeiUriCd Then
                        index = intc
                        Exit For
                    End If
                Next
            End If

            Dim objTable As New typTotalByZeirit

            If index = -1 Then
                objTable.Initialize()
                objTable.ZEIRIT = PI_Zeirit
                objTable.KAZEI_CD = PI_KazeiUriCd
                objTable.KAZEI_RM = PI_KazeiUriRm
                objTable.KIN = PI_Kin
                objTable.ZEIOFF = PI_Zeioff
                objTable.ZEI = PI_LineZei
                objTable.IKKATUZEI = PI_IkkatuZei
                m_TotalByZeirit.Add(objTable)
            Else
                ' typTotalByZeirit is a structure, so the list indexer returns a copy; the updated
                ' copy has to be written back into the list, or the sums would be lost.
                objTable = m_TotalByZeirit(index)
                objTable.KIN += PI_Kin
                objTable.ZEIOFF += PI_Zeioff
                objTable.ZEI += PI_LineZei
                objTable.IKKATUZEI += PI_IkkatuZei
                m_TotalByZeirit(index) = objTable
            End If

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)

            THISPROC = ex.Message + vbCrLf & vbCrLf &
            ST.GetMethod().ReflectedType.ToString() & vbCrLf &
            ST.GetMethod().Name

        Finally
            ' Errors are only reported in a message box, and PrintDenpyo goes on with the next
            ' line.
            If THISPROC <> "" Then
                MessageBox.Show(THISPROC, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' CellReportのエラーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub XlsxReport1_Error(ByVal sender As Object, ByVal e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles m_XlsxReport1.Error
        ' エラー処理共通化 2015/02/06
        Call Com02_JudgeVBReportError(m_XlsxReport1, e)
    End Sub


    Private Function CheckZenkaiPritner(ByVal PI_Preview As Boolean, _
                                       ByRef PO_PrinterNm() As String, _
                                       ByRef PO_ErrMsg As String) As Integer
        ' For each checked document, reads the last printer name from the INI, passes it to
        ' Com02_CheckWanPrinter, and when the result is empty falls back to the strNoAreaChk value
        ' it hands back. With no printer at all, direct printing stops with a message box and
        ' returns -255 with PO_ErrMsg empty, while preview mode keeps the empty name, so
        ' PrintJikko_DL11 skips that document.
        CheckZenkaiPritner = -255

        Dim intc As Integer

        Try
            For intc = 0 To 1

                ' Cleared first so that an unchecked document leaves an empty name at its index.
                PO_PrinterNm(intc) = ""

                Dim strOutPrinterNm As String = "" '出力したプリンタ
                Dim strLastPrinterNm As String = ""  '前回使用プリンタ(INIファイル保存値)

                If m_chkInsatuOn(intc).Checked Then '印字ON時

                    'INIファイルから読込
                    Call Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyPrinterNm(intc), strLastPrinterNm)

                    '２．共通関数のプリンタの存在チェックちゃんと使う
                    Dim strNoAreaChk As String = ""

                    'アウトプットパラメータ　strOutPrinterNm
                    strOutPrinterNm = Com02_CheckWanPrinter(strLastPrinterNm, strNoAreaChk, False)

                    If strOutPrinterNm = "" Then
                        strOutPrinterNm = strNoAreaChk

                        '無かった（ローカルに無い・論理的に無い）
                        'エラーメッセージを表示し処理を終了
                        If PI_Preview = False And strOutPrinterNm = "" Then

                            MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください",
                                "受注入力", MessageBoxButtons.OK)
                            ' 2016/04/15 再び印刷停止
                            Exit Function

                        End If
                    End If

                    PO_PrinterNm(intc) = strOutPrinterNm

                End If
            Next
            CheckZenkaiPritner = 0
        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf & vbCrLf &
                ST.GetMethod().ReflectedType.ToString() & vbCrLf &
                ST.GetMethod().Name

        End Try

    End Function

    Public Function ReadIni_DL11() As Integer
        Dim MSG As String = ""
        Dim strVal As String = ""
        ' Reads the sort order, the single-slip preview choice and the per-document print checks
        ' from the INI section. SortTokskCd is on only for "1" and preview is off only for "0";
        ' each check follows "0" or "1", and any other value, as on first start, turns on the
        ' original only. m_chkInsatuOn must already hold controls, as SokudenSyori creates them
        ' just before this call.
        ReadIni_DL11 = -255

        Try
            strVal = ""
            Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, "SortTokskCd", strVal)
            If strVal = "1" Then
                m_Joken.SortTokskCd = True
            Else
                m_Joken.SortTokskCd = False
            End If

            strVal = ""
            Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, "SokudenPreviewOn", strVal)
            If strVal = "0" Then
                m_Joken.SokudenPreviewOn = False
            Else
                m_Joken.SokudenPreviewOn = True
            End If
            '各帳票印刷ON
            For intc As Integer = 0 To 1
                Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(intc), strVal)
                If strVal.Trim = "0" Then
                    m_chkInsatuOn(intc).Checked = False
                ElseIf strVal.Trim = "1" Then
                    m_chkInsatuOn(intc).Checked = True
                Else
                    '無い（初回起動時）は一枚目のみON
                    If intc = 0 Then
                        m_chkInsatuOn(intc).Checked = True
                    Else
                        m_chkInsatuOn(intc).Checked = False
                    End If
                End If
            Next

            ReadIni_DL11 = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            MSG = ex.Message + vbCrLf & vbCrLf & _
                ST.GetMethod().ReflectedType.ToString() & vbCrLf & _
                ST.GetMethod().Name
        Finally

            If MSG <> "" Then
                MessageBox.Show(MSG, "受注入力", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
            End If
        End Try
    End Function

    Public Function WriteIni_DL11() As Integer
        Dim MSG As String = ""

        ' Writes the same keys ReadIni_DL11 reads, always as "1" or "0", so a later read takes the
        ' explicit branches instead of the first-start defaults.
        WriteIni_DL11 = -255

        Try

            If m_Joken.SortTokskCd = True Then
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SortTokskCd", "1")
            Else
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SortTokskCd", "0")
            End If

            If m_Joken.SokudenPreviewOn = True Then
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SokudenPreviewOn", "1")
            Else
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SokudenPreviewOn", "0")
            End If
            '各帳票印刷ON
            For intc As Integer = 0 To 1
                If m_chkInsatuOn(intc).Checked Then
                    Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(intc), "1")
                Else
                    Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(intc), "0")
                End If
            Next

            WriteIni_DL11 = 0

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            MSG = ex.Message + vbCrLf & vbCrLf & _
                ST.GetMethod().ReflectedType.ToString() & vbCrLf & _
                ST.GetMethod().Name
        Finally

            If MSG <> "" Then
                MessageBox.Show(MSG, "受注入力", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
            End If
        End Try
    End Function


    ''' <remarks>DBスキーマ反映時にチェック</remarks>
    Private Function GetPgNm(ByVal PI_PgId As String) As String
        ' Looks up the program name for the given id and company in C12_PROGRAM. Lock, no-data and
        ' other error codes each show their own message box and return an empty string, and a zero
        ' result with no rows throws at Rows(0) and is reported the same way. The name is trimmed
        ' and CR and LF are removed because it becomes part of the template file name.
        Dim strSQL As New StringBuilder
        Dim lngRtn As Com01Def.Com01Err
        Dim PgNm As String = ""

        Dim MSG As String = ""

        Try
            strSQL.Length = 0
            strSQL.AppendLine("SELECT PG_NM FROM C12_PROGRAM WHERE PG_ID = '" & PI_PgId.Trim & "' AND KAISYA_CD = '" & gstrKaiCd & "'")
            Dim ds As New DataSet
            ' An empty table name is passed, so the result is read back by position as Tables(0).
            lngRtn = gcnnMain.ExecuteAdapter(strSQL.ToString, ds, "")
            If lngRtn = Com01Def.Com01Err.LockErr Then
                MSG = "他の端末または他の処理で処理中のためプログラム名の取得に失敗しました。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Exit Try
            ElseIf lngRtn = Com01Def.Com01Err.Inv Then
                MSG = "プログラム名の取得に失敗しました。データがありません。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Exit Try
            ElseIf lngRtn <> 0 Then
                MSG = "プログラム名の取得に失敗しました。" & "（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Exit Try
            End If

            PgNm = CStr(ds.Tables(0).Rows(0).Item("PG_NM")).Trim.Replace(vbCr, "").Replace(vbLf, "")

            ds.Dispose()
            ds = Nothing

        Catch ex As Exception
            Dim ST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            MSG = ex.Message + vbCrLf & vbCrLf & _
                ST.GetMethod().ReflectedType.ToString() & vbCrLf & _
                ST.GetMethod().Name

        Finally
            If MSG <> "" Then
                MessageBox.Show(MSG, "受注入力", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
            End If
        End Try

        Return PgNm
    End Function
End Module
