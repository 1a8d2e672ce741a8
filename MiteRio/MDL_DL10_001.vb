' Prints up to four documents per order from one Excel design file and then marks the printed
' orders' headers as issued. PrintJikko_DL10 is the entry point. In an immediate run (nonzero
' order data number), SokudenSyori resets m_Joken, reads the ini flags and runs GetData, which
' builds a two-branch UNION query filtered by SubMakeJokenSql, then copies that order's rows into
' m_dtPrintOn. For each switched-on document with a printer, PrintData fills pages through
' m_XlsxReport1 and MakeNewPage, the result is previewed or printed directly, and
' UpdateFl_DENHA_FL sets DENHA_FL in a transaction. The methods share module fields rather than
' parameters, so m_Joken, m_dtPrintOn, m_chkInsatuOn, m_nowDocNm and m_allPageCnt must be set
' before PrintData runs.
Option Explicit On
Imports System.Text
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport8


Module MDL_DL10_001
    ''' <summary>
    ''' Section of the program ini file used by ReadIni_DL10, WriteIni_DL10 and CheckZenkaiPritner
    ''' for the page-break and preview flags, the per-document print switches and the last-used
    ''' printers.
    ''' </summary>
    Const INI_SECTION As String = "FRM_DL10_001"

    ''' <summary>
    ''' Document titles in the same order as the ini key arrays and m_chkInsatuOn (index 0 to 3).
    ''' PrintData and MakeNewPage choose the layout by comparing m_nowDocNm with these values, and
    ''' the title is also the report document name passed to Report.Start and GetDocument.
    ''' </summary>
    Public Const C_DOCUMENT_TITLE_NOUHIN_SEI As String = "納品書(正)"
    Public Const C_DOCUMENT_TITLE_NOUHIN_HIKAE As String = "納品書(控)"
    Public Const C_DOCUMENT_TITLE_SYUKKA As String = "出荷指示書"
    Public Const C_DOCUMENT_TITLE_JURYO As String = "受領書"

    ''' <summary>
    ''' Sheet names in the design file. The second delivery-note title has no constant here, and
    ''' MakeNewPage uses a literal sheet name for it.
    ''' </summary>
    Private Const C_XLS_SHEET_NM_NOUHIN As String = "納品書"
    Private Const C_XLS_SHEET_NM_SYUKKA As String = "出荷指示書"
    Private Const C_XLS_SHEET_NM_JURYO As String = "受領書"

    ''' <summary>
    ''' MakeNewPage passes these values as the second argument of Page.Repeat when it starts a page.
    ''' </summary>
    Private Const C_DSN_PAGEROW_NOUHIN As Integer = 53
    Private Const C_DSN_PAGEROW_SYUKKA As Integer = 53
    Private Const C_DSN_PAGEROW_JURYO As Integer = 53

    ''' <summary>
    ''' Detail rows per page in PrintData: once preline reaches this count, the next detail row
    ''' starts a new page, so 30 rows fill one page exactly.
    ''' </summary>
    Private Const C_DSN_MEISAI_CNT_NOUHIN As Integer = 30
    Private Const C_DSN_MEISAI_CNT_SYUKKA As Integer = 30
    Private Const C_DSN_MEISAI_CNT_JURYO As Integer = 30

    ''' <summary>
    ''' Extraction and print options shared through m_Joken. SubMakeJokenSql turns the filter fields
    ''' into WHERE clauses, PrintData reads the format fields, and a nonzero SokudenJDataNo switches
    ''' both the query and its sort to single-order mode.
    ''' </summary>
    Public Structure Joken
        Public SokudenJDataNo As Integer
        Public HakkoKbn As enmHakkoKbn
        Public HaitYmdFr As String
        Public HaitYmdTo As String
        Public TokskCd As String
        Public GenbaNm_Like As String
        Public ChgYmdFr As String
        Public ChgYmdTo As String
        Public SurInjiDecZero As enmInjiDecimalZero
        Public TankaInjiDecZero As enmInjiDecimalZero
        Public Inji_Tanka As Boolean
        Public Inji_Kihon As Boolean
        Public JyuNoFr As String
        Public JyuNoTo As String
        Public DenYmdFr As String
        Public DenYmdTo As String
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public Tekiyou_Like As String
        Public TokskTno As String           ''得意先注文NO=項目未使用
        Public HinCd As String
        Public HinNm_Like As String
        Public Kenmei_Like As String
        Public Bikou_Like As String
        Public Inpman As String              ''入力者
        Public SortTokskCd As Boolean                 ''得意先毎に改ページ
        Public SokudenPreviewOn As Boolean

        ''' <summary>
        ''' Restores defaults. ReadUnyo_Kyoyu writes straight into the module-level m_Joken, so its
        ''' four loaded settings land in this instance only when the method is called as
        ''' m_Joken.Initialize(), as SokudenSyori does. The call comes after the defaults for those
        ''' fields, so loaded values replace them, and a value that cannot be read keeps its
        ''' default.
        ''' </summary>
        Public Sub Initialize()
            SokudenJDataNo = 0
            HakkoKbn = enmHakkoKbn.Yet
            HaitYmdFr = ""
            HaitYmdTo = ""
            TokskCd = ""
            GenbaNm_Like = ""
            ChgYmdFr = ""
            ChgYmdTo = ""
            SurInjiDecZero = enmInjiDecimalZero.Nasi
            TankaInjiDecZero = enmInjiDecimalZero.Nasi
            Inji_Tanka = True
            Inji_Kihon = True
            ReadUnyo_Kyoyu()
            JyuNoFr = ""
            JyuNoTo = ""
            DenYmdFr = ""
            DenYmdTo = ""
            ' The business-unit filter starts as the login unit only when the shared setting asks
            ' for it; otherwise it stays empty and SubMakeJokenSql adds no JIGYOU_CD clause.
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
            ' Preview starts on; ReadIni_DL10 turns it off only when the ini value is exactly "0".
            SokudenPreviewOn = True

        End Sub
    End Structure

    ''' <summary>
    ''' Single shared condition set; because it is a Structure field, methods called on it, such as
    ''' Initialize, change this field in place.
    ''' </summary>
    Public m_Joken As Joken = New Joken

    ' 発行区分
    Public Enum enmHakkoKbn
        ''' <summary>
        ''' All matches no Case in SubMakeJokenSql and adds no DENHA_FL clause; Yet selects DENHA_FL
        ''' = 0 and Already selects DENHA_FL = 1.
        ''' </summary>
        All
        Yet
        Already
    End Enum

    ' 数量・単価印字ゼロKBN
    Public Enum enmInjiDecimalZero
        ''' <summary>
        ''' Format modes read by PrintData and stored as 0, 1 and 2. Zero formats with
        ''' ToEffectiveDigit_Zero and Space with ToEffectiveDigit. Nasi (and any other value) uses
        ''' ToEffectiveDigit_Zero and then strips trailing zeros and a trailing point, but only when
        ''' decimals are displayed.
        ''' </summary>
        Nasi
        Zero
        Space
    End Enum

    ' チェックマーク区分
    Public Enum enmMark
        All
        MarkOn
        MarkOff
    End Enum


    ''' <summary>
    ''' One report object reused for every document. PrintData points it at the design file and
    ''' starts a report named by m_nowDocNm, and PrintJikko_DL10 later fetches that document by the
    ''' same name; WithEvents routes its errors to XlsxReport1_Error.
    ''' </summary>
    Private WithEvents m_XlsxReport1 As CellReport = New CellReport
    Private m_ExcelTemplateNm As String
    ''' <summary>
    ''' Pages started for the current document. PrintJikko_DL10 resets it to 0 per document and
    ''' MakeNewPage raises it; it decides whether MakeNewPage must end a previous page and whether
    ''' anything is previewed or printed.
    ''' </summary>
    Private m_allPageCnt As Integer

    ''' <summary>
    ''' WHERE fragment rebuilt by SubMakeJokenSql. Every clause ends in AND, so GetData appends its
    ''' fixed conditions directly after it.
    ''' </summary>
    Public m_JokenSql As StringBuilder = New StringBuilder
    ''' <summary>
    ''' Progress window for the current document. PrintData updates it and polls it for cancel; it
    ''' is closed before the preview and again in the Finally of PrintJikko_DL10.
    ''' </summary>
    Public m_frmSyori As FRM_COM09_001 = Nothing

    ' 帳票データ
    Public m_ds As DataSet
    ''' <summary>
    ''' m_dtDenpyo holds every row from GetData, and m_dtPrintOn holds the rows printed and flagged.
    ''' All rows of one JDATA_NO must be adjacent in m_dtPrintOn, because PrintData and
    ''' UpdateFl_DENHA_FL detect an order change by comparing each row with the one before it.
    ''' </summary>
    Public m_dtDenpyo As DataTable
    Public m_dtPrintOn As DataTable
    ' 前回選択プリンタ
    Public m_iniKeyInsatuOn() As String = {"ZenkaiOn_NouhinSei", "ZenkaiOn_NouhinHikae", "ZenkaiOn_Syukka", "ZenkaiOn_Juryo"}
    ''' <summary>
    ''' Both key arrays use the same index 0 to 3 as DocNmArr in PrintJikko_DL10 and as
    ''' m_chkInsatuOn; reordering one without the others would pair a document with another
    ''' document's switch or printer.
    ''' </summary>
    Public m_iniKeyPrinterNm() As String = {"ZenkaiPrinter_NouhinSei", "ZenkaiPrinter_NouhinHikae", "ZenkaiPrinter_Syukka", "ZenkaiPrinter_Juryo"}
    ''' <summary>
    ''' Upper bound 3 gives four slots, each Nothing until created as SokudenSyori does;
    ''' ReadIni_DL10, CheckZenkaiPritner and WriteIni_DL10 all read or set Checked on every slot.
    ''' </summary>
    Public m_chkInsatuOn(3) As Ctl_ColorCheck

    ''' <summary>
    ''' Title of the document being produced, set on each loop pass before PrintData; it selects the
    ''' rows per page, the skipped lines, the price or weight columns, the sheet and the header
    ''' fields.
    ''' </summary>
    Private m_nowDocNm As String
    Private Property m_meisaiCntArr As Integer


    ''' <summary>
    ''' Returns 0 on success and -255 on failure, with the reason in PO_ErrMsg. Some -255 paths
    ''' leave PO_ErrMsg empty: an order with no rows, or no printer after the message box. In the
    ''' immediate run PI_Preview is replaced by the ini preview flag. When PI_Sokuden_JdataNo is 0
    ''' nothing is loaded here, so m_dtPrintOn and m_chkInsatuOn must already be filled.
    ''' </summary>
    Public Function PrintJikko_DL10(ByRef PI_OwnerForm As Form, PI_Sokuden_JdataNo As Integer, PI_Preview As Boolean, ByRef PO_ErrMsg As String) As Integer
        PrintJikko_DL10 = -255

        Dim sPrinterNm() As String = {"", "", "", ""}
        Dim DocNmArr() As String = {C_DOCUMENT_TITLE_NOUHIN_SEI, C_DOCUMENT_TITLE_NOUHIN_HIKAE, C_DOCUMENT_TITLE_SYUKKA, C_DOCUMENT_TITLE_JURYO}

        Try
            PO_ErrMsg = ""

            ' Right-aligns the order-number bounds to width 9 with spaces, so "123" becomes six
            ' spaces then "123". Text of 9 or more characters is unchanged, so repeating the step
            ' in GetData gives the same text. An empty bound becomes nine spaces, which
            ' SubMakeJokenSql still treats as empty through Trim.
            m_Joken.JyuNoFr = String.Format("{0, " & 9 & "}", m_Joken.JyuNoFr)
            m_Joken.JyuNoTo = String.Format("{0, " & 9 & "}", m_Joken.JyuNoTo)

            ' Immediate run: SokudenSyori rebuilds m_Joken from defaults and ini values, so
            ' filters set before this call are discarded.
            If PI_Sokuden_JdataNo <> 0 Then
                If SokudenSyori(PI_Sokuden_JdataNo, PO_ErrMsg) < 0 Then
                    Exit Try
                End If

                PI_Preview = m_Joken.SokudenPreviewOn
            End If

            ' Derives the template name from this module's own name: frame 0 is this method, and
            ' its type name MDL_DL10_001 becomes DL10, giving FkHb_ListFmtDL10_ plus the name from
            ' GetPgNm plus .xlsx. Renaming the module changes the file looked for, and when
            ' GetPgNm fails the name checked is FkHb_ListFmtDL10_.xlsx.
            Dim now As StackFrame = New StackTrace().GetFrame(0)
            Dim preFix As String = now.GetMethod().ReflectedType.Name.Replace("MDL_", "").Replace("_001", "")
            m_ExcelTemplateNm = "FkHb_ListFmt" & preFix & "_" & GetPgNm(preFix) & ".xlsx"

            ' Stops before any document is started when the design file is missing, so no flags
            ' are updated either.
            If Com05_CheckFileExist(gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                PO_ErrMsg = "デザインファイルがありません" & vbNewLine & "(" & gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            ' Fills one printer name per document. An empty name means the document is switched
            ' off or, in preview, has no printer, and the loop below skips it, so that document
            ' neither prints nor runs UpdateFl_DENHA_FL.
            If CheckZenkaiPritner(PI_Preview, sPrinterNm, PO_ErrMsg) < 0 Then
                Exit Try
            End If

            Dim procNo As Integer
            For procNo = 0 To 3

                If sPrinterNm(procNo) = "" Then Continue For
                m_nowDocNm = DocNmArr(procNo)

                m_frmSyori = New FRM_COM09_001(PI_OwnerForm, True, {DocNmArr(procNo) + "　出力中"})

                ' Reset per document so MakeNewPage does not end a page from the previous
                ' document's report.
                m_allPageCnt = 0

                'デフォルトプリンタを選択プリンタに設定
                FK01_SetDefaultPrinter(sPrinterNm(procNo))

                ' EXCEL起動、データセット、印刷実行（終了）
                If PrintData(PO_ErrMsg) < 0 Then
                    ' A failure or cancel in PrintData stops all remaining documents and skips the
                    ' flag update for this one.
                    Exit Try
                End If

                ' データが印字されている場合
                If m_allPageCnt > 0 Then

                    '処理中ウィンドウが開いてる場合は閉じる
                    Try
                        ' The progress window is closed before the preview dialog opens, after the
                        ' owner form's handle is passed to FK01_FncToTopGamen; errors while
                        ' closing are ignored so they cannot block printing.
                        If Not m_frmSyori Is Nothing Then
                            FK01_FncToTopGamen(PI_OwnerForm.Handle, "")
                            m_frmSyori.Close()
                            m_frmSyori = Nothing
                        End If
                    Catch ex As Exception
                    End Try

                    ' The preview form receives the title, a path in the temp folder named after
                    ' the title, and this document's printer; the document attached next is the
                    ' one PrintData started under m_nowDocNm.
                    Dim print_preview As New FRM_COM01_Preview(m_nowDocNm, gstrMyTmpDirNm & "\" & m_nowDocNm, sPrinterNm(procNo), True)

                    ' レポート設定
                    print_preview.SetDocument(m_XlsxReport1.GetDocument(m_nowDocNm))

                    ' プレビュー処理
                    If PI_Preview Then
                        ' オーナー設定がある場合（送信時）
                        If Not PI_OwnerForm Is Nothing Then
                            print_preview.ShowDialog(PI_OwnerForm)
                            ' オーナー設定が無い場合（単体起動時）
                        Else
                            print_preview.ShowDialog()

                        End If
                    Else
                        ' 直接印刷処理
                        print_preview.PrintDirect()
                    End If

                    ' (ここまでが印刷処理)

                    print_preview.Dispose()
                    print_preview = Nothing

                End If

                'D06_JYU_HDへの書き込み
                If UpdateFl_DENHA_FL(PO_ErrMsg) < 0 Then
                    ' A failed flag update stops the remaining documents. The update runs for
                    ' every processed document, even one with no pages, and each run sets DENHA_FL
                    ' = 1 again for the same rows of m_dtPrintOn.
                    Exit Try
                End If

            Next


            PrintJikko_DL10 = 0

        Catch ex As Exception
            ' Every handler in the module builds its message the same way: the exception text,
            ' then the module type and the current method, both taken from frame 0 of a new stack
            ' trace.
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString + vbNewLine + st.GetMethod().Name
        Finally

            'デフォルトプリンタを戻す
            FK01_SetDefaultPrinter(gstrDefaultPrinterNm)

            ' The default printer is restored on every exit path, because each document changed
            ' it. The progress window is closed here for exits that skipped the earlier close,
            ' such as a document with no pages or an error.
            Try
                If Not m_frmSyori Is Nothing Then
                    FK01_FncToTopGamen(PI_OwnerForm.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

        End Try
    End Function

    ' 即時発行有の場合、印刷データを取得する
    Private Function SokudenSyori(PI_Sokuden_JdataNo As Integer, ByRef PO_ErrMsg As String) As Integer
        ' Returns 0 only when the order has at least one row; zero rows end with -255 and an empty
        ' PO_ErrMsg.
        SokudenSyori = -255

        Try
            PO_ErrMsg = ""

            ' 条件初期化
            m_Joken.Initialize()

            'チェックマークコントロールを動的に生成
            m_chkInsatuOn(0) = New Ctl_ColorCheck
            m_chkInsatuOn(1) = New Ctl_ColorCheck
            m_chkInsatuOn(2) = New Ctl_ColorCheck
            m_chkInsatuOn(3) = New Ctl_ColorCheck

            ' ReadIni_DL10 needs the four controls just created because it sets their Checked
            ' state from the ini switches; those states later decide which documents
            ' CheckZenkaiPritner keeps.
            ReadIni_DL10()

            ' Set after Initialize, which resets it to 0; GetData and SubMakeJokenSql switch to
            ' single-order mode on this nonzero value.
            m_Joken.SokudenJDataNo = PI_Sokuden_JdataNo

            If GetData(PO_ErrMsg) < 0 Then
                Exit Try
            End If

            ' Clone copies only the columns, so m_dtPrintOn starts empty with the same schema and
            ' receives just the rows imported below.
            m_dtPrintOn = m_dtDenpyo.Clone

            ' Takes this order's rows from the query result and reorders them by LINE_NO before
            ' they are copied.
            Dim aryDr() As DataRow = m_dtDenpyo.Select("JDATA_NO = '" & m_Joken.SokudenJDataNo & "'", "LINE_NO ASC ")

            If aryDr.Length = 0 Then
                Exit Try
            End If

            Dim ix As Integer
            For ix = 0 To aryDr.Length - 1
                m_dtPrintOn.ImportRow(aryDr(ix))

            Next ix

            SokudenSyori = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString + vbNewLine + st.GetMethod().Name

        End Try

    End Function

    ' データ取得
    Public Function GetData(ByRef PO_ErrMsg As String) As Integer
        Dim sql As StringBuilder = New StringBuilder()
        ' Returns 0 with m_ds and m_dtDenpyo replaced, or -255 with a message; on failure m_ds is
        ' already a new empty set while m_dtDenpyo keeps its previous table.
        GetData = -255

        Try
            PO_ErrMsg = ""

            ' Same width-9 padding as PrintJikko_DL10. It is needed here because Initialize reset
            ' the bounds to empty in the immediate run; already padded values pass through
            ' unchanged.
            m_Joken.JyuNoFr = String.Format("{0, " & 9 & "}", m_Joken.JyuNoFr)
            m_Joken.JyuNoTo = String.Format("{0, " & 9 & "}", m_Joken.JyuNoTo)

            sql.Length = 0
            ' The outer SELECT DISTINCT over both branches removes identical rows. The outer WHERE
            ' JMEI_SEQ <> 0 drops rows whose order-line join found nothing, because IsNull turned
            ' the missing JMEI_SEQ into 0.
            sql.AppendLine("SELECT DISTINCT * FROM (")

            Dim i As Integer
            ' Two passes build a UNION ALL. Pass 0 gives one row per shipping record, joined to
            ' its own order line (GYO_SYU_FL 0) and the matching base-fee line (GYO_SYU_FL 1).
            ' Pass 1 adds, for each shipping record, every line of the same order with DENKU_CD
            ' '490'; its pass-0-only columns are fixed to 0 or empty so both branches have the
            ' same columns.
            For i = 0 To 1

                If i = 1 Then
                    sql.AppendLine("UNION ALL ")
                End If

                sql.AppendLine("(")
                sql.AppendLine("SELECT ")
                If i = 1 Then
                    ' Fixed 0, so pass-1 rows differ only in columns taken from the shipping
                    ' record, and DISTINCT merges those that match.
                    sql.AppendLine(" 0 AS SYUKKA_DATA_NO, ")
                Else
                    sql.AppendLine(" SYUKKA.SYUKKA_DATA_NO, ")
                End If
                sql.AppendLine(" SYUKKA.JDATA_NO, ")
                sql.AppendLine(" SYUKKA.TOKSK_CD, ")
                sql.AppendLine(" SYUKKA.GENBA_CD, ")
                sql.AppendLine(" SYUKKA.HAIT_YMD, ")
                sql.AppendLine(" SYUKKA.JYU_NO, ")
                sql.AppendLine(" IsNull(TK.TOKSK_RM, '') AS TOKSK_RM, ")
                ' A missing customer flag yields 1 in this column, but the WHERE tests
                ' TK.NHN_PRN_FL itself, and a NULL fails the <> 0 test there, so shipping rows
                ' without a customer row are excluded.
                sql.AppendLine(" IsNull(TK.NHN_PRN_FL, " & 1 & ") AS NHN_PRN_FL, ")
                sql.AppendLine(" IsNull(TK.KEISYO_NM, '') AS TOKSK_KEISYO_NM, ")
                sql.AppendLine(" IsNull(TK.ADR1, '') AS TOKSK_ADR1, ")
                sql.AppendLine(" IsNull(TK.ADR2, '') AS TOKSK_ADR2, ")
                sql.AppendLine(" IsNull(TK.POST_NO, '') AS TOKSK_POST_NO, ")
                sql.AppendLine(" IsNull(TK.TELNO, '') AS TOKSK_TELNO, ")
                sql.AppendLine(" IsNull(JH.TOKSK_NM1, '') AS TOKSK_NM1, ")
                sql.AppendLine(" IsNull(JH.TOKSK_NM2, '') AS TOKSK_NM2, ")
                sql.AppendLine(" IsNull(JH.GENBA_NM1, '') AS GENBA_NM1, ")
                sql.AppendLine(" IsNull(JH.GENBA_NM2, '') AS GENBA_NM2, ")
                sql.AppendLine(" IsNull(JH.POST_NO, '') AS POST_NO, ")
                sql.AppendLine(" IsNull(JH.ADR1, '') AS ADR1, ")
                sql.AppendLine(" IsNull(JH.ADR2, '') AS ADR2, ")
                sql.AppendLine(" IsNull(JH.TELNO, '') AS TELNO, ")
                sql.AppendLine(" IsNull(JH.GOTANTOU, '') AS GOTANTOU, ")
                sql.AppendLine(" IsNull(JH.HAIT_TIME, '') AS HAIT_TIME, ")
                sql.AppendLine(" IsNull(JH.TEKI_NM, '') AS TEKI_NM, ")
                sql.AppendLine(" IsNull(JH.TOKSK_TNO, '') AS TOKSK_TNO, ")
                sql.AppendLine(" IsNull(JB.JMEI_SEQ,  0) AS JMEI_SEQ, ")
                sql.AppendLine(" IsNull(JB.LINE_NO,  0) AS LINE_NO, ")
                sql.AppendLine(" IsNull(JB.DENKU_CD, '') AS DENKU_CD, ")
                sql.AppendLine(" IsNull(JB.HIN_CD,  '') AS HIN_CD, ")
                sql.AppendLine(" IsNull(JB.HIN_NM1,  '') AS HIN_NM1, ")
                sql.AppendLine(" IsNull(JB.KIKAKU, '') AS KIKAKU, ")
                sql.AppendLine(" IsNull(JB.SUR, 0) AS SUR, ")
                sql.AppendLine(" IsNull(JB.TANKA, 0) AS TANKA, ")
                sql.AppendLine(" IsNull(JB.BIKOU, '') AS BIKOU, ")
                sql.AppendLine(" IsNull(CO.KAISYA_NM, '') AS KAISYA_NM, ")
                sql.AppendLine(" IsNull(JG.JIGYOU_NM, '') AS JIGYOU_NM, ")
                sql.AppendLine(" IsNull(JG.PRINT_MOJI1, '') AS PRINT_MOJI1, ")
                sql.AppendLine(" IsNull(JG.PRINT_MOJI2, '') AS PRINT_MOJI2, ")
                sql.AppendLine(" IsNull(JG.PRINT_MOJI3, '') AS PRINT_MOJI3, ")
                sql.AppendLine(" IsNull(HNS.HIN_SYU_BNR, 0) AS HIN_SYU_BNR, ")
                sql.AppendLine(" IsNull(JH.START_YMD, '') AS START_YMD, ")
                ' Only pass 0 joins one specific line per shipping record, so only it reads the
                ' base price, unit weight and customer-specific product code and name; pass 1
                ' supplies 0 or empty in the same columns.
                If i = 0 Then
                    sql.AppendLine(" IsNull(JB_Kihon.TANKA, 0) AS KIHON_TANKA, ")
                    sql.AppendLine(" IsNull(HN.TANI_JUR, 0) AS TANI_JUR, ")
                    sql.AppendLine(" IsNull(INS.OUTHIN_CD, '') AS OUTHIN_CD, ")
                    sql.AppendLine(" IsNull(INS.HIN_NM, '') AS OUTHIN_NM1, ")
                Else
                    sql.AppendLine(" 0 AS KIHON_TANKA, ")
                    sql.AppendLine(" 0 AS TANI_JUR, ")
                    sql.AppendLine(" '' AS OUTHIN_CD, ")
                    sql.AppendLine(" '' AS OUTHIN_NM1, ")
                End If

                sql.AppendLine(" IsNull(TN.TAN_NM, '') AS TAN_NM, ")
                sql.AppendLine(" IsNull(TN.TAN_RM, '') AS TAN_RM, ")
                sql.AppendLine(" IsNull(INP.TAN_RM, '') AS INPMAN_RM ")
                sql.AppendLine("FROM ")
                sql.AppendLine(" D08_SYUKKA AS SYUKKA ")
                sql.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON SYUKKA.TOKSK_CD = TK.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")
                If i = 0 Then
                    sql.AppendLine(" LEFT JOIN D07_JYU_BD AS JB ON SYUKKA.JDATA_NO = JB.JDATA_NO AND SYUKKA.JMEI_SEQ = JB.JMEI_SEQ AND  JB.GYO_SYU_FL = " & 0 & " AND JB.KAISYA_CD = '" & gstrKaiCd & "' ")
                    sql.AppendLine(" LEFT JOIN D07_JYU_BD AS JB_Kihon ON SYUKKA.JDATA_NO = JB_Kihon.JDATA_NO AND SYUKKA.JMEI_SEQ = JB_Kihon.JMEI_SEQ AND  JB_Kihon.GYO_SYU_FL = " & 1 & " AND JB_Kihon.KAISYA_CD = '" & gstrKaiCd & "' ")
                Else
                    ' Joined on JDATA_NO alone, so one shipping record can match several '490'
                    ' lines and produce several rows before DISTINCT.
                    sql.AppendLine(" LEFT JOIN D07_JYU_BD AS JB ON SYUKKA.JDATA_NO = JB.JDATA_NO AND  JB.GYO_SYU_FL = " & 0 & " AND JB.DENKU_CD = '490' AND JB.KAISYA_CD = '" & gstrKaiCd & "' ")
                End If
                ' The order header is reached through the line, so when the line join fails the
                ' header columns are empty too, and the outer JMEI_SEQ <> 0 drops that row.
                sql.AppendLine(" LEFT JOIN D06_JYU_HD AS JH ON JB.JDATA_NO = JH.JDATA_NO AND JH.KAISYA_CD = '" & gstrKaiCd & "' ")
                ' Joined on the company code alone, which adds the same company name to every row.
                sql.AppendLine(" LEFT JOIN M02_KAISYA AS CO ON CO.KAISYA_CD = '" & gstrKaiCd & "' ")
                sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = JH.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
                sql.AppendLine(" LEFT JOIN M29_TANTO AS INP ON INP.TAN_CD = SYUKKA.INPMAN AND INP.KAISYA_CD = '" & gstrKaiCd & "' ")
                sql.AppendLine(" LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = SYUKKA.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
                sql.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS ON HNS.HIN_SYU_CD = JB.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")

                ' 得意先商品印字データにも出荷データのデータキーがあるとき勝手に結合してくるため、条件を追加
                ' 修正日：2019-01-23
                sql.AppendLine(" LEFT JOIN M09_TOKSK_HIN_INSATU AS INS ON INS.TOKSK_CD = SYUKKA.TOKSK_CD AND INS.HIN_CD = SYUKKA.HIN_CD AND INS.KAISYA_CD = '" & gstrKaiCd & "' ")

                sql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = JH.JIGYOU_CD AND JG.KAISYA_CD = '" & gstrKaiCd & "' ")

                ' 抽出条件設定
                SubMakeJokenSql(PO_ErrMsg)

                ' m_JokenSql is rebuilt the same way on each pass because SubMakeJokenSql clears
                ' it first. Its result is not checked, and its trailing AND joins onto the two
                ' fixed conditions below.
                sql.AppendLine("WHERE ")
                sql.Append(m_JokenSql)
                sql.AppendLine(" TK.NHN_PRN_FL <> " & 0 & " AND ")
                sql.AppendLine(" SYUKKA.KAISYA_CD = '" + gstrKaiCd + "' ")
                sql.AppendLine(")")

            Next

            sql.AppendLine(") AS A ")
            sql.AppendLine("WHERE ")
            sql.AppendLine(" JMEI_SEQ <> 0")
            sql.AppendLine(" ORDER BY ")
            ' Single-order runs sort by order number and line; filtered runs put the latest
            ' delivery date first.
            If m_Joken.SokudenJDataNo <> 0 Then
                sql.AppendLine(" A.JYU_NO, A.LINE_NO, A.SYUKKA_DATA_NO ")
            Else
                sql.AppendLine(" A.HAIT_YMD DESC, A.JYU_NO, A.LINE_NO, A.SYUKKA_DATA_NO")
            End If

            m_ds = New DataSet

            ' The table name Denpyo is the key used to read the result back into m_dtDenpyo.
            If gcnnMain.ExecuteAdapter(sql.ToString, m_ds, "Denpyo") < 0 Then
                ' 取得失敗
                PO_ErrMsg = "伝票データの読み込みに失敗しました"
                Exit Try
            End If

            m_dtDenpyo = m_ds.Tables("Denpyo")

            GetData = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString + vbNewLine + st.GetMethod().Name

        End Try
    End Function

#Region "エクセル印刷処理"

    ' SQL文字列リテラル用のエスケープ
    Private Function SqlStr(PI_Val As String) As String
        ' Doubles single quotes so the value can sit inside a quoted SQL literal, e.g. O'Neil
        ' becomes O''Neil; Nothing becomes an empty string. Percent and underscore are left as
        ' they are, so inside LIKE clauses they still act as wildcards.
        If PI_Val Is Nothing Then Return ""
        Return PI_Val.Replace("'", "''")
    End Function

    ' 抽出条件
    Private Function SubMakeJokenSql(ByRef PO_ErrMsg As String) As Integer
        ' Cleared first so the two calls from GetData's passes do not stack the same clauses
        ' twice.
        m_JokenSql.Length = 0
        ' Only the filter branch sets 0. In single-order mode the function returns -255 although
        ' m_JokenSql is complete, and GetData does not look at the result.
        SubMakeJokenSql = -255

        With m_Joken

            ' Added in both modes: only products whose NOUHIN_PRIN_FL is 1 are printed, and a NULL
            ' from an unmatched product fails this test.
            m_JokenSql.AppendLine(" HN.NOUHIN_PRIN_FL = " & 1 & " AND ")

            ' In single-order mode the order number is the only optional condition; issued state,
            ' dates and every other filter are ignored.
            If .SokudenJDataNo <> 0 Then
                ' 修正日：2019-02-05
                m_JokenSql.AppendLine(" SYUKKA.JDATA_NO = " & .SokudenJDataNo & " AND ")

            Else
                ' enmHakkoKbn.All matches no Case and adds nothing, so issued and unissued orders
                ' both pass.
                Select Case .HakkoKbn
                    Case enmHakkoKbn.Yet
                        ' 発行済フラグ = 0
                        m_JokenSql.AppendLine(" JH.DENHA_FL = 0 AND ")

                    Case enmHakkoKbn.Already
                        ' 発行済フラグ = 1
                        m_JokenSql.AppendLine(" JH.DENHA_FL = 1 AND ")

                End Select

                ' Delivery dates are compared as string literals against HAIT_YMD; an empty bound
                ' leaves that side open.
                If .HaitYmdFr <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.HAIT_YMD >= '" & SqlStr(.HaitYmdFr) & "' AND ")
                End If
                If .HaitYmdTo <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.HAIT_YMD <= '" & SqlStr(.HaitYmdTo) & "' AND ")
                End If

                If .TokskCd <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.TOKSK_CD = '" & SqlStr(.TokskCd) & "' AND ")
                End If

                If .GenbaNm_Like <> "" Then
                    ' Matches when either name part contains the text, case-insensitive through
                    ' LOWER on both sides; the OR is bracketed so it stays inside the surrounding
                    ' ANDs.
                    m_JokenSql.AppendLine(" (LOWER(JH.GENBA_NM1) LIKE LOWER('%" & SqlStr(.GenbaNm_Like) & "%') OR " &
                                              " LOWER(JH.GENBA_NM2) LIKE LOWER('%" & SqlStr(.GenbaNm_Like) & "%')) AND ")
                End If

                ' The formatted day gets 00:00:00 on the lower bound and 23:59:59 on the upper, so
                ' both bound days are included whole.
                If .ChgYmdFr <> "" Then
                    m_JokenSql.AppendLine(" JH.CHG_YMD >= '" & SqlStr(Com06_DayFmt(.ChgYmdFr)) & " 00:00:00' AND ")
                End If

                If .ChgYmdTo <> "" Then
                    m_JokenSql.AppendLine(" JH.CHG_YMD <= '" & SqlStr(Com06_DayFmt(.ChgYmdTo)) & " 23:59:59' AND ")
                End If

                ' Trim is needed because the bounds were padded to 9 characters: an empty entry is
                ' nine spaces and must still count as empty. The padded text, not the trimmed one,
                ' goes into the comparison.
                If .JyuNoFr.Trim <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.JYU_NO >= '" & SqlStr(.JyuNoFr) & "' AND ")
                End If
                If .JyuNoTo.Trim <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.JYU_NO <= '" & SqlStr(.JyuNoTo) & "' AND ")
                End If

                If .DenYmdFr <> "" Then
                    m_JokenSql.AppendLine(" JH.DEN_YMD >= '" & SqlStr(.DenYmdFr) & "' AND ")
                End If
                If .DenYmdTo <> "" Then
                    m_JokenSql.AppendLine(" JH.DEN_YMD <= '" & SqlStr(.DenYmdTo) & "' AND ")
                End If

                If .JigyouCd <> "" Then
                    m_JokenSql.AppendLine(" JH.JIGYOU_CD = '" & SqlStr(.JigyouCd) & "' AND ")
                End If

                If .BukaCd <> "" Then
                    m_JokenSql.AppendLine(" JH.BUKA_CD = '" & SqlStr(.BukaCd) & "' AND ")
                End If

                If .TanCd <> "" Then
                    m_JokenSql.AppendLine(" JH.TAN_CD = '" & SqlStr(.TanCd) & "' AND ")
                End If

                If .Tekiyou_Like <> "" Then
                    m_JokenSql.AppendLine(" LOWER(JH.TEKI_NM) LIKE LOWER('%" & SqlStr(.Tekiyou_Like) & "%') AND ")
                End If

                If .TokskTno <> "" Then
                    ' Exact but case-insensitive match on the customer order number.
                    m_JokenSql.AppendLine(" LOWER(JH.TOKSK_TNO) = LOWER('" & SqlStr(.TokskTno) & "') AND ")
                End If

                If .HinCd <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.HIN_CD = '" & SqlStr(.HinCd) & "' AND ")
                End If

                If .HinNm_Like <> "" Then
                    m_JokenSql.AppendLine(" (LOWER(SYUKKA.HIN_NM1) LIKE LOWER('%" & SqlStr(.HinNm_Like) & "%')) AND ")

                End If

                If .Kenmei_Like <> "" Then
                    m_JokenSql.AppendLine(" (LOWER(JH.KENMEI) LIKE LOWER('%" & SqlStr(.Kenmei_Like) & "%')) AND ")
                End If

                If .Bikou_Like <> "" Then
                    ' Tests the remark of the joined order line, so in pass 1 it filters on the
                    ' '490' line, not on the shipping record's own line.
                    m_JokenSql.AppendLine(" (LOWER(JB.BIKOU) LIKE LOWER('%" & SqlStr(.Bikou_Like) & "%')) AND ")
                End If

                ' 入力者
                If .Inpman <> "" Then
                    m_JokenSql.AppendLine(" SYUKKA.INPMAN = '" & SqlStr(.Inpman) & "' AND ")
                End If

                SubMakeJokenSql = 0
            End If
        End With
    End Function

    ' 納品書フラグの更新
    Private Function UpdateFl_DENHA_FL(ByRef PO_ErrMsg As String) As Integer
        ' Sets DENHA_FL = 1 on the header of every order in m_dtPrintOn inside one transaction. It
        ' returns 0 only after Commit, and any failure rolls back every header already updated in
        ' this call; an empty m_dtPrintOn commits an empty transaction and returns 0.
        Dim sql As StringBuilder = New StringBuilder()
        Dim cErr As Com01Def.Com01Err
        ' vbErr stays -255 until Commit; together with tranOpen it tells the Finally whether to
        ' roll back.
        Dim vbErr As Integer = -255
        Dim tranOpen As Boolean = False
        Try
            PO_ErrMsg = ""

            ' トランザクション開始
            cErr = gcnnMain.BeginTrans()
            If cErr <> Com01Def.Com01Err.OK Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            tranOpen = True

            For i As Integer = 0 To m_dtPrintOn.Rows.Count - 1

                Dim dr As DataRow = m_dtPrintOn.Rows(i)

                ' One header read and update per run of equal JDATA_NO. If an order's rows were
                ' not adjacent, the same header would be read and updated again.
                If i = 0 OrElse CInt(dr("JDATA_NO")) <> CInt(m_dtPrintOn.Rows(i - 1)("JDATA_NO")) Then

                    sql.Length = 0
                    ' Reads the header through ExecuteAdapter, whose result code separates a
                    ' locked row, Inv (reported as deleted) and other failures; each of these
                    ' stops the whole update with the order number in the message.
                    sql.AppendLine("SELECT CNTER FROM D06_JYU_HD WHERE JDATA_NO = " & CInt(dr("JDATA_NO")) & " AND KAISYA_CD = '" & gstrKaiCd & "'")

                    Dim dsLOCK As DataSet = New DataSet

                    ' SELECT実行
                    cErr = gcnnMain.ExecuteAdapter(sql.ToString, dsLOCK, "")

                    Select Case cErr
                        Case Com01Def.Com01Err.LockErr
                            PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません" & "　（受注データ　受注No= " & CStr(dr("JYU_NO")) & "）"
                            Exit Try
                        Case Com01Def.Com01Err.OK
                        Case Com01Def.Com01Err.Inv
                            PO_ErrMsg = "他の端末または他の処理により削除されています" & "　（受注データ　受注No= " & CStr(dr("JYU_NO")) & "）"
                            Exit Try
                        Case Else
                            PO_ErrMsg = "受注データのロックに失敗しました" & "　（受注データ　受注No= " & CStr(dr("JYU_NO")) & "）"
                            Exit Try
                    End Select
                    dsLOCK.Dispose()
                    dsLOCK = Nothing

                    '### 1705 STr ###
                    sql.Length = 0
                    sql.AppendLine("UPDATE D06_JYU_HD SET DENHA_FL = 1 WHERE JDATA_NO = " & CInt(dr("JDATA_NO")) & " AND KAISYA_CD = '" & gstrKaiCd & "'")


                    ' 更新
                    cErr = gcnnMain.RunSql(sql.ToString, 0)
                    If cErr <> Com01Def.Com01Err.OK Then
                        ' 取得失敗
                        PO_ErrMsg = "納品書発行フラグの更新に失敗しました" & "（受注ヘッダ　受注No= " & CStr(dr("JYU_NO")) & "）"
                        Exit Try
                    End If
                    '### 1705 End ###
                End If
            Next
            ' トランザクション確定
            gcnnMain.Commit()
            ' Cleared after Commit so the Finally does not roll back a committed transaction.
            tranOpen = False

            ' ここまで来れば大丈夫
            vbErr = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString + vbNewLine + st.GetMethod().Name
        Finally
            ' 正常に終了していない場合

            If vbErr <> 0 And tranOpen Then
                ' ロールバック
                gcnnMain.RollBack()
                tranOpen = False
            End If
        End Try

        Return vbErr
    End Function

    ' 運用情報の特定のINFO KEY(UPDATE_FLが1)を読み込み
    Public Sub ReadUnyo_Kyoyu()
        ' Loads four shared settings stored under D06. Each string is converted implicitly to the
        ' field's type, e.g. "1" becomes enmInjiDecimalZero.Zero and "True" becomes True. A value
        ' that does not convert, such as an empty string, throws inside its own Try and leaves
        ' that field as it was, so the remaining settings still load.
        Dim Biko As String = ""

        Try

            Dim val As String = ""
            FK01_GetUnyoInfoOne("D06", "", "SUR_INJI_DEC_ZERO", val, Biko, "", "", "")
            Try
                m_Joken.SurInjiDecZero = val
            Catch ex As Exception
            End Try

            val = ""
            FK01_GetUnyoInfoOne("D06", "", "TANKA_INJI_DEC_ZERO", val, Biko, "", "", "")
            Try
                m_Joken.TankaInjiDecZero = val
            Catch ex As Exception
            End Try


            val = ""
            FK01_GetUnyoInfoOne("D06", "", "INJI_TANKA", val, Biko, "", "", "")
            Try
                m_Joken.Inji_Tanka = val
            Catch ex As Exception
            End Try


            val = ""
            FK01_GetUnyoInfoOne("D06", "", "INJI_KIHON", val, Biko, "", "", "")
            Try
                m_Joken.Inji_Kihon = val
            Catch ex As Exception
            End Try

        Catch ex As Exception
            '取得に失敗してもエラーにしない
        End Try

        Return
    End Sub

    ' 運用情報の特定のINFO KEY(UPDATE_FLが1)へ書き込み
    Public Sub WriteUnyo_Kyoyu()
        ' Writes the same four settings in the form ReadUnyo_Kyoyu converts back: the enums as
        ' their integer text 0, 1 or 2, and the flags as True or False. Failures are ignored.
        Dim Biko As String = ""

        Try
            FK01_WriteUnyoInfo("D06", "", "SUR_INJI_DEC_ZERO", CInt(m_Joken.SurInjiDecZero).ToString, Biko, True, True, "", "", "", "")
            FK01_WriteUnyoInfo("D06", "", "TANKA_INJI_DEC_ZERO", CInt(m_Joken.TankaInjiDecZero).ToString, Biko, True, True, "", "", "", "")
            FK01_WriteUnyoInfo("D06", "", "INJI_TANKA", m_Joken.Inji_Tanka.ToString, Biko, True, True, "", "", "", "")
            FK01_WriteUnyoInfo("D06", "", "INJI_KIHON", m_Joken.Inji_Kihon.ToString, Biko, True, True, "", "", "", "")

        Catch ex As Exception
            '書き込みに失敗してもエラーにしない
        End Try

        Return
    End Sub

#End Region

#Region "印刷処理"

    ' データセット、印刷実行
    Private Function PrintData(ByRef PO_ErrMsg As String) As Integer

        ' preline is the detail row on the current page (0 up to maxLine), pageNo is the page
        ' within the current order, and zuSum is the order's total weight.
        Dim preline As Integer
        Dim lineNo As Integer
        Dim pageNo As Integer
        Dim zuSum As Decimal
        Dim maxLine As Integer
        ' Returns 0 after the report ends, or -255 on error or cancel; in every case the Finally
        ' closes the page and the report.
        PrintData = -255

        Try
            PO_ErrMsg = ""

            'バーの初期化
            If m_frmSyori IsNot Nothing Then
                ' The bar's total is every row of m_dtPrintOn, including rows this document skips,
                ' because CountUp runs for each row.
                m_frmSyori.SetBarValue(m_dtPrintOn.Rows.Count, 0, 0)
            End If

            ' 明細設定
            Select Case m_nowDocNm
                Case C_DOCUMENT_TITLE_NOUHIN_SEI
                    maxLine = C_DSN_MEISAI_CNT_NOUHIN
                Case C_DOCUMENT_TITLE_NOUHIN_HIKAE
                    maxLine = C_DSN_MEISAI_CNT_NOUHIN
                Case C_DOCUMENT_TITLE_SYUKKA
                    maxLine = C_DSN_MEISAI_CNT_SYUKKA
                Case C_DOCUMENT_TITLE_JURYO
                    maxLine = C_DSN_MEISAI_CNT_JURYO
            End Select


            With m_XlsxReport1

                ' The report is rebuilt from the design file for every document, under the
                ' document title that PrintJikko_DL10 later uses to fetch it.
                .FileName = gstrXlsDirNm & "\" & m_ExcelTemplateNm
                .Report.Start(m_nowDocNm)
                .Report.File()

                ' DBデータのループ
                For i As Integer = 0 To m_dtPrintOn.Rows.Count - 1

                    Dim dr As DataRow = m_dtPrintOn.Rows(i)

                    ' Shipping instructions and receipts leave out lines with DENKU_CD 412 or 422
                    ' entirely: no cell is written and preline does not advance, though the
                    ' progress count still does.
                    If Not ((m_nowDocNm = C_DOCUMENT_TITLE_SYUKKA OrElse m_nowDocNm = C_DOCUMENT_TITLE_JURYO) _
                                    AndAlso (CStr(dr("DENKU_CD")).Trim = "412" OrElse CStr(dr("DENKU_CD")).Trim = "422")) Then

                        '特定伝票の違う明細行印字時の改ページ
                        If (i = 0 OrElse (CInt(dr("JDATA_NO")) <> CInt(m_dtPrintOn.Rows(i - 1)("JDATA_NO")))) Then

                            If i <> 0 Then
                                ' 前の伝票の総重量
                                .Cell("**総重量", 0, 0).Value = zuSum
                                Select Case m_nowDocNm
                                    Case C_DOCUMENT_TITLE_NOUHIN_SEI, C_DOCUMENT_TITLE_NOUHIN_HIKAE, C_DOCUMENT_TITLE_JURYO
                                        If preline >= maxLine Then
                                            pageNo += 1
                                            MakeNewPage(pageNo, m_dtPrintOn.Rows(i - 1))
                                            preline = 0
                                        End If
                                End Select
                            End If

                            ' Each order restarts its page number at 1 and its weight total at 0,
                            ' and opens a page with its own header data.
                            lineNo = 1
                            zuSum = 0
                            pageNo = 1
                            MakeNewPage(pageNo, dr)
                            preline = 0
                        Else
                            ' Same order continuing: after maxLine detail rows, the next row
                            ' starts page pageNo + 1 with header fields from this row.
                            If preline >= maxLine Then
                                pageNo += 1
                                MakeNewPage(pageNo, dr)
                                preline = 0
                            End If
                        End If

                        ' 商品コード
                        If CStr(dr("OUTHIN_CD")).Trim = "" Then
                            ' The customer-specific code from M09_TOKSK_HIN_INSATU replaces the
                            ' own product code when present; pass-1 rows always carry an empty
                            ' one.
                            .Cell("**商品コード", 0, preline).Value = CStr(dr("HIN_CD"))
                        Else
                            .Cell("**商品コード", 0, preline).Value = CStr(dr("OUTHIN_CD"))
                        End If


                        ' 品名１＋単品管理番号
                        If CStr(dr("OUTHIN_NM1")).Trim = "" Then
                            ' The customer-specific name replaces HIN_NM1 in the same way, and
                            ' KIKAKU is appended after a space in both cases.
                            .Cell("**品名１＋単品管理番号", 0, preline).Value = CStr(dr("HIN_NM1")) & " " & CStr(dr("KIKAKU"))
                        Else
                            .Cell("**品名１＋単品管理番号", 0, preline).Value = CStr(dr("OUTHIN_NM1")) & " " & CStr(dr("KIKAKU"))
                        End If

                        ' 数量
                        If CDec(dr("SUR")) <> 0 Then
                            ' Quantity is written only when nonzero, so a zero quantity leaves the
                            ' cell unwritten.
                            Select Case m_Joken.SurInjiDecZero
                                Case enmInjiDecimalZero.Zero
                                    .Cell("**数量", 0, preline).Value = ToCurrency(ToEffectiveDigit_Zero(dr("SUR").ToString, gKetaSUR_SYOSU_DISP))

                                Case enmInjiDecimalZero.Space
                                    .Cell("**数量", 0, preline).Value = ToCurrency(ToEffectiveDigit(dr("SUR").ToString, gKetaSUR_SYOSU_DISP))

                                ' Nasi trims trailing zeros and then a trailing point from the
                                ' formatted text, so 12.50 becomes 12.5 and 12.00 becomes 12. With
                                ' 0 display decimals the trim is skipped, because text such as 120
                                ' has no point and would lose a real digit, becoming 12.
                                Case Else
                                    If gKetaSUR_SYOSU_DISP = 0 Then
                                        .Cell("**数量", 0, preline).Value = ToCurrency(ToEffectiveDigit_Zero(dr("SUR").ToString, gKetaSUR_SYOSU_DISP))
                                    Else
                                        .Cell("**数量", 0, preline).Value = ToCurrency(ToEffectiveDigit_Zero(dr("SUR").ToString, gKetaSUR_SYOSU_DISP)).TrimEnd("0"c).TrimEnd("."c)

                                    End If
                            End Select
                        End If

                        ' 備考
                        .Cell("**備考", 0, preline).Value = CStr(dr("BIKOU"))

                        If m_nowDocNm = C_DOCUMENT_TITLE_SYUKKA Then
                            ' メニュー別重量印字
                            If CDec(dr("SUR")) <> 0 AndAlso CDec(dr("TANI_JUR")) <> 0 Then
                                ' Only when both quantity and unit weight are nonzero: the line
                                ' weight is their product rounded to the weight display decimals,
                                ' and the rounded value is added to zuSum so the total matches the
                                ' printed lines. On other documents zuSum stays 0, and the
                                ' total-weight cell receives 0.
                                Dim dblZu As Decimal = COM07_RoundDecimal(CDec(dr("SUR")) * CDec(dr("TANI_JUR")), gKetaJUR_SYOSU_DISP, Com07_RoundKbn.UpDown, False)
                                .Cell("**重量", 0, preline).Value = ToCurrency(ToEffectiveDigit_Zero(dblZu.ToString, gKetaJUR_SYOSU_DISP))
                                zuSum += dblZu

                            End If

                        Else
                            ' 単価印字
                            If m_Joken.Inji_Tanka Then
                                ' Uses the same three format modes as quantity but with the price
                                ' decimals. A zero price still writes an empty string to the cell,
                                ' unlike a zero quantity, which is not written.
                                Dim val As String = ""
                                If CDec(dr("TANKA")) <> 0 Then
                                    Select Case m_Joken.TankaInjiDecZero
                                        Case enmInjiDecimalZero.Zero
                                            val = ToCurrency(ToEffectiveDigit_Zero(dr("TANKA").ToString, gKetaTANKA_SYOSU_DISP))

                                        Case enmInjiDecimalZero.Space
                                            val = ToCurrency(ToEffectiveDigit(dr("TANKA").ToString, gKetaTANKA_SYOSU_DISP))

                                        Case Else
                                            If gKetaTANKA_SYOSU_DISP = 0 Then
                                                val = ToCurrency(ToEffectiveDigit_Zero(dr("TANKA").ToString, gKetaTANKA_SYOSU_DISP))
                                            Else
                                                val = ToCurrency(ToEffectiveDigit_Zero(dr("TANKA").ToString, gKetaTANKA_SYOSU_DISP)).TrimEnd("0"c).TrimEnd("."c)
                                            End If
                                    End Select
                                End If
                                .Cell("**単価", 0, preline).Value = val
                            End If

                            ' 基本料印字
                            If m_Joken.Inji_Kihon Then
                                ' The base fee follows the price format mode and price decimals;
                                ' only pass-0 rows can have a nonzero base price.
                                Dim val As String = ""
                                If CDec(dr("KIHON_TANKA")) <> 0 Then
                                    Select Case m_Joken.TankaInjiDecZero
                                        Case enmInjiDecimalZero.Zero
                                            val = ToCurrency(ToEffectiveDigit_Zero(dr("KIHON_TANKA").ToString, gKetaTANKA_SYOSU_DISP))

                                        Case enmInjiDecimalZero.Space
                                            val = ToCurrency(ToEffectiveDigit(dr("KIHON_TANKA").ToString, gKetaTANKA_SYOSU_DISP))

                                        Case Else
                                            If gKetaTANKA_SYOSU_DISP = 0 Then
                                                val = ToCurrency(ToEffectiveDigit_Zero(dr("KIHON_TANKA").ToString, gKetaTANKA_SYOSU_DISP))
                                            Else
                                                val = ToCurrency(ToEffectiveDigit_Zero(dr("KIHON_TANKA").ToString, gKetaTANKA_SYOSU_DISP)).TrimEnd("0"c).TrimEnd("."c)
                                            End If
                                    End Select
                                End If
                                .Cell("**基本料", 0, preline).Value = val
                            End If
                        End If

                        'スキップする場合と商品行数が多いときのpreline加算
                        preline += 1
                        lineNo += 1
                    End If

                    ' DoEvents lets the progress window handle a cancel click between rows. A
                    ' cancel leaves through Exit Try, so the function returns -255 and
                    ' PrintJikko_DL10 stops all remaining documents.
                    If m_frmSyori IsNot Nothing Then
                        ' 処理中件数加算、表示、キャンセル処理
                        m_frmSyori.CountUp(0)
                        Windows.Forms.Application.DoEvents()

                        If m_frmSyori.CancelClicked Then
                            ' 中止
                            PO_ErrMsg = "処理を中止しました。"
                            Exit Try
                        End If
                    End If
                Next

                ' Total weight of the last order, which the loop writes only when a following
                ' order starts.
                .Cell("**総重量", 0, 0).Value = zuSum

                Select Case m_nowDocNm
                    Case C_DOCUMENT_TITLE_NOUHIN_SEI, C_DOCUMENT_TITLE_NOUHIN_HIKAE, C_DOCUMENT_TITLE_JURYO
                        ' Same extra header-only page for the last order; its header comes from
                        ' the last row of m_dtPrintOn, even when that row was skipped for this
                        ' document.
                        If preline >= maxLine Then
                            pageNo += 1
                            MakeNewPage(pageNo, m_dtPrintOn.Rows(m_dtPrintOn.Rows.Count - 1))
                            preline = 0
                        End If
                End Select
                .Report.End()
            End With

            PrintData = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString + vbNewLine + st.GetMethod().Name
        Finally
            ' 正常に終了していない場合
            Try
                ' MakeNewPage ends a page only when it starts the next one, so the last page is
                ' still open here. Each End is wrapped on its own so that a failure of one does
                ' not skip the other.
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
    ''' Starts a page and fills its header from PI_dr. The first page of a document (m_allPageCnt
    ''' becoming 1) has no page to end before it; every later call ends the previous page first. The
    ''' function always returns False, and its callers do not use the result.
    ''' </summary>
    Private Function MakeNewPage(PI_PageNo As Integer, PI_dr As DataRow) As Boolean
        MakeNewPage = False

        Dim shetNm As String = ""

        Dim maxLine As Integer
        With m_XlsxReport1
            m_allPageCnt += 1
            If m_allPageCnt <> 1 Then
                .Page.End()
            End If
            ' シート名
            Select Case m_nowDocNm
                Case C_DOCUMENT_TITLE_NOUHIN_SEI
                    shetNm = C_XLS_SHEET_NM_NOUHIN
                    maxLine = C_DSN_PAGEROW_NOUHIN
                Case C_DOCUMENT_TITLE_NOUHIN_HIKAE
                    ' The copy's sheet name has no constant and must match the sheet name in the
                    ' design file.
                    shetNm = "納品書_控"
                    maxLine = C_DSN_PAGEROW_NOUHIN
                Case C_DOCUMENT_TITLE_SYUKKA
                    shetNm = C_XLS_SHEET_NM_SYUKKA
                    maxLine = C_DSN_PAGEROW_SYUKKA
                Case C_DOCUMENT_TITLE_JURYO
                    shetNm = C_XLS_SHEET_NM_JURYO
                    maxLine = C_DSN_PAGEROW_JURYO
            End Select

            .Page.Start(shetNm, "1")
            .Page.Repeat(1, maxLine)

            ' PI_PageNo counts pages within the order, so every order starts again at 1.
            .Cell("**Page", 0, 0).Value = PI_PageNo
            ' 自社名
            .Cell("**自社名", 0, 0).Value = CStr(PI_dr("KAISYA_NM")).Trim
            ' 事業所名
            .Cell("**事業所名", 0, 0).Value = CStr(PI_dr("JIGYOU_NM")).Trim
            ' 印字文字１
            .Cell("**印字文字１", 0, 0).Value = CStr(PI_dr("PRINT_MOJI1"))
            ' 印字文字２
            .Cell("**印字文字２", 0, 0).Value = CStr(PI_dr("PRINT_MOJI2"))
            ' 印字文字３
            .Cell("**印字文字３", 0, 0).Value = CStr(PI_dr("PRINT_MOJI3"))
            ' 得意先_コード
            .Cell("**得意先_コード", 0, 0).Value = "(" & CStr(PI_dr("TOKSK_CD")).Trim & ")"
            ' 得意先_名称１＋２＋敬称
            .Cell("**得意先_名称１＋２＋敬称", 0, 0).Value = CStr(PI_dr("TOKSK_NM1")).Trim & " " & CStr(PI_dr("TOKSK_NM2")).Trim & " " & CStr(PI_dr("TOKSK_KEISYO_NM")).Trim
            ' Customer postal code, address, separate name lines and phone are filled only on the
            ' two delivery-note copies.
            If m_nowDocNm = C_DOCUMENT_TITLE_NOUHIN_HIKAE Or m_nowDocNm = C_DOCUMENT_TITLE_NOUHIN_SEI Then
                '納品書の場合
                ' 得意先_郵便番号
                .Cell("**得意先_郵便番号", 0, 0).Value = "〒" & CStr(PI_dr("TOKSK_POST_NO")).Trim & ""
                ' 得意先_住所１
                .Cell("**得意先_住所１", 0, 0).Value = CStr(PI_dr("TOKSK_ADR1")).Trim
                ' 得意先_住所２
                .Cell("**得意先_住所２", 0, 0).Value = CStr(PI_dr("TOKSK_ADR2")).Trim
                ' 得意先_名称１・名称２
                If CStr(PI_dr("TOKSK_NM2")).Trim = "" Then
                    ' A one-part name goes into the second name cell and leaves the first empty.
                    ' The site address and site name below follow the same rule.
                    .Cell("**得意先_名称２", 0, 0).Value = CStr(PI_dr("TOKSK_NM1")).Trim
                Else
                    .Cell("**得意先_名称１", 0, 0).Value = CStr(PI_dr("TOKSK_NM1")).Trim
                    .Cell("**得意先_名称２", 0, 0).Value = CStr(PI_dr("TOKSK_NM2")).Trim
                End If
                ' 得意先_TEL
                .Cell("**得意先_TEL", 0, 0).Value = CStr(PI_dr("TOKSK_TELNO"))
            End If
            ' 現場_住所１・住所２
            If CStr(PI_dr("ADR2")).Trim = "" Then
                .Cell("**現場_住所２", 0, 0).Value = CStr(PI_dr("ADR1")).Trim
            Else
                .Cell("**現場_住所１", 0, 0).Value = CStr(PI_dr("ADR1")).Trim
                .Cell("**現場_住所２", 0, 0).Value = CStr(PI_dr("ADR2")).Trim
            End If

            ' 現場_名称１・名称２
            If CStr(PI_dr("GENBA_NM2")).Trim = "" Then
                .Cell("**現場_名称２", 0, 0).Value = CStr(PI_dr("GENBA_NM1")).Trim
            Else
                .Cell("**現場_名称１", 0, 0).Value = CStr(PI_dr("GENBA_NM1")).Trim
                .Cell("**現場_名称２", 0, 0).Value = CStr(PI_dr("GENBA_NM2")).Trim
            End If

            ' 現場_コード
            If CStr(PI_dr("GENBA_CD")).Trim <> "" Then
                ' The site code is printed in brackets only when present, so an empty code leaves
                ' the cell unwritten instead of showing ().
                .Cell("**現場_コード", 0, 0).Value = "(" & CStr(PI_dr("GENBA_CD")).Trim & ")"
            End If

            If m_nowDocNm = C_DOCUMENT_TITLE_NOUHIN_HIKAE Or m_nowDocNm = C_DOCUMENT_TITLE_NOUHIN_SEI Then
                ' 現場_名称１＋２
                .Cell("**現場_名称１＋２", 0, 0).Value = CStr(PI_dr("GENBA_NM1")).Trim & " " & CStr(PI_dr("GENBA_NM2")).Trim
            End If

            ' 受注No
            .Cell("**受注No", 0, 0).Value = CStr(PI_dr("JYU_NO"))
            ' 配送日時
            .Cell("**配達日時", 0, 0).Value = Com06_DayFmt(CStr(PI_dr("HAIT_YMD"))) & " " & CStr(PI_dr("HAIT_TIME"))
            '開始日
            .Cell("**開始日", 0, 0).Value = Com06_DayFmt(CStr(PI_dr("START_YMD")))
            ' 担当者名
            .Cell("**担当者名", 0, 0).Value = CStr(PI_dr("TAN_NM")).Trim
            ' 受注担当者名
            If CStr(PI_dr("GOTANTOU")).Trim <> "" Then
                ' The honorific suffix is added only when a contact name exists.
                .Cell("**ご担当者名", 0, 0).Value = CStr(PI_dr("GOTANTOU")).Trim & " 様"
            End If
            'TEL
            .Cell("**現場TEL", 0, 0).Value = CStr(PI_dr("TELNO"))

            ' 摘要名
            .Cell("**摘要名", 0, 0).Value = CStr(PI_dr("TEKI_NM")).Trim
            ' 得意先_注文No
            If CStr(PI_dr("TOKSK_TNO")).Trim <> "" Then
                ' Label and number are written together, and only when a customer order number
                ' exists.
                .Cell("**ご注文No", 0, 0).Value = "ご注文No: " & CStr(PI_dr("TOKSK_TNO")).Trim
            End If

        End With

    End Function

    Private Sub XlsxReport1_Error(sender As Object, e As ReportErrorEventArgs) Handles m_XlsxReport1.Error

        ' Every report error is passed, with the report object, to Com02_JudgeVBReportError.
        Com02_JudgeVBReportError(m_XlsxReport1, e)

    End Sub

    ''' <summary>
    ''' For each switched-on document, picks the last-used printer from the ini as checked by
    ''' Com02_CheckWanPrinter, falling back to the default printer name from that call. In direct
    ''' printing, a document with neither printer shows a message box and returns -255 with
    ''' PO_ErrMsg untouched. In preview an empty name is accepted, and PrintJikko_DL10 then skips
    ''' that document like one switched off.
    ''' </summary>
    Private Function CheckZenkaiPritner(PI_Preview As Boolean, ByRef PO_PrinterNm() As String, ByRef PO_ErrMsg As String) As Integer
        CheckZenkaiPritner = -255

        Try
            Dim DocId As Integer

            For DocId = 0 To 3

                ' Cleared first so a document that is switched off always ends with an empty name,
                ' whatever the array held before.
                PO_PrinterNm(DocId) = ""
                'デフォルトプリンタ名
                Dim defPrinterNm As String = ""
                'ini設定ファイルから前回プリンタを取得する
                Dim zenkaiPrinterNm As String = ""

                'チェックONの時だけ
                If m_chkInsatuOn(DocId).Checked Then

                    ' 前回プリンタ取得
                    Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyPrinterNm(DocId), zenkaiPrinterNm)

                    'チェック設定しているときのみ
                    ' 前回プリンタ有効（実在）チェック
                    Dim zenkaiPrinterChk As String = ""
                    Dim isDefault As Boolean = False

                    'プレビューの場合、プリンタなしでも続行
                    zenkaiPrinterChk = Com02_CheckWanPrinter(zenkaiPrinterNm, defPrinterNm, isDefault)

                    ' An empty result from the check falls back to defPrinterNm.
                    If zenkaiPrinterChk = "" Then
                        zenkaiPrinterChk = defPrinterNm

                    End If

                    ' デフォルトプリンタもナシ
                    If PI_Preview = False And zenkaiPrinterChk = "" Then
                        MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf _
                                            & "プリンタを設定してください", "受注入力", MessageBoxButtons.OK)

                        Exit Try
                    End If
                    PO_PrinterNm(DocId) = zenkaiPrinterChk
                End If

            Next


            CheckZenkaiPritner = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString + vbNewLine + st.GetMethod().Name
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Loads the page-break and preview flags into m_Joken and sets the four print switches, so the
    ''' controls in m_chkInsatuOn must already exist. Errors are shown in a message box and the
    ''' result is -255.
    ''' </summary>
    Function ReadIni_DL10() As Integer
        Dim getIni_Msg As String = ""
        Dim valTmp As String = ""

        ReadIni_DL10 = -255

        Try
            '得意先毎に改ページするか
            valTmp = ""
            Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, "SortTokskCd", valTmp)
            ' Only "1" turns the per-customer page break on, and a missing or other value leaves
            ' it off; the preview flag below is the reverse, turned off only by "0".
            If valTmp = "1" Then
                m_Joken.SortTokskCd = True
            Else
                m_Joken.SortTokskCd = False
            End If

            valTmp = ""
            Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, "SokudenPreviewOn", valTmp)
            If valTmp = "0" Then
                m_Joken.SokudenPreviewOn = False
            Else
                m_Joken.SokudenPreviewOn = True
            End If

            Dim i As Integer
            For i = 0 To 3
                ' 起動状況確認
                Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(i), valTmp)
                ' Only "0" switches a document off; "1", a missing key or any other value leaves
                ' it on.
                If valTmp.Trim = "0" Then
                    m_chkInsatuOn(i).Checked = False
                ElseIf valTmp.Trim = "1" Then
                    m_chkInsatuOn(i).Checked = True
                Else
                    ' デフォルト
                    m_chkInsatuOn(i).Checked = True
                End If

            Next


            ReadIni_DL10 = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            getIni_Msg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally
            If Not getIni_Msg = "" Then
                ' メッセージBOX
                MessageBox.Show(getIni_Msg, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Stores the two flags and the four switches in the 0/1 form ReadIni_DL10 expects. Printer
    ''' names are read in CheckZenkaiPritner but not written anywhere in this module.
    ''' </summary>
    Public Function WriteIni_DL10() As Integer
        Dim getIni_Msg As String = ""

        WriteIni_DL10 = -255

        Try

            If m_Joken.SortTokskCd Then
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SortTokskCd", "1")
            Else
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SortTokskCd", "0")
            End If

            If m_Joken.SokudenPreviewOn Then
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SokudenPreviewOn", "1")
            Else
                Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, "SokudenPreviewOn", "0")
            End If

            Dim i As Integer
            For i = 0 To 3
                If m_chkInsatuOn(i).Checked Then
                    Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(i), "1")
                Else
                    Com05_IniSet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(i), "0")
                End If

            Next

            WriteIni_DL10 = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            getIni_Msg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally
            If Not getIni_Msg = "" Then
                ' メッセージBOX
                MessageBox.Show(getIni_Msg, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Looks up the program name used in the design-file name. Any result other than OK shows a
    ''' message box and leaves the result empty. On OK, the first row's name is trimmed and stripped
    ''' of CR and LF so it can form part of a file name.
    ''' </summary>
    Private Function GetPgNm(PI_PgId As String) As String
        Dim sql As StringBuilder = New StringBuilder()
        Dim cErr As Com01Def.Com01Err
        GetPgNm = ""
        Dim errMsg As String = ""

        Try
            sql.Length = 0
            sql.AppendLine("SELECT PG_NM FROM C12_PROGRAM WHERE PG_ID = '" & PI_PgId.Trim & "' AND KAISYA_CD = '" & gstrKaiCd & "'")

            Dim ds_GETPG As New DataSet

            ' SELECT実行
            cErr = gcnnMain.ExecuteAdapter(sql.ToString, ds_GETPG, "")

            Select Case cErr
                Case Com01Def.Com01Err.LockErr
                    errMsg = "他の端末または他の処理で処理中のためプログラム名の取得に失敗しました。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Case Com01Def.Com01Err.OK
                Case Com01Def.Com01Err.Inv
                    errMsg = "プログラム名の取得に失敗しました。データがありません。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Case Else
                    errMsg = "プログラム名の取得に失敗しました。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
            End Select

            If cErr = Com01Def.Com01Err.OK Then
                GetPgNm = CStr(ds_GETPG.Tables(0).Rows(0)("PG_NM")).Trim().Replace(vbCr, "").Replace(vbLf, "")
                ds_GETPG.Dispose()
                ds_GETPG = Nothing
            End If

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally
            If Not errMsg = "" Then
                ' メッセージBOX
                MessageBox.Show(errMsg, "受注入力", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If

        End Try
    End Function

End Module
