' Prints the pickup documents for one customer and site, in two variants: a pickup confirmation
' and a pickup slip with inspection receipt. PrintJikko_DL13 finds the Excel template, picks a
' printer for each variant, loads the outstanding quantities through GetData, then runs PrintData
' once per enabled variant. PrintData fills pages through MakeNewPage and shows a preview or
' prints directly. The variants share state through module fields: m_nowDocNm selects the sheet,
' m_Joken supplies the header values and filters, and m_ds holds the rows. The print-on flags and
' the quantity display mode are stored in the INI file and the shared settings store.
Imports System.Text
Imports AdvanceSoftware.VBReport8

Module MDL_DL13_001

    ''' <summary>
    ''' Section name for every INI read and write in this module, both the print-on flags and the
    ''' printer names.
    ''' </summary>
    Private Const INI_SECTION As String = "FRM_DL13_001"

    ''' <summary>
    ''' These two titles also serve as report document names and as the Select Case keys in
    ''' MakeNewPage, so renaming one changes which sheet is used.
    ''' </summary>
    Public Const C_DOCUMENT_TITLE_HIKI_SEI As String = "引取確認書"
    Public Const C_DOCUMENT_TITLE_HIKI_HIKAE As String = "引取伝票 兼 検収確認書"

    ''' <summary>シート名ブックを作成、変更する(new)</summary>
    Public WithEvents m_XlsxReport1 As New CellReport
    ''' <summary>
    ''' Base sheet name for the first variant; the second variant uses this name plus "_控". It is
    ''' also the caption of every message box shown here.
    ''' </summary>
    Private Const C_XLS_SHEET_NM As String = "引取書"
    ''' <summary>
    ''' Set by PrintJikko_DL13 before PrintData opens the template.
    ''' </summary>
    Private m_ExcelTemplateNm As String
    ''' <summary>
    ''' Title of the variant now being printed; MakeNewPage reads it to choose the sheet, so it must
    ''' be set before PrintData runs.
    ''' </summary>
    Private m_nowDocNm As String

    ''' <summary>
    ''' Passed to Page.Repeat as the row count of one page block; both variants use the same value.
    ''' </summary>
    Private Const C_DSN_PAGEROW As Integer = 53
    ''' <summary>
    ''' Detail lines per page; PrintData starts a new page after every 26 rows.
    ''' </summary>
    Private Const C_DSN_MEISAI_CNT As Integer = 26

    ''' <summary>
    ''' 検索条件
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enmHakkoKbn
        All = 0
        Yet = 1
        Already = 2
    End Enum
    ''' <summary>印字小数点0表示区分</summary>
    Public Enum enmInjiDecimalZero
        Nasi = 0
        Zero = 1        '0未満を0で印字 (.16とか)
        Space = 2       '0未満をスペースで印字 (.16とか)
    End Enum
    ''' <summary>印刷対象区分</summary>
    Public Enum enmMark
        All = 0
        MarkOn = 1        'マーク入り
        MarkOff = 2        'マーク無し
    End Enum
    ''' <summary>
    ''' 検索条件構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Joken
        Public TokskCd As String
        Public TokskNm1 As String
        Public TokskNm2 As String
        Public GenbaCd As String
        Public GenbaNm1 As String
        Public GenbaNm2 As String
        Public PostNo As String
        Public Adr1 As String
        Public Adr2 As String
        Public TelNo As String
        Public Gotantou As String
        ''' <summary>
        ''' Compared as a string against HAIT_YMD and HENK_YMD in GetData, so it must use the same
        ''' format as those columns.
        ''' </summary>
        Public HikitoriYmd As String
        Public KibouTime As String
        Public TanCd As String
        Public TanNm As String
        Public Memo1 As String
        Public Memo2 As String
        Public Memo3 As String
        Public Memo4 As String
        Public usrToksk As FK02.gtypToksk_Rec
        Public usrJigyou As FK02.gtypJigyou_Rec
        Public usrTanto As FK02.gtypTanto_Rec
        ''' <summary>
        ''' Chooses how PrintData formats quantities; it is persisted under key SUR_INJI_DEC_ZERO.
        ''' </summary>
        Public SurInjiDecZero As enmInjiDecimalZero

        ''' <summary>
        ''' Clears every text field, resets the three master records and sets the quantity mode to
        ''' Space before the saved setting is read.
        ''' </summary>
        Public Sub Initialize()
            Me.TokskCd = ""
            Me.TokskNm1 = ""
            Me.TokskNm2 = ""
            Me.GenbaCd = ""
            Me.GenbaNm1 = ""
            Me.GenbaNm2 = ""
            Me.PostNo = ""
            Me.Adr1 = ""
            Me.Adr2 = ""
            Me.TelNo = ""
            Me.Gotantou = ""
            Me.HikitoriYmd = ""
            Me.KibouTime = ""
            Me.TanCd = ""
            Me.TanNm = ""
            Me.Memo1 = ""
            Me.Memo2 = ""
            Me.Memo3 = ""
            Me.Memo4 = ""
            Me.usrToksk.Initialize()
            Me.usrJigyou.Initialize()
            Me.usrTanto.Initialize()
            '共通設定を読み込む
            Me.SurInjiDecZero = enmInjiDecimalZero.Space
            ' ReadUnyo_Kyoyu writes into the module field m_Joken, not into Me, so the loaded mode
            ' reaches this instance only when Initialize is called on m_Joken itself.
            ReadUnyo_Kyoyu()

        End Sub

        ''' <summary>
        ''' Fills the three master records from TokskCd and TanCd, copying each FK02 shared result
        ''' right after its search call.
        ''' </summary>
        Public Sub SetStruct()
            'FK02得意先マスタ構造体
            FK02.FK02_Search_Toksk(Me.TokskCd, False, FK02.FK02Siyokbn.SiyoAll, "")
            Me.usrToksk = FK02.gusrFK02_Toksk
            'FK02担当者マスタ構造体
            FK02.FK02_Search_Tanto(Me.TanCd, False, FK02.FK02Siyokbn.SiyoAll, "", "")
            Me.usrTanto = FK02.gusrFK02_Tanto
            '事業所マスタ
            FK02.FK02_Search_Jigyou(Me.usrTanto.JIGYOU_CD, False)
            Me.usrJigyou = FK02.gusrFK02_Jigyou
        End Sub
    End Structure

    ''' <summary>
    ''' The caller must fill this before PrintJikko_DL13; GetData uses its codes and date as
    ''' filters, and MakeNewPage prints its fields in every page header.
    ''' </summary>
    Public m_Joken As Joken '検索区分
    ''' <summary>
    ''' Holds the WHERE fragment built by SubMakeJokenSql.
    ''' </summary>
    Public m_JokenSql As New StringBuilder
    ''' <summary>
    ''' Progress form for the variant being printed; PrintData updates it and checks it for
    ''' cancellation. It is closed and set to Nothing once each variant's output is built.
    ''' </summary>
    Public m_frmSyori As FRM_COM09_001 = Nothing

    ''' <summary>
    ''' Replaced on each GetData call; Tables(0) holds one row per product line.
    ''' </summary>
    Public m_ds As DataSet      'データ格納用データセット

#Region "全解発控　プリンター"

    '全解プリンター用
    Public m_iniKeyInsatuOn() As String = {"ZenkaiOn_HikDen", "ZenkaiOn_HikDenKenSyu"}
    ''' <summary>
    ''' Index 0 is the pickup confirmation and index 1 is the slip with inspection receipt, matching
    ''' the document order in PrintJikko_DL13.
    ''' </summary>
    Public m_iniKeyPrinterNm() As String = {"ZenkaiPrinter_HikDen", "ZenkaiPrinter_HikDenKenSyu"}
    ''' <summary>
    ''' The owning form must place its two check boxes here before ReadIni_DL13, WriteIni_DL13 or
    ''' PrintJikko_DL13 runs.
    ''' </summary>
    Public m_chkInsatuOn(1) As Ctl_ColorCheck

#End Region

    ''' <summary>
    ''' Returns 0 on success and -255 on any failure or cancellation, with the reason in PO_ErrMsg.
    ''' Each step exits the Try on failure, so later steps never run on bad state.
    ''' </summary>
    Public Function PrintJikko_DL13(ByRef PI_OwnerForm As Form, PI_Preview As Boolean, ByRef PO_ErrMsg As String) As Integer
        PrintJikko_DL13 = -255
        Dim ZenkaiInsatuArr() As String = {"", ""}
        Dim m_DocArr() As String = {C_DOCUMENT_TITLE_HIKI_SEI, C_DOCUMENT_TITLE_HIKI_HIKAE}
        Dim strCallerPgId As String

        Dim intI As Integer
        Dim frm As FRM_COM01_Preview
        Try
            PO_ErrMsg = ""

            ' Frame 0 is this method, so the module name MDL_DL13_001 becomes DL13 and the
            ' template is "FkHb_ListFmtDL13_" plus the program name from C12_PROGRAM plus ".xlsx".
            strCallerPgId = New StackTrace().GetFrame(0).GetMethod().ReflectedType.Name.Replace("MDL_", "").Replace("_001", "")
            m_ExcelTemplateNm = "FkHb_ListFmt" & strCallerPgId & "_" & GetPgNm(strCallerPgId) & ".xlsx"

            '印刷用エクセルファイルの存在確認
            If Com05_CheckFileExist(gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                PO_ErrMsg = "デザインファイルがありません" & vbCrLf & "(" & gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            '全解発用、控用のプリンタ情報をセットする
            If CheckZenkaiPritner(PI_Preview, ZenkaiInsatuArr, PO_ErrMsg) < 0 Then Exit Try

            '********************************************************
            'データの取得
            '********************************************************
            If GetData(PO_ErrMsg) < 0 Then Exit Try

            ' This check also guarantees that PrintData can pass Rows(0) to MakeNewPage.
            If m_ds.Tables(0).Rows.Count = 0 Then
                PO_ErrMsg = "指定された得意先・現場には返却残がありません"
                Exit Try
            End If

            ' One pass per variant; an empty printer name means the variant is off, or that no
            ' printer was found in preview mode, and that variant is skipped.
            For intI = 0 To 1
                If ZenkaiInsatuArr(intI) = "" Then Continue For
                ' Must be set before PrintData, because MakeNewPage and GetDocument both key on
                ' it.
                m_nowDocNm = m_DocArr(intI)
                m_frmSyori = New FRM_COM09_001(PI_OwnerForm, True, {m_DocArr(intI) & "　出力中"})
                ' The chosen printer becomes the Windows default here; the Finally block restores
                ' gstrDefaultPrinterNm even when an error occurs.
                FK01_SetDefaultPrinter(ZenkaiInsatuArr(intI))

                '出力
                If PrintData(PO_ErrMsg) < 0 Then Exit Try

                ' The progress form is closed before the preview is shown. Errors while closing
                ' are ignored so that they do not abort printing.
                Try
                    If m_frmSyori IsNot Nothing Then
                        FK01.FK01_FncToTopGamen(PI_OwnerForm.Handle, "")
                        m_frmSyori.Close()
                        m_frmSyori = Nothing
                    End If
                Catch ex As Exception
                End Try

                ' The preview form takes the document title, a path under the temporary folder
                ' named after the title, and the chosen printer.
                frm = New FRM_COM01_Preview(m_nowDocNm, gstrMyTmpDirNm & "\" & m_nowDocNm, ZenkaiInsatuArr(intI), True)

                'プレビューに出力するレポートを追加
                frm.SetDocument(m_XlsxReport1.GetDocument(m_nowDocNm))

                'プレビュー表示
                If PI_Preview Then
                    If (PI_OwnerForm IsNot Nothing) Then
                        frm.ShowDialog(PI_OwnerForm)
                    Else
                        frm.ShowDialog()
                    End If
                Else
                    ' When no preview is requested, the document goes straight to the printer
                    ' without a dialog.
                    frm.PrintDirect()
                End If

                'リソースの解放
                frm.Dispose()
                frm = Nothing

            Next '控え分のLoop
            PrintJikko_DL13 = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            'Windowsの通常使うプリンタを店着プリンタに戻す
            FK01_SetDefaultPrinter(gstrDefaultPrinterNm)

            ' Covers early exits from PrintData or cancellation, which leave the progress form
            ' open.
            Try
                If m_frmSyori IsNot Nothing Then
                    FK01.FK01_FncToTopGamen(PI_OwnerForm.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Loads one row per product for the site, with the total shipped and the total returned up to
    ''' the pickup date. Returns -255 if the query reports a negative count.
    ''' </summary>
    Public Function GetData(ByRef PO_ErrMsg As String) As Integer

        Dim SQL As New StringBuilder
        Dim intRecCnt As Integer

        GetData = -255

        Try
            PO_ErrMsg = ""

            SQL.Length = 0
            SQL.AppendLine("SELECT ")
            SQL.AppendLine(" D08.HIN_CD, ")
            SQL.AppendLine(" D08.KIKAKU, ")
            SQL.AppendLine(" D08.HIN_NM1 AS HIN_NM, ")
            SQL.AppendLine(" SUM(D08.SYUKKA_SUR) AS SYUKKA_SUR, ")
            ' HEN is Null for shipments with no returns, so 0 is used instead; this keeps the
            ' subtraction in PrintData valid.
            SQL.AppendLine(" SUM(IsNull(HEN.HENK_SUR, 0)) AS HENK_SUR, ")
            SQL.AppendLine(" IsNull(M09.OUTHIN_CD, '') AS OUTHIN_CD, ")
            SQL.AppendLine(" IsNull(M09.HIN_NM, '') AS OUTHIN_NM ")
            SQL.AppendLine("")
            SQL.AppendLine("FROM ")

            SQL.AppendLine("--------　出荷データ")
            SQL.AppendLine("D08_SYUKKA AS D08 ")

            SQL.AppendLine("--------　返却データSUM　")
            SQL.AppendLine("LEFT JOIN ")
            SQL.AppendLine(" (SELECT ")
            SQL.AppendLine("   D13.SYUKKA_DATA_NO, ")
            SQL.AppendLine("   SUM(D13.HENK_SUR) AS HENK_SUR ")
            SQL.AppendLine("  FROM ")
            SQL.AppendLine("   D13_HENKYAK AS D13 ")
            SQL.AppendLine("  WHERE ")
            ' Only returns dated on or before the pickup date are counted, so the sheet shows the
            ' balance as of that day.
            SQL.AppendLine("   D13.HENK_YMD <= '" & Replace(m_Joken.HikitoriYmd, "'", "''") & "' AND ")
            SQL.AppendLine("   D13.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
            SQL.AppendLine("  GROUP BY D13.SYUKKA_DATA_NO ")
            SQL.AppendLine("  ) AS HEN ON ")
            SQL.AppendLine(" HEN.SYUKKA_DATA_NO = D08.SYUKKA_DATA_NO ")

            SQL.AppendLine("--------　商品マスタ")
            SQL.AppendLine("LEFT JOIN M52_HIN AS M52 ON ")
            SQL.AppendLine(" M52.HIN_CD = D08.HIN_CD AND ")
            SQL.AppendLine(" M52.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")

            SQL.AppendLine("--------　商品種別マスタ")
            SQL.AppendLine("LEFT JOIN M62_HIN_SYU AS M62 ON ")
            SQL.AppendLine(" M62.HIN_SYU_CD = D08.HIN_SYU_CD AND ")
            SQL.AppendLine(" M62.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")

            SQL.AppendLine("--------　得意先別印刷用商品マスタ")
            SQL.AppendLine("LEFT JOIN M09_TOKSK_HIN_INSATU AS M09 ON ")
            SQL.AppendLine(" M09.TOKSK_CD = D08.TOKSK_CD AND ")
            SQL.AppendLine(" M09.HIN_CD = D08.HIN_CD AND ")
            SQL.AppendLine(" M09.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")

            SQL.AppendLine("WHERE ")

            SQL.AppendLine(" D08.TOKSK_CD = '" & Replace(m_Joken.TokskCd, "'", "''") & "' AND ")
            SQL.AppendLine(" D08.GENBA_CD = '" & Replace(m_Joken.GenbaCd, "'", "''") & "' AND ")

            '入力された引取日以前で返却残のあるデータ
            SQL.AppendLine(" D08.HAIT_YMD <= '" & Replace(m_Joken.HikitoriYmd, "'", "''") & "' AND ")
            ' This test applies to each shipment row before grouping. A shipment of 10 with 10
            ' returned is excluded, while one with 10 shipped and 4 returned contributes 10 and 4.
            SQL.AppendLine(" (D08.SYUKKA_SUR - IsNull(HEN.HENK_SUR, 0)) > 0 AND ")

            ' Because these tests sit in WHERE, shipments whose product has no M52 or M62 row are
            ' dropped even though those tables are left joined.
            SQL.AppendLine(" M62.HIN_SYU_BNR >= " & 101 & " AND ") '廃棄物
            SQL.AppendLine(" M52.NOUHIN_PRIN_FL = " & 1 & " AND ")

            SQL.AppendLine(" D08.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")

            ' Shipments sharing a product code but differing in KIKAKU or name text become
            ' separate lines.
            SQL.AppendLine(" GROUP BY ")
            SQL.AppendLine("  D08.HIN_CD, ")
            SQL.AppendLine("  D08.KIKAKU, ")
            SQL.AppendLine("  D08.HIN_NM1, ")
            SQL.AppendLine("  M52.HIN_NM, ")
            SQL.AppendLine("  M09.OUTHIN_CD, ")
            SQL.AppendLine("  M09.HIN_NM ")

            '商品CD順
            SQL.AppendLine(" ORDER BY ")
            SQL.AppendLine("  D08.HIN_CD ASC ")

            m_ds = New DataSet
            ' The result replaces m_ds; the row count returned by ExecuteAdapter is used only to
            ' detect failure.
            intRecCnt = FK01.gcnnMain.ExecuteAdapter(SQL.ToString, m_ds, "")

            If intRecCnt < 0 Then
                PO_ErrMsg = "返却残データの読み込みに失敗しました"
                Exit Try
            End If

            GetData = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        End Try
    End Function

    'WHERE句の条件を作成する関数
    Public Function SubMakeJokenSql(ByRef PO_ErrMsg As String) As Integer

        Dim F As Joken

        '出力条件(SQL)を初期化
        m_JokenSql.Length = 0
        ' Rebuilds m_JokenSql from m_Joken. Every line ends in " AND ", so the caller must append
        ' another condition, and its query must define the aliases TK, HN and H. Always returns 0.
        SubMakeJokenSql = -255

        F = m_Joken

        '引取伝票印字FL ON
        m_JokenSql.AppendLine(" TK.HIKITORI_PRN_FL <> " & 0 & " AND ")
        '納品書印字FL ON 納品書では 0:印字無し 2:手書きのため2以外
        m_JokenSql.AppendLine(" HN.NOUHIN_PRIN_FL = " & 1 & " AND ")

        ' The customer condition is added only when a customer code is set; otherwise the print
        ' flags are the only filters.
        If F.TokskCd <> "" Then m_JokenSql.AppendLine(" H.TOKSK_CD = '" & Replace(F.TokskCd, "'", "''") & "' AND ")

        SubMakeJokenSql = 0
    End Function

    '印刷以外の共用情報を読み込む
    Public Sub ReadUnyo_Kyoyu()
        ' Loads the quantity display mode from the shared settings store under program DL13. Any
        ' failure is ignored, so the current value is kept.
        Dim info As String = ""
        Try
            Dim SURDECISI_0 As String = ""
            FK01.FK01_GetUnyoInfoOne("DL13", "", "SUR_INJI_DEC_ZERO", SURDECISI_0, info, "", "", "")
            Try
                ' If the stored text is not a number, CInt throws and the value set by Initialize
                ' (Space) stays.
                m_Joken.SurInjiDecZero = CInt(SURDECISI_0)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    '印刷以外の 共用情報に 書き込む
    Public Sub WriteUnyo_Kyoyu()
        Dim info As String = ""
        Try
            ' Saves the mode as its integer text, such as "2" for Space, under the same key that
            ' ReadUnyo_Kyoyu reads.
            FK01.FK01_WriteUnyoInfo("DL13", "", "SUR_INJI_DEC_ZERO", CInt(m_Joken.SurInjiDecZero).ToString, info, True, True, "", "", "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds one report document from m_ds using the template, the current variant and m_Joken.
    ''' Returns -255 on error or cancellation. It needs m_frmSyori to be open and at least one row
    ''' in m_ds.
    ''' </summary>
    Private Function PrintData(ByRef PO_ErrMsg As String) As Integer

        Dim intRecordCount As Integer
        Dim intPage As Integer
        Dim intRow As Integer
        Dim decSyukaSur As Decimal

        PrintData = -255

        Try
            PO_ErrMsg = ""

            With m_XlsxReport1
                .FileName = gstrXlsDirNm & "\" & m_ExcelTemplateNm
                .Report.Start(m_nowDocNm)
                .Report.File()

                'プログレスバーの値設定
                m_frmSyori.SetBarValue(m_ds.Tables(0).Rows.Count, 0, 0)

                'ページ
                intPage = 1
                ' The first page is opened before the loop using the first row, and page numbers
                ' start at 1.
                Call MakeNewPage(intPage, m_ds.Tables(0).Rows(0))

                intRecordCount = 1
                For r As Integer = 0 To m_ds.Tables(0).Rows.Count - 1
                    Dim dr As DataRow = m_ds.Tables(0).Rows(r)
                    '用紙行数を超えたら、改ページする
                    If r <> 0 AndAlso intRecordCount Mod C_DSN_MEISAI_CNT = 1 Then
                        intPage = intPage + 1
                        Call MakeNewPage(intPage, dr)
                        intRow = 0
                    End If
                    '商品ｺｰﾄﾞ
                    If CStr(dr("OUTHIN_CD")).Trim = "" Then
                        .Cell("**商品コード", 0, intRow).Value = CStr(dr("HIN_CD"))
                    Else
                        '得意先別印刷用商品マスタ
                        .Cell("**商品コード", 0, intRow).Value = CStr(dr("OUTHIN_CD"))
                    End If
                    '商品名１＋単品管理番号
                    If CStr(dr("OUTHIN_NM")).Trim = "" Then
                        .Cell("**品名１＋単品管理番号", 0, intRow).Value = CStr(dr("HIN_NM")) & " " & CStr(dr("KIKAKU"))
                    Else
                        '得意先別印刷用商品マスタ
                        .Cell("**品名１＋単品管理番号", 0, intRow).Value = CStr(dr("OUTHIN_NM")) & " " & CStr(dr("KIKAKU"))
                    End If

                    '数量  出荷数量 - 返却数量
                    decSyukaSur = CDec(dr("SYUKKA_SUR")) - CDec(dr("HENK_SUR"))
                    ' A remaining quantity of exactly 0 leaves the quantity cell empty.
                    If decSyukaSur <> 0 Then
                        ' Zero and Space follow the enum's meaning for fractional values; the
                        ' other setting depends on the configured number of decimal places.
                        Select Case m_Joken.SurInjiDecZero
                            Case enmInjiDecimalZero.Zero
                                .Cell("**数量", 0, intRow).Value = Com06.ToCurrency(Com06.ToEffectiveDigit_Zero(decSyukaSur.ToString, FK01.gKetaSUR_SYOSU_DISP))
                            Case enmInjiDecimalZero.Space
                                .Cell("**数量", 0, intRow).Value = Com06.ToCurrency(Com06.ToEffectiveDigit(decSyukaSur.ToString, FK01.gKetaSUR_SYOSU_DISP))
                            Case Else
                                ' With decimals configured, trailing zeros and then a trailing
                                ' point are trimmed; for example "12.50" becomes "12.5" and
                                ' "12.00" becomes "12".
                                If FK01.gKetaSUR_SYOSU_DISP = 0 Then
                                    .Cell("**数量", 0, intRow).Value = Com06.ToCurrency(Com06.ToEffectiveDigit_Zero(decSyukaSur.ToString, FK01.gKetaSUR_SYOSU_DISP))
                                Else
                                    '小数点以下0のスペース置換え
                                    .Cell("**数量", 0, intRow).Value = Com06.ToCurrency(Com06.ToEffectiveDigit_Zero(decSyukaSur.ToString, FK01.gKetaSUR_SYOSU_DISP)).TrimEnd("0"c).TrimEnd("."c)
                                End If
                        End Select
                    End If
                    intRow = intRow + 1
                    intRecordCount = intRecordCount + 1

                    ' DoEvents lets the Cancel button be handled between rows; a click stops the
                    ' build with the message "処理を中止しました。".
                    If Not m_frmSyori Is Nothing Then
                        m_frmSyori.CountUp(0)
                        System.Windows.Forms.Application.DoEvents() 'Windowsメッセージを処理する
                        If m_frmSyori.CancelClicked Then
                            PO_ErrMsg = "処理を中止しました。"
                            Exit Try
                        End If
                    End If
                Next
                ' Closes the last page and the report.
                .Page.End()
                .Report.End()
            End With

            PrintData = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            Try
                ' The Finally block ends the page and report again so an interrupted build does
                ' not stay open; errors from these repeat calls are swallowed.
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
    ''' Ends the previous page (except for page 1) and starts a new page on the variant's sheet. It
    ''' then fills the header from m_Joken and the office record. Always returns False, and PI_dr is
    ''' not read.
    ''' </summary>
    Private Function MakeNewPage(PI_PageNo As Integer, PI_dr As DataRow) As Boolean

        Dim retNG As Boolean = False
        Dim shtNm As String = ""
        Dim addRow As Integer = 0

        With m_XlsxReport1
            ' Page 1 has no open page to close, because PrintData opens the report just before it.
            If PI_PageNo <> 1 Then
                .Page.End()
            End If

            Select Case m_nowDocNm
                Case C_DOCUMENT_TITLE_HIKI_SEI
                    '引取書
                    shtNm = C_XLS_SHEET_NM
                    addRow = C_DSN_PAGEROW
                Case C_DOCUMENT_TITLE_HIKI_HIKAE
                    '引取伝票 兼 検収確認書
                    shtNm = C_XLS_SHEET_NM & "_控"
                    addRow = C_DSN_PAGEROW
            End Select

            ' The second variant's sheet name is the base name plus "_控".
            .Page.Start(shtNm, "1")
            .Page.Repeat(1, addRow)
            .Cell("**Page", 0, 0).Value = PI_PageNo
            .Cell("**自社名", 0, 0).Value = gstrKaiMei

            .Cell("**事業所名", 0, 0).Value = m_Joken.usrJigyou.JIGYOU_NM.Trim
            .Cell("**印字文字１", 0, 0).Value = m_Joken.usrJigyou.PRINT_MOJI1.Trim
            .Cell("**印字文字２", 0, 0).Value = m_Joken.usrJigyou.PRINT_MOJI2.Trim
            .Cell("**印字文字３", 0, 0).Value = m_Joken.usrJigyou.PRINT_MOJI3.Trim

            .Cell("**得意先_コード", 0, 0).Value = "(" & m_Joken.TokskCd & ")"
            .Cell("**得意先_名称１＋２＋敬称", 0, 0).Value = m_Joken.TokskNm1 & " " & m_Joken.TokskNm2 & " " & m_Joken.usrToksk.KEISYO_NM.Trim
            ' With a single address line, that line goes into the second address cell and the
            ' first stays empty.
            If m_Joken.Adr2 = "" Then
                .Cell("**現場_住所２", 0, 0).Value = m_Joken.Adr1
            Else
                .Cell("**現場_住所１", 0, 0).Value = m_Joken.Adr1
                .Cell("**現場_住所２", 0, 0).Value = m_Joken.Adr2
            End If
            ' Site names follow the same rule: a single name line is printed in the second name
            ' cell.
            If m_Joken.GenbaNm2 = "" Then
                .Cell("**現場_名称２", 0, 0).Value = m_Joken.GenbaNm1
            Else
                .Cell("**現場_名称１", 0, 0).Value = m_Joken.GenbaNm1
                .Cell("**現場_名称２", 0, 0).Value = m_Joken.GenbaNm2
            End If

            If m_Joken.GenbaCd <> "" Then .Cell("**現場_コード", 0, 0).Value = "(" & m_Joken.GenbaCd & ")"

            .Cell("**引取日", 0, 0).Value = Com06.Com06_DayFmt(m_Joken.HikitoriYmd)
            .Cell("**希望時間", 0, 0).Value = m_Joken.KibouTime
            .Cell("**担当者名", 0, 0).Value = m_Joken.TanNm
            If m_Joken.Gotantou <> "" Then .Cell("**ご担当者名", 0, 0).Value = m_Joken.Gotantou & " 様"
            .Cell("**現場TEL", 0, 0).Value = m_Joken.TelNo
            ' Memo1 is always first, and each later non-empty memo is added on a new line; for
            ' example, Memo1 "A", Memo2 "" and Memo3 "C" give "A", a line break, then "C".
            .Cell("**引取メモ", 0, 0).Value = m_Joken.Memo1 _
                                                & (If(m_Joken.Memo2 <> "", vbCrLf & m_Joken.Memo2, "")) _
                                                & (If(m_Joken.Memo3 <> "", vbCrLf & m_Joken.Memo3, "")) _
                                                & (If(m_Joken.Memo4 <> "", vbCrLf & m_Joken.Memo4, ""))
        End With

        Return retNG

    End Function
    ''' <summary>
    ''' VB Report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub XlsxReport1_Error(sender As Object, e As ReportErrorEventArgs) Handles m_XlsxReport1.Error
        ' Every report error raised by m_XlsxReport1 is passed with its event arguments to
        ' Com02_JudgeVBReportError.
        Call Com02_JudgeVBReportError(m_XlsxReport1, e)
    End Sub

#Region "全解発控　プリンター"

    ''' <summary>
    ''' 印刷する場合、全解と控の印刷対象プリンターがあるか
    ''' </summary>
    ''' <param name="PI_Preview"></param>
    ''' <param name="PO_PrinterNm"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckZenkaiPritner(PI_Preview As Boolean, ByRef PO_PrinterNm() As String, ByRef PO_ErrMsg As String) As Integer

        ' For each enabled variant, reads the saved printer name and passes it to
        ' Com02_CheckWanPrinter; the result, or the alternative name it returns, goes into
        ' PO_PrinterNm. Disabled variants get "".
        CheckZenkaiPritner = -255

        Try

            For i As Integer = 0 To 1

                PO_PrinterNm(i) = ""

                Dim strPrinterNm As String = ""
                Dim strZenkaiPrinterNm As String = ""

                ' Reads each check box, so m_chkInsatuOn must be filled first; a missing control
                ' raises an exception that becomes the error message.
                If m_chkInsatuOn(i).Checked = True Then

                    Dim WanIsMissing As Boolean = False
                    Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, INI_SECTION, m_iniKeyPrinterNm(i), strZenkaiPrinterNm)

                    Dim prtnm As String = ""
                    prtnm = Com02_CheckWanPrinter(strZenkaiPrinterNm, strPrinterNm, WanIsMissing)
                    If prtnm = "" Then
                        prtnm = strPrinterNm
                        'プレビュー表示でなく、プリンタなし
                        If Not PI_Preview And prtnm = "" Then
                            MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください", C_XLS_SHEET_NM, MessageBoxButtons.OK)
                            Exit Try
                        End If
                    End If
                    PO_PrinterNm(i) = prtnm

                End If
            Next

            CheckZenkaiPritner = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        End Try
    End Function

    '外す時１
    Public Function ReadIni_DL13() As Integer

        Dim strMsg As String = ""
        Dim strData As String = ""

        ' Sets the two check boxes from the INI flags: "0" turns a box off, "1" turns it on, and
        ' any other value (missing included) turns the first on and the second off. Errors are
        ' shown in a message box, and the method returns -255.
        ReadIni_DL13 = -255

        Try

            For i As Integer = 0 To 1

                Com05_IniGet(gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(i), strData)

                If strData.Trim = "0" Then
                    m_chkInsatuOn(i).Checked = False
                ElseIf strData.Trim = "1" Then
                    m_chkInsatuOn(i).Checked = True
                Else
                    'デフォルト
                    If i = 0 Then
                        m_chkInsatuOn(i).Checked = True
                    Else
                        m_chkInsatuOn(i).Checked = False
                    End If
                End If

            Next

            ReadIni_DL13 = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
    End Function

    '外す時2
    Public Function WriteIni_DL13() As Integer

        Dim strMsg As String = ""

        ' Saves each check box as "1" or "0" under the keys that ReadIni_DL13 reads. Errors are
        ' shown in a message box.
        WriteIni_DL13 = -255

        Try

            For i As Integer = 0 To 1

                If m_chkInsatuOn(i).Checked Then
                    Com05_IniSet(FK01.gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(i), "1")
                Else
                    Com05_IniSet(FK01.gstrMyPgIniFullPath, INI_SECTION, m_iniKeyInsatuOn(i), "0")
                End If

            Next

            WriteIni_DL13 = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
    End Function

#End Region

    ''' <summary>
    ''' Looks up the program name for the given ID and company, removing line breaks. On any error
    ''' it shows a message and returns "", which leaves the template name ending in "_.xlsx".
    ''' </summary>
    Private Function GetPgNm(PI_PgId As String) As String

        Dim stb As New StringBuilder
        Dim rtn As Com01Def.Com01Err

        Dim C12Dt As DataSet
        Dim strPgNm As String = ""
        Dim strErrMsg As String = ""

        Try
            'プログラムマスタ
            stb.Length = 0
            stb.AppendLine("SELECT PG_NM FROM C12_PROGRAM WHERE PG_ID = '" & Replace(PI_PgId.Trim, "'", "''") & "' AND KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "'")

            C12Dt = New DataSet
            rtn = FK01.gcnnMain.ExecuteAdapter(stb.ToString, C12Dt, "")

            Select Case rtn
                Case Com01Def.Com01Err.LockErr
                    strErrMsg = "他の端末または他の処理で処理中のためプログラム名の取得に失敗しました。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Case Com01Def.Com01Err.Noraml
                    ' On the Noraml result the code reads Rows(0) directly; the Inv result is
                    ' handled as the no-data case.
                    strPgNm = CStr(C12Dt.Tables(0).Rows(0)("PG_NM")).Trim.Replace(vbCr, "").Replace(vbLf, "")
                    C12Dt.Dispose()
                    C12Dt = Nothing
                Case Com01Def.Com01Err.Inv
                    strErrMsg = "プログラム名の取得に失敗しました。データがありません。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
                Case Else
                    strErrMsg = "プログラム名の取得に失敗しました。（プログラムテーブル　プログラムID= " & PI_PgId & "）"
            End Select

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            ' Any error message, whether from a status code or an exception, is shown here and the
            ' name is reset to "".
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                strPgNm = ""
            End If
        End Try

        Return strPgNm

    End Function

End Module
