Imports AdvanceSoftware.VBReport8

''' <summary>
''' DL21 のモジュール変数 (part 001 の MDL_DL21_001 が使い、宣言の無いもの) と、発行する伝票の印刷。
''' </summary>
Partial Module MDL_DL21_001
    Public m_Joken As Joken             '画面の条件と印刷設定
    Public m_dtDenpyo As DataTable      '伝票一覧 (GetData_Denpyo)
    ''' <summary>
    ''' PrintJikko_DL21 starts a voucher at page 1 whenever HDATA_NO differs from the previous row,
    ''' so rows of one voucher must be adjacent here or that voucher restarts at page 1.
    ''' </summary>
    Public m_dtMeisai As DataTable      '印刷明細 (GetData_Meisai)
    Public m_dtPrintOn As DataTable     '発行する伝票 (m_dtDenpyo の選択行)

    Public m_XlsxReport1 As New CellReport
    Private Const C_DSN_PAGEROW As Integer = 45         '1 頁の行数
    ''' <summary>
    ''' Detail cells are written at row offsets 0 to 19; when intRow reaches this count the next row
    ''' goes to a new page.
    ''' </summary>
    Private Const C_DSN_MEISAI_CNT As Integer = 20      '1 頁の明細行数

    ''' <summary>
    ''' m_dtMeisai の伝票を注文書または見積依頼書 (m_Joken.Tyohyo) として印刷する。伝票ごとに 1 頁目から始め、
    ''' 明細 20 行で改頁する。PI_Preview = True ならプレビュー、False なら通常使うプリンタへ。0 = 正常、-255 = エラー
    ''' </summary>
    Public Function PrintJikko_DL21(ByVal PI_OwnerForm As Form, ByVal PI_Preview As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' The same name goes to Report.Start, Page.Start, GetDocument and the preview form, so the
        ' finished document is found again by it.
        Dim strDocNm As String = If(m_Joken.Tyohyo = enmTyohyo.Chyumon, "注文書", "見積依頼書")
        Dim ds As New DataSet
        PO_ErrMsg = ""
        Try
            'テンプレートは FkHb_ListFmtDL21_<プログラム名>.xlsx
            If gcnnMain.ExecuteAdapter("SELECT PG_NM FROM C12_PROGRAM WHERE KAISYA_CD = @p0 AND PG_ID = 'DL21'", ds, "C12", gstrKaiCd) <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "プログラム名の取得に失敗しました。（プログラムテーブル　プログラムID= DL21）"
                Return -255
            End If
            ' PG_NM is trimmed, so a value such as "ABC  " gives FkHb_ListFmtDL21_ABC.xlsx under
            ' gstrXlsDirNm.
            Dim strFile As String = gstrXlsDirNm & "\FkHb_ListFmtDL21_" & CStr(ds.Tables(0).Rows(0)("PG_NM")).Trim & ".xlsx"
            If Com05_CheckFileExist(strFile, False) <> 0 Then
                PO_ErrMsg = "デザインファイルがありません" & vbCrLf & "(" & strFile & ")"
                Return -255
            End If

            '単価・金額を印字するか (注文書: 単価・金額を印刷しない、見積依頼書: 見積金額等を印刷)
            Dim blnKin As Boolean = If(m_Joken.Tyohyo = enmTyohyo.Chyumon, Not m_Joken.Chumon_NotPrint_TnkKin, m_Joken.SyuyakuOn)
            ' strHDataNo = "" means no page is open yet; intPage counts pages within one voucher
            ' and intRow is the next detail row on the page.
            Dim strHDataNo As String = "", intPage As Integer = 0, intRow As Integer = 0
            With m_XlsxReport1
                .FileName = strFile
                .Report.Start(strDocNm)
                .Report.File()
                For Each dr As DataRow In m_dtMeisai.Rows
                    ' Example: voucher A with 25 rows fills rows 0 to 19 of page 1; at its 21st
                    ' row intRow is 20, so page 2 opens with the last 5 rows at 0 to 4, and
                    ' voucher B then starts again at page 1.
                    If CStr(dr("HDATA_NO")) <> strHDataNo OrElse intRow = C_DSN_MEISAI_CNT Then
                        ' Skipped before the first page because nothing is open yet.
                        If strHDataNo <> "" Then .Page.End()
                        intPage = If(CStr(dr("HDATA_NO")) <> strHDataNo, 1, intPage + 1)
                        strHDataNo = CStr(dr("HDATA_NO"))
                        MakeNewPage(strDocNm, intPage, dr)
                        intRow = 0
                    End If
                    '仕入先別印刷用の商品コード・品名があればそれを印字する
                    Dim strCd As String = If(CStr(dr("OUTHIN_CD")).Trim = "", CStr(dr("HIN_CD")), CStr(dr("OUTHIN_CD"))).Trim
                    .Cell("**行", 0, intRow).Value = dr("LINE_NO")
                    ' With InjiHinCd on, a name "X" and code "C1" print as "X C1"; an empty code
                    ' adds nothing.
                    .Cell("**品名", 0, intRow).Value = If(CStr(dr("OUTHIN_NM1")).Trim = "", CStr(dr("HIN_NM1")), CStr(dr("OUTHIN_NM1"))).Trim &
                                                      If(m_Joken.InjiHinCd AndAlso strCd <> "", " " & strCd, "")
                    .Cell("**数量", 0, intRow).Value = InjiDec(CDec(dr("SUR")), m_Joken.SurInjiDecZero, gKetaSUR_SYOSU_DISP)
                    .Cell("**単位", 0, intRow).Value = dr("TANI_NM")
                    ' When blnKin is False the 単価 and 金額 cells are not written, leaving what the
                    ' template holds.
                    If blnKin Then
                        .Cell("**単価", 0, intRow).Value = InjiDec(CDec(dr("TANKA")), m_Joken.TankaInjiDecZero, gKetaTANKA_SYOSU_DISP)
                        .Cell("**金額", 0, intRow).Value = Com06.ToCurrency(dr("KIN"))
                    End If
                    .Cell("**明細納期", 0, intRow).Value = Com06_DayFmt(dr("MEI_NOUKI_YMD"))
                    .Cell("**備考", 0, intRow).Value = dr("BIKOU")
                    intRow += 1
                Next
                .Page.End()
                .Report.End()
            End With

            Dim strPrinterNm As String = ""
            FK04.FK04_GetPrinter(strPrinterNm)
            ' The printer from FK04_GetPrinter goes to the form; Using disposes it once the modal
            ' preview, owned by PI_OwnerForm, or the direct print returns.
            Using frm As New FRM_COM01_Preview(strDocNm, gstrMyTmpDirNm & "\" & strDocNm, strPrinterNm, True)
                frm.SetDocument(m_XlsxReport1.GetDocument(strDocNm))
                If PI_Preview Then frm.ShowDialog(PI_OwnerForm) Else frm.PrintDirect()
            End Using
            Return 0
        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message ends with the module's
            ' type name and PrintJikko_DL21.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
            Return -255
        Finally
            Try
                ' Runs after success too, ending the report a second time; the empty Catch keeps
                ' any error from this from replacing the return value or PO_ErrMsg.
                m_XlsxReport1.Report.End()
            Catch ex As Exception
            End Try
        End Try
    End Function

    ' 伝票 PI_dr の頁を始め、頭書 (仕入先、自社、事業所、伝票、納入先、コメント) を入れる
    Private Sub MakeNewPage(ByVal PI_DocNm As String, ByVal PI_PageNo As Integer, ByVal PI_dr As DataRow)
        With m_XlsxReport1
            .Page.Start(PI_DocNm, "1")
            .Page.Repeat(1, C_DSN_PAGEROW)
            .Cell("**Page").Value = PI_PageNo
            .Cell("**仕入先_コード").Value = "(" & CStr(PI_dr("SIRSK_CD")).Trim & ")"
            .Cell("**仕入先").Value = Ren(PI_dr("SIRSK_NM1"), PI_dr("SIRSK_NM2"), PI_dr("KEISYO_NM"))
            ' Mae adds a label only to a non-blank value and Ren drops blanks, so a missing part
            ' leaves no stray label or double space.
            .Cell("**仕入先_住所").Value = Ren(Mae("〒", PI_dr("POST_NO")), PI_dr("ADR1"), PI_dr("ADR2"))
            .Cell("**仕入先_TEL").Value = Ren(Mae("TEL ", PI_dr("TELNO")), Mae("FAX ", PI_dr("FAXNO")))
            ' Without a contact name the cell stays unwritten, so no lone 様 prints.
            If CStr(PI_dr("GOTANTOU")).Trim <> "" Then .Cell("**ご担当者名").Value = CStr(PI_dr("GOTANTOU")).Trim & " 様"
            .Cell("**自社名").Value = PI_dr("KAISYA_NM")
            .Cell("**自社_住所").Value = Ren(Mae("〒", PI_dr("KAISYA_POST_NO")), PI_dr("KAISYA_ADR1"), PI_dr("KAISYA_ADR2"))
            .Cell("**自社_TEL").Value = Ren(Mae("TEL ", PI_dr("KAISYA_TELNO")), Mae("FAX ", PI_dr("KAISYA_FAXNO")))
            .Cell("**事業所名").Value = PI_dr("JIGYOU_NM")
            .Cell("**印字文字１").Value = PI_dr("PRINT_MOJI1")
            .Cell("**印字文字２").Value = PI_dr("PRINT_MOJI2")
            .Cell("**印字文字３").Value = PI_dr("PRINT_MOJI3")
            .Cell("**発注No").Value = CStr(PI_dr("HTU_NO")).Trim
            .Cell("**発注日").Value = Com06_DayFmt(PI_dr("DEN_YMD"))
            .Cell("**納期").Value = Com06_DayFmt(PI_dr("NOUKI_YMD"))
            .Cell("**担当者名").Value = PI_dr("TAN_NM")
            .Cell("**納入先").Value = Ren(PI_dr("NOUNYU_NM1"), PI_dr("NOUNYU_NM2"))
            .Cell("**納入先_住所").Value = Ren(Mae("〒", PI_dr("NOUNYU_POST_NO")), PI_dr("NOUNYU_ADR1"), PI_dr("NOUNYU_ADR2"))
            .Cell("**納入先_TEL").Value = Mae("TEL ", PI_dr("NOUNYU_TEL"))
            .Cell("**摘要").Value = PI_dr("TEKI_NM")
            ' The same screen comment prints on every page of every voucher.
            .Cell("**コメント").Value = m_Joken.Comment
        End With
    End Sub

    ' 空でない値を空白でつなぐ
    Private Function Ren(ByVal ParamArray PI_Values() As Object) As String
        ' DBNull becomes "", each value is trimmed and blanks are dropped. Example: (" A ",
        ' DBNull, "", "B") gives "A B"; all blank gives "".
        Return String.Join(" ", PI_Values.Select(Function(v) CStr(If(IsDBNull(v), "", v)).Trim).Where(Function(s) s <> "").ToArray())
    End Function

    ' 値があれば PI_Mae を前に付ける
    Private Function Mae(ByVal PI_Mae As String, ByVal PI_Value As Object) As String
        ' PI_Value must not be DBNull, since CStr of DBNull throws and that reaches the Catch in
        ' PrintJikko_DL21. Example: ("TEL ", " 1 ") gives "TEL 1".
        Return If(CStr(PI_Value).Trim = "", "", PI_Mae & CStr(PI_Value).Trim)
    End Function

    ' 数量・単価の印字: Zero = 小数部の 0 も印字、Space = 末尾の 0 を空白、Nasi = 末尾の 0 と小数点を落とす
    Private Function InjiDec(ByVal PI_Value As Decimal, ByVal PI_Kbn As enmInjiDecimalZero, ByVal PI_Keta As Integer) As String
        ' Invariant culture keeps "." as the decimal point, which the trimming at the end relies
        ' on.
        Dim strVal As String = PI_Value.ToString(Globalization.CultureInfo.InvariantCulture)
        Select Case PI_Kbn
            Case enmInjiDecimalZero.Zero : Return Com06.ToCurrency(Com06.ToEffectiveDigit_Zero(strVal, PI_Keta))
            Case enmInjiDecimalZero.Space : Return Com06.ToCurrency(Com06.ToEffectiveDigit(strVal, PI_Keta))
        End Select
        Dim s As String = Com06.ToCurrency(Com06.ToEffectiveDigit_Zero(strVal, PI_Keta))
        ' Any mode other than Zero and Space strips trailing zeros and then the point from the
        ' Zero form, so "12.500" becomes "12.5" and "12.000" becomes "12". With PI_Keta = 0 there
        ' is no fraction, and trimming is skipped so "100" does not become "1".
        Return If(PI_Keta = 0, s, s.TrimEnd("0"c).TrimEnd("."c))
    End Function
End Module
