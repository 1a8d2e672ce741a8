' Builds and runs the SQL behind printing order forms (注文書) and quote-request forms (見積依頼書), and
' keeps the print settings those forms use. A Joken value held in m_Joken carries both the screen
' filters and the print options. SubMakeJokenSql turns the filters into m_JokenSql, which
' GetData_Denpyo splices into a header-list query and stores as m_dtDenpyo. GetData_Meisai then
' reads the detail lines for the headers listed in m_dtPrintOn, and UpdateFl_CHECK_FL or
' UpdateFl_DENHA_FL marks those same headers as issued inside one transaction. ReadUnyo_Kyoyu and
' WriteUnyo_Kyoyu load and save the print options as shared settings under the key "DL21".
Imports System.Text
Imports GrapeCity.Win.Editors

Module MDL_DL21_001
    ''' <summary>
    ''' Holds the WHERE fragment built by SubMakeJokenSql from m_Joken. Every clause ends in " AND
    ''' ", so whoever appends it must follow it with one more condition to close the chain, as
    ''' GetData_Denpyo does with the company code.
    ''' </summary>
    Public m_JokenSql As New StringBuilder

    ''' <summary>
    ''' Search and print conditions for one run. The filter fields feed SubMakeJokenSql. The print
    ''' options (Chumon_NotPrint_TnkKin through InjiHinCd) are the values saved and restored by
    ''' WriteUnyo_Kyoyu and ReadUnyo_Kyoyu.
    ''' </summary>
    Public Structure Joken
        Public Tyohyo As enmTyohyo
        Public HakkoKbn As enmHakkoKbn

        '　見積受注NO/処理年月日
        Public HDataNo As String
        Public PrintJigyouCd As String '印刷用 事業所コード
        Public ChgYmdFr As String
        Public ChgYmdTo As String
        'ｺﾒﾝﾄ
        Public Comment As String
        Public Chumon_NotPrint_TnkKin As Boolean
        Public Irai_NotPrint_Nebiki As Boolean
        Public SyuyakuOn As Boolean
        Public SurInjiDecZero As enmInjiDecimalZero
        Public TankaInjiDecZero As enmInjiDecimalZero
        Public InjiHinCd As Boolean

        '画面：範囲条件
        Public HtuNoFr As String
        Public HtuNoTo As String
        Public JyuNoFr As String
        Public JyuNoTo As String
        Public HtuYmdFr As String
        Public HtuYmdTo As String
        '画面：抽出条件
        Public SirskCd As String
        Public SirskNm_Like As String
        Public ChokusoNm_Like As String
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public NoukiYmdFr As String
        Public NoukiYmdTo As String
        Public Tekiyou_Like As String
        Public HinCd As String
        Public HinNm_Like As String
        Public Kenmei_Like As String
        Public Bikou_Like As String
        Public Mark As enmMark
        Public Inpman As String
        '補助
        Public SortSirskCd As Boolean
        Public SokudenPreviewOn As Boolean
        Public KoteiInjiNoukiYmd As Boolean

        ''' <summary>
        ''' Sets the form type to order form and the issue filter to not-yet-issued, sets the print
        ''' options to defaults, loads the stored settings, and then clears every filter.
        ''' </summary>
        Sub Initialize()
            Me.Tyohyo = enmTyohyo.Chyumon '0:注文書
            Me.HakkoKbn = enmHakkoKbn.Yet '1:未発行のみ
            '    '見積受注NO/処理年月日
            Me.HDataNo = ""
            ' Defaults to the global input office code. GetData_Meisai joins the office master on
            ' this value, so every printed line gets that office's name and print text, not the
            ' office of its own header.
            Me.PrintJigyouCd = gstrInpJigyou '印刷用 事業所コード
            Me.ChgYmdFr = ""
            Me.ChgYmdTo = ""
            'ｺﾒﾝﾄ
            Me.Comment = ""
            ' These print defaults are set before ReadUnyo_Kyoyu runs. That routine writes into
            ' m_Joken rather than Me, so the stored values replace these defaults only when
            ' Initialize is called on m_Joken itself.
            Me.Chumon_NotPrint_TnkKin = False ' 注文書  「 発行時 単価・金額を印刷しない」
            Me.Irai_NotPrint_Nebiki = True ' 見積依頼書  「 発行時 値引き行は印刷しない」
            Me.SyuyakuOn = False '祝 ONにて 依頼時 見積金額等を印刷  
            Me.SurInjiDecZero = enmInjiDecimalZero.Space ' 数量  「 小数点以下がゼロの場合」  0:なし  1:印刷する  2:印刷しない
            Me.TankaInjiDecZero = enmInjiDecimalZero.Space ' 単価  「 小数点以下がゼロの場合」  0:なし  1:印刷する  2:印刷しない
            Me.InjiHinCd = True ' 品名の後に品番を印刷する

            '共有情報を読み込み
            MDL_DL21_001.ReadUnyo_Kyoyu()

            '画面：抽出条件
            Me.HtuNoFr = ""
            Me.HtuNoTo = ""
            Me.JyuNoFr = ""
            Me.JyuNoTo = ""
            Me.HtuYmdFr = ""
            Me.HtuYmdTo = ""
            Me.SirskCd = ""
            Me.SirskNm_Like = ""
            Me.ChokusoNm_Like = ""
            Me.JigyouCd = ""
            Me.BukaCd = ""
            Me.TanCd = ""
            Me.NoukiYmdFr = ""
            Me.NoukiYmdTo = ""
            Me.Tekiyou_Like = ""
            Me.HinCd = ""
            Me.HinNm_Like = ""
            Me.Kenmei_Like = ""
            Me.Bikou_Like = ""
            ' All adds no CHECK_MK condition in SubMakeJokenSql, so marked and unmarked lines both
            ' match.
            Me.Mark = enmMark.All
            Me.Inpman = ""
            '補助
            Me.SortSirskCd = False
            Me.SokudenPreviewOn = True
            Me.KoteiInjiNoukiYmd = False
        End Sub
    End Structure


    ''' <summary>
    ''' Selects which header state and issued flag SubMakeJokenSql filters on. Chyumon uses
    ''' HTU_STATE 2 with DENHA_FL, and Irai uses HTU_STATE 1 with CHECK_FL.
    ''' </summary>
    Enum enmTyohyo
        Chyumon = 0
        Irai = 1
    End Enum

    ''' <summary>
    ''' Yet keeps headers whose issued flag is '0', Already keeps those with '1', and All leaves the
    ''' flag unfiltered.
    ''' </summary>
    Enum enmHakkoKbn
        All = 0
        Yet = 1
        Already = 2
    End Enum

    ''' <summary>
    ''' Stored as its integer value by WriteUnyo_Kyoyu and read back with CInt by ReadUnyo_Kyoyu, so
    ''' the numbers here must stay stable.
    ''' </summary>
    Enum enmInjiDecimalZero

        Nasi = 0 ' なし
        Zero = 1 '印刷する
        Space = 2 '印刷しない
    End Enum

    ''' <summary>
    ''' Maps to B.CHECK_MK: MarkOn requires 1, MarkOff requires 0, and All adds no condition.
    ''' </summary>
    Enum enmMark
        All = 0
        MarkOn = 1
        MarkOff = 2

    End Enum

    ''' <summary>
    ''' Loads one row per matching header into the "Denpyo" table of PO_ds and keeps a reference in
    ''' m_dtDenpyo. It returns 0 on success and -255 on failure; on failure PO_ErrMsg holds either a
    ''' fixed message or the exception text with the method name.
    ''' </summary>
    Public Function GetData_Denpyo(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim WW_sql As New StringBuilder

        GetData_Denpyo = -255

        Try
            PO_ErrMsg = ""

            WW_sql.Length = 0
            WW_sql.AppendLine("SELECT A.* FROM ")
            WW_sql.AppendLine("(")
            ' The join to D22_HTU_BD gives one row per body line. Every selected column is a
            ' header or master column, so DISTINCT collapses those rows back to one per header,
            ' even when several lines match a body filter.
            WW_sql.AppendLine("SELECT DISTINCT ")
            WW_sql.AppendLine(" H.DEN_YMD, ")
            WW_sql.AppendLine(" H.HDATA_NO, ")
            WW_sql.AppendLine(" H.HTU_NO, ")
            WW_sql.AppendLine(" H.HTU_STATE, ")
            WW_sql.AppendLine(" H.SIRSK_CD, ")
            WW_sql.AppendLine(" H.SIRSK_NM1, ")
            WW_sql.AppendLine(" H.SIRSK_NM2, ")
            WW_sql.AppendLine(" H.GOTANTOU, ")
            WW_sql.AppendLine(" H.POST_NO AS NOUNYU_POST_NO, ")
            WW_sql.AppendLine(" H.NOUNYU_CD, ")
            WW_sql.AppendLine(" H.NOUNYU_NM1, ")
            WW_sql.AppendLine(" H.NOUNYU_NM2, ")
            WW_sql.AppendLine(" H.ADR1, ")
            WW_sql.AppendLine(" H.ADR2, ")
            WW_sql.AppendLine(" H.TELNO, ")
            WW_sql.AppendLine(" H.NOUKI_YMD, ")
            WW_sql.AppendLine(" IsNull(TN.TAN_RM, '') AS TAN_RM, ")
            WW_sql.AppendLine(" IsNull(INP.TAN_RM, '') AS INPMAN_RM, ")
            ' The header number is also returned as text. GetData_Meisai and the flag updates join
            ' these values with commas into an IN list; for example, rows holding 101 and 105 give
            ' "IN (101,105)".
            WW_sql.AppendLine(" CAST(H.HDATA_NO AS varchar(2000)) AS HDATA_NO_CSV ")

            WW_sql.AppendLine("FROM ")
            WW_sql.AppendLine(" D21_HTU_HD AS H ")
            ' These are INNER joins, so a header with no body line, or with no supplier master row
            ' for the company, never appears in the list.
            WW_sql.AppendLine(" INNER JOIN D22_HTU_BD AS B ON B.HDATA_NO = H.HDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(" INNER JOIN M42_SIRSK AS SK ON SK.SIRSK_CD = H.SIRSK_CD AND SK.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(" LEFT JOIN M29_TANTO AS INP ON INP.TAN_CD = H.INPMAN AND INP.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Rebuilds m_JokenSql from the current m_Joken just before it is spliced in. Its
            ' return value and message are not checked here.
            Call SubMakeJokenSql(PO_ErrMsg)
            WW_sql.AppendLine("WHERE ")
            WW_sql.Append(m_JokenSql)

            ' Closes the trailing " AND " left by the last clause of m_JokenSql. When no filter
            ' applies, this becomes the only condition after the fixed DENKU_CD one.
            WW_sql.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(") AS A ")

            ' The DISTINCT runs in the subquery so the outer ORDER BY sorts the collapsed rows:
            ' newest document date first, then highest number.
            WW_sql.AppendLine(" ORDER BY ")
            WW_sql.AppendLine(" A.DEN_YMD DESC, A.HTU_NO DESC ")

            ' DataTableCollection.Remove throws when the table is absent, as on the first call.
            ' The empty Catch lets the load go ahead either way, and removing the old table avoids
            ' a name clash when the adapter fills "Denpyo" again.
            Try
                PO_ds.Tables.Remove("Denpyo")
            Catch ex As Exception
            End Try

            If gcnnMain.ExecuteAdapter(WW_sql.ToString, PO_ds, "Denpyo") < 0 Then
                PO_ErrMsg = "伝票データの読み込みに失敗しました"
                Exit Function
            End If

            ' Other code reads the header list through this shared reference. It is set only after
            ' a successful fill.
            m_dtDenpyo = PO_ds.Tables("Denpyo")

            GetData_Denpyo = 0
        Catch ex As Exception
            ' Frame 0 is this method's own frame, so the message names the module and method where
            ' the exception was caught.
            Dim wst As New StackTrace()
            Dim wsf As StackFrame = wst.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & wsf.GetMethod.ReflectedType.ToString & vbCrLf & wsf.GetMethod.Name
        End Try
    End Function


    ''' <summary>
    ''' Rewrites m_JokenSql from m_Joken. Each filter that is set adds one clause ending in " AND ",
    ''' in a fixed order, and an empty filter adds nothing. It always returns 0 once it reaches the
    ''' end and never sets PO_ErrMsg.
    ''' </summary>
    Public Function SubMakeJokenSql(ByRef PO_ErrMsg As String) As Integer

        m_JokenSql.Length = 0

        Dim WW_Sql As New StringBuilder
        Dim ds As New DataSet
        SubMakeJokenSql = -255

        With m_Joken


            ' Always added first, so body lines with DENKU_CD 091 never let a header match.
            m_JokenSql.AppendLine(" B.DENKU_CD <> 091 AND ")
            '画面：範囲条件
            If .HDataNo <> "" Then
                '   '単票
                m_JokenSql.AppendLine(" H.HDATA_NO = '" & Com06_ForSql(.HDataNo, False) & "' AND ")
            Else
                ' This branch runs only when no single document number is given; with HDataNo set,
                ' that one header is selected whatever its state or issued flag. The order-form
                ' flag DENHA_FL and request flag CHECK_FL are the ones set to 1 by
                ' UpdateFl_DENHA_FL and UpdateFl_CHECK_FL, so after issuing, a header drops out of
                ' the Yet list and appears under Already.
                Select Case .HakkoKbn
                    Case enmHakkoKbn.Yet
                        If .Tyohyo = enmTyohyo.Chyumon Then '注文書
                            m_JokenSql.AppendLine(" H.HTU_STATE = " & CStr(2) & " AND ")
                            m_JokenSql.AppendLine(" H.DENHA_FL = '0' AND ")
                        Else '依頼書
                            m_JokenSql.AppendLine(" H.HTU_STATE = " & CStr(1) & " AND ")
                            m_JokenSql.AppendLine(" H.CHECK_FL = '0' AND ")
                        End If
                    Case enmHakkoKbn.Already
                        If .Tyohyo = enmTyohyo.Chyumon Then '注文書
                            m_JokenSql.AppendLine(" H.HTU_STATE = " & CStr(2) & " AND ")
                            m_JokenSql.AppendLine(" H.DENHA_FL = '1' AND ")
                        Else '依頼書
                            m_JokenSql.AppendLine(" H.HTU_STATE = " & CStr(1) & " AND ")
                            m_JokenSql.AppendLine(" H.CHECK_FL = '1' AND ")
                        End If
                    Case Else
                        If .Tyohyo = enmTyohyo.Chyumon Then
                            m_JokenSql.AppendLine(" H.HTU_STATE = " & CStr(2) & " AND ")
                        Else
                            m_JokenSql.AppendLine(" H.HTU_STATE = " & CStr(1) & " AND ")
                        End If
                End Select
            End If
            ' Pads the From day with 00:00:00 and the To day with 23:59:59, so both boundary days
            ' are included in full.
            If .ChgYmdFr <> "" Then
                '   '更新処理日付(FR)
                m_JokenSql.AppendLine(" H.CHG_YMD >= '" & Com06_DayFmt(.ChgYmdFr) & " 00:00:00' AND ")
            End If
            If .ChgYmdTo <> "" Then
                '   '更新処理日付(TO)
                m_JokenSql.AppendLine(" H.CHG_YMD <= '" & Com06_DayFmt(.ChgYmdTo) & " 23:59:59' AND ")

            End If
            ' These number bounds are checked after Trim, so all-blank input adds no clause; the
            ' date bounds just below are checked without Trim.
            If .HtuNoFr.Trim <> "" Then
                '   '見積・受注NO(From)
                m_JokenSql.AppendLine(" H.HTU_NO >= '" & Com06_ForSql(.HtuNoFr, False) & "' AND ")
            End If
            If .HtuNoTo.Trim <> "" Then
                '   '見積・受注NO(To)
                m_JokenSql.AppendLine(" H.HTU_NO <= '" & Com06_ForSql(.HtuNoTo, False) & "' AND ")
            End If

            If .HtuYmdFr <> "" Then
                '   '見積（依頼）年月日(FROM）
                m_JokenSql.AppendLine(" H.DEN_YMD >= '" & Com06_ForSql(.HtuYmdFr, False) & "' AND ")
            End If

            If .HtuYmdTo <> "" Then
                '   '見積（依頼）年月日(TO）
                m_JokenSql.AppendLine(" H.DEN_YMD <= '" & Com06_ForSql(.HtuYmdTo, False) & "' AND ")

            End If

            '抽出条件
            If .SirskCd <> "" Then
                '   '先方コード
                m_JokenSql.AppendLine(" H.SIRSK_CD = '" & Com06_ForSql(.SirskCd, False) & "' AND ")
            End If

            ' Both sides are lowered and wrapped in %, giving a case-insensitive contains-match on
            ' either of the two name columns.
            If .SirskNm_Like <> "" Then
                '   '先方名(検索)
                m_JokenSql.AppendLine(" (LOWER(H.SIRSK_NM1) LIKE LOWER('%" & Com06_ForSql(.SirskNm_Like, False) & "%') OR " _
                                        & " LOWER(H.SIRSK_NM2) LIKE LOWER('%" & Com06_ForSql(.SirskNm_Like, False) & "%')) AND ")
            End If

            If .ChokusoNm_Like <> "" Then
                '   '直送先名(検索) 
                m_JokenSql.AppendLine(" (LOWER(H.NOUNYU_NM1) LIKE LOWER('%" & Com06_ForSql(.ChokusoNm_Like, False) & "%') OR " _
                                       & " LOWER(H.NOUNYU_NM2) LIKE LOWER('%" & Com06_ForSql(.ChokusoNm_Like, False) & "%')) AND ")

            End If

            If .JigyouCd <> "" Then
                '   '事業所コード 
                m_JokenSql.AppendLine(" H.JIGYOU_CD = '" & Com06_ForSql(.JigyouCd, False) & "' AND ")

            End If
            If .BukaCd <> "" Then
                '   '部課コード
                m_JokenSql.AppendLine(" H.BUKA_CD = '" & Com06_ForSql(.BukaCd, False) & "' AND ")

            End If
            If .TanCd <> "" Then
                '   '担当者コード
                m_JokenSql.AppendLine(" H.TAN_CD = '" & Com06_ForSql(.TanCd, False) & "' AND ")

            End If

            If .NoukiYmdFr.Trim <> "" Then
                '   '納期(FROM)
                m_JokenSql.AppendLine(" H.NOUKI_YMD >= '" & Com06_ForSql(.NoukiYmdFr, False) & "' AND ")

            End If
            If .NoukiYmdTo.Trim <> "" Then
                '   '納期(TO)
                m_JokenSql.AppendLine(" H.NOUKI_YMD <= '" & Com06_ForSql(.NoukiYmdTo, False) & "' AND ")

            End If

            If .Tekiyou_Like <> "" Then
                '   '摘要(検索)
                m_JokenSql.AppendLine(" (LOWER(H.TEKI_NM) LIKE LOWER('%" & Com06_ForSql(.Tekiyou_Like, False) & "%')) AND ")

            End If

            ' The filters on B test body-line columns. A header matches when at least one of its
            ' lines passes all of them, and the DISTINCT in GetData_Denpyo keeps it to one row.
            If .HinCd <> "" Then
                '   '品名CD
                m_JokenSql.AppendLine(" B.HIN_CD = '" & Com06_ForSql(.HinCd, False) & "' AND ")

            End If
            If .HinNm_Like <> "" Then
                '   '品名(検索)
                m_JokenSql.AppendLine(" (LOWER(B.HIN_NM1) LIKE LOWER('%" & Com06_ForSql(.HinNm_Like, False) & "%')) AND ")

            End If

            If .Bikou_Like <> "" Then
                '   '備考(検索)
                m_JokenSql.AppendLine(" (LOWER(B.BIKOU) LIKE LOWER('%" & Com06_ForSql(.Bikou_Like, False) & "%')) AND ")

            End If

            ' The mark condition also applies per body line, like the item filters above.
            If .Mark = enmMark.MarkOn Then
                '   'マーク有り
                m_JokenSql.AppendLine(" B.CHECK_MK = 1 AND ")
            ElseIf .Mark = enmMark.MarkOff Then
                'マーク無し
                m_JokenSql.AppendLine(" B.CHECK_MK = 0 AND ")
            End If

            If .Inpman <> "" Then
                '   '入力者
                m_JokenSql.AppendLine(" H.INPMAN = '" & Com06_ForSql(.Inpman, False) & "' AND ")

            End If

        End With

        ' Reached whenever the With block finishes; there is no failure path that returns -255.
        SubMakeJokenSql = 0

    End Function

    ''' <summary>
    ''' Loads the printable detail lines of every header in m_dtPrintOn into the "Meisai" table of
    ''' PO_ds and m_dtMeisai. Each row carries its header, supplier, staff, company, office and
    ''' supplier-item print data. It returns 0 on success and -255 on failure, with the same error
    ''' message handling as GetData_Denpyo.
    ''' </summary>
    Public Function GetData_Meisai(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim WW_sql As New StringBuilder

        GetData_Meisai = -255

        Try
            PO_ErrMsg = ""

            WW_sql.Length = 0

            WW_sql.AppendLine("SELECT ")
            WW_sql.AppendLine(" H.DEN_YMD, ")
            WW_sql.AppendLine(" H.HDATA_NO, ")
            WW_sql.AppendLine(" H.HTU_NO, ")
            WW_sql.AppendLine(" H.SIRSK_NM1, ")
            WW_sql.AppendLine(" H.SIRSK_NM2, ")
            WW_sql.AppendLine(" H.NOUNYU_CD, ")
            WW_sql.AppendLine(" H.NOUNYU_NM1, ")
            WW_sql.AppendLine(" H.NOUNYU_NM2, ")
            ' The header's delivery address columns are aliased with a NOUNYU_ prefix so they do
            ' not clash with the supplier master's POST_NO, ADR1, ADR2 and TELNO selected below.
            ' MEI_NOUKI_YMD separates the line delivery date from the header one in the same way.
            WW_sql.AppendLine(" H.POST_NO AS NOUNYU_POST_NO, ")
            WW_sql.AppendLine(" H.ADR1 AS NOUNYU_ADR1, ")
            WW_sql.AppendLine(" H.ADR2 AS NOUNYU_ADR2, ")
            WW_sql.AppendLine(" H.TELNO AS NOUNYU_TEL, ")
            WW_sql.AppendLine(" H.NOUKI_YMD, ")
            WW_sql.AppendLine(" H.GOTANTOU, ")
            WW_sql.AppendLine(" H.TEKI_NM, ")
            WW_sql.AppendLine(" H.TAX_PROC_FL, ")

            WW_sql.AppendLine(" B.DENKU_CD, ")
            WW_sql.AppendLine(" B.LINE_NO, ")
            WW_sql.AppendLine(" B.SUR, ")
            WW_sql.AppendLine(" B.TANI_NM, ")
            WW_sql.AppendLine(" B.HIN_CD, ")
            WW_sql.AppendLine(" B.HIN_NM1, ")
            WW_sql.AppendLine(" B.TANKA, ")
            WW_sql.AppendLine(" B.KIN, ")
            WW_sql.AppendLine(" B.IKKATUZEI, ")
            WW_sql.AppendLine(" B.BIKOU, ")
            WW_sql.AppendLine(" B.NOUKI_YMD AS MEI_NOUKI_YMD, ")

            WW_sql.AppendLine(" SK.POST_NO,")
            WW_sql.AppendLine(" SK.ADR1,")
            WW_sql.AppendLine(" SK.ADR2,")
            WW_sql.AppendLine(" SK.KEISYO_NM, ")
            WW_sql.AppendLine(" SK.SIRSK_CD,")
            WW_sql.AppendLine(" SK.TELNO,")
            WW_sql.AppendLine(" SK.FAXNO,")

            WW_sql.AppendLine(" IsNull(TN.TAN_NM, '') AS TAN_NM, ")

            ' The company columns are aliased with a KAISYA_ prefix for the same reason.
            WW_sql.AppendLine(" CO.KAISYA_NM AS KAISYA_NM, ")
            WW_sql.AppendLine(" CO.POST_NO AS KAISYA_POST_NO, ")
            WW_sql.AppendLine(" CO.ADR1 AS KAISYA_ADR1, ")
            WW_sql.AppendLine(" CO.ADR2 AS KAISYA_ADR2, ")
            WW_sql.AppendLine(" CO.TELNO AS KAISYA_TELNO, ")
            WW_sql.AppendLine(" CO.FAXNO AS KAISYA_FAXNO, ")

            ' The per-supplier item print code and name are optional. IsNull returns '' when no
            ' row exists for that supplier and item.
            WW_sql.AppendLine(" IsNull(INS.OUTHIN_CD, '') AS OUTHIN_CD, ")
            WW_sql.AppendLine(" IsNull(INS.HIN_NM, '') AS OUTHIN_NM1, ")

            WW_sql.AppendLine(" IsNull(JG.JIGYOU_NM, '') AS JIGYOU_NM, ")
            WW_sql.AppendLine(" IsNull(JG.PRINT_MOJI1, '') AS PRINT_MOJI1, ")
            WW_sql.AppendLine(" IsNull(JG.PRINT_MOJI2, '') AS PRINT_MOJI2, ")
            WW_sql.AppendLine(" IsNull(JG.PRINT_MOJI3, '') AS PRINT_MOJI3 ")

            WW_sql.AppendLine("FROM ")
            WW_sql.AppendLine(" D21_HTU_HD AS H ")
            WW_sql.AppendLine(" INNER JOIN D22_HTU_BD AS B ON B.HDATA_NO = H.HDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(" INNER JOIN M42_SIRSK AS SK ON SK.SIRSK_CD = H.SIRSK_CD AND SK.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' The office is chosen by m_Joken.PrintJigyouCd, not by a header column, so every line
            ' gets the same office name and print text.
            WW_sql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = '" & Com06_ForSql(m_Joken.PrintJigyouCd, False) & "' AND JG.KAISYA_CD = '" & gstrKaiCd & "' ")
            WW_sql.AppendLine(" LEFT JOIN M10_SIRSK_HIN_INSATU AS INS ON INS.SIRSK_CD = H.SIRSK_CD AND INS.HIN_CD = B.HIN_CD AND INS.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' An INNER join on the company code alone, so the result is empty if the company
            ' master row is missing.
            WW_sql.AppendLine(" INNER JOIN M02_KAISYA AS CO ON CO.KAISYA_CD = '" & gstrKaiCd & "' ")

            WW_sql.AppendLine("WHERE ")

            ' Drops DENKU_CD 091 lines, as the header search does, and the line numbered
            ' gunyTAX_LAST_LINE_NO.
            WW_sql.AppendLine(" B.DENKU_CD <> 091 AND ")
            WW_sql.AppendLine(" B.LINE_NO <> " & gunyTAX_LAST_LINE_NO & " AND  ")
            ' Only for request forms with Irai_NotPrint_Nebiki on, lines with DENKU_CD 012 or 022
            ' are also left out. Order forms always keep them.
            If m_Joken.Tyohyo = enmTyohyo.Irai AndAlso m_Joken.Irai_NotPrint_Nebiki Then
                WW_sql.AppendLine(" B.DENKU_CD <> 012 AND ")
                WW_sql.AppendLine(" B.DENKU_CD <> 022 AND ")
            End If

            Dim WW_NOs As String = ""

            ' Joins every HDATA_NO_CSV in m_dtPrintOn with commas, so m_dtPrintOn must hold at
            ' least one row before this is called. For example, rows 7, 9 and 12 give "7,9,12".
            For ii As Integer = 0 To m_dtPrintOn.Rows.Count - 1
                If ii = 0 Then
                    WW_NOs = m_dtPrintOn.Rows(ii).Item("HDATA_NO_CSV")
                Else
                    WW_NOs = WW_NOs & "," & m_dtPrintOn.Rows(ii).Item("HDATA_NO_CSV")
                End If
            Next
            ' The list is inserted without quotes, so each value must already be a valid SQL list
            ' item.
            WW_sql.AppendLine(" (H.HDATA_NO IN (" & WW_NOs & ")) AND  ")

            WW_sql.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Keeps each document's lines together and in line order, with documents newest first.
            WW_sql.AppendLine(" ORDER BY ")
            WW_sql.AppendLine(" H.DEN_YMD DESC, H.HDATA_NO DESC, B.LINE_NO ASC ")
            Try
                PO_ds.Tables.Remove("Meisai")
            Catch ex As Exception
            End Try

            If gcnnMain.ExecuteAdapter(WW_sql.ToString, PO_ds, "Meisai") < 0 Then
                PO_ErrMsg = "明細データの読み込みに失敗しました"
                Exit Function
            End If

            m_dtMeisai = PO_ds.Tables("Meisai")

            GetData_Meisai = 0
        Catch ex As Exception
            Dim wst As New StackTrace()
            Dim wsf As StackFrame = wst.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & wsf.GetMethod.ReflectedType.ToString & vbCrLf & wsf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Sets CHECK_FL = 1 on every header in m_dtPrintOn, which marks the request forms as issued.
    ''' Each row is first read for its lock state and then updated, all inside one transaction, so
    ''' any failure rolls back every row. It returns 0 on success and -255 otherwise.
    ''' </summary>
    Public Function UpdateFl_CHECK_FL(ByRef PO_ErrMsg As String) As Integer
        Dim WW_Sql As New StringBuilder
        Dim tErr As Com01Def.Com01Err
        UpdateFl_CHECK_FL = -255

        Dim WW_TRANS As Boolean = False

        Try
            PO_ErrMsg = ""

            tErr = gcnnMain.BeginTrans()
            If tErr <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            ' Tells the Finally block a transaction is open. It is cleared after Commit so a
            ' successful run is not rolled back.
            WW_TRANS = True

            For ii As Integer = 0 To m_dtPrintOn.Rows.Count - 1
                Dim WW_NO As String = m_dtPrintOn.Rows(ii).Item("HDATA_NO_CSV")

                '排他
                WW_Sql.Length = 0
                ' This read of CNTER is the lock check. Its Com01Err result decides whether the
                ' row may be updated.
                WW_Sql.AppendLine("SELECT CNTER FROM D21_HTU_HD WHERE HDATA_NO IN (" & WW_NO & ")" _
                                         & " AND KAISYA_CD = '" & gstrKaiCd & "'")
                Dim ds As New DataSet
                tErr = gcnnMain.ExecuteAdapter(WW_Sql.ToString, ds, "")
                ' Success goes on to the update; LockErr (busy elsewhere), Inv (deleted) and any
                ' other result each stop the loop with a message naming the document number.
                Select Case tErr
                    Case Com01Def.Com01Err.Success
                        '排他終了
                        ds.Dispose()
                        ds = Nothing
                        WW_Sql.Length = 0
                        WW_Sql.AppendLine("UPDATE D21_HTU_HD SET CHECK_FL = 1 WHERE HDATA_NO IN (" & WW_NO & ")" _
                                                 & " AND KAISYA_CD = '" & gstrKaiCd & "'")


                        tErr = gcnnMain.RunSql(WW_Sql.ToString, 0)
                        If tErr <> Com01Def.Com01Err.Success Then
                            PO_ErrMsg = "見積依頼書発行ﾌﾗｸﾞの更新に失敗しました"
                            Exit Try

                        End If

                    Case Com01Def.Com01Err.LockErr
                        PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません（受注データNo= " & WW_NO & "）"
                        Exit Try
                    Case Com01Def.Com01Err.Inv
                        PO_ErrMsg = "他の端末または他の処理により削除されています（受注データNo= " & WW_NO & "）"
                        Exit Try
                    Case Else
                        PO_ErrMsg = "見積受注データのロックに失敗しました（受注データNo= " & WW_NO & "）"
                        Exit Try
                End Select
            Next
            ' Reached only when every row passed its lock check and update; an empty m_dtPrintOn
            ' commits an empty transaction and returns 0.
            gcnnMain.Commit()
            WW_TRANS = False

            UpdateFl_CHECK_FL = 0

        Catch ex As Exception
            Dim wst As New StackTrace()
            Dim wsf As StackFrame = wst.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & wsf.GetMethod.ReflectedType.ToString & vbCrLf & wsf.GetMethod.Name
        Finally
            ' The function value is still -255 after any Exit Try or exception, so an open
            ' transaction is rolled back here.
            If UpdateFl_CHECK_FL <> 0 And WW_TRANS Then
                gcnnMain.RollBack()
                WW_TRANS = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as UpdateFl_CHECK_FL but sets DENHA_FL, which marks the order forms as issued, and uses
    ''' its own update-failure message.
    ''' </summary>
    Public Function UpdateFl_DENHA_FL(ByRef PO_ErrMsg As String) As Integer
        Dim WW_Sql As New StringBuilder
        Dim tErr As Com01Def.Com01Err
        UpdateFl_DENHA_FL = -255

        Dim WW_TRANS As Boolean = False

        Try
            PO_ErrMsg = ""

            tErr = gcnnMain.BeginTrans()
            If tErr <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            WW_TRANS = True

            For ii As Integer = 0 To m_dtPrintOn.Rows.Count - 1
                Dim WW_NO As String = m_dtPrintOn.Rows(ii).Item("HDATA_NO_CSV")

                '排他
                WW_Sql.Length = 0
                WW_Sql.AppendLine("SELECT CNTER FROM D21_HTU_HD WHERE HDATA_NO IN (" & WW_NO & ")" _
                                         & " AND KAISYA_CD = '" & gstrKaiCd & "'")
                Dim ds As New DataSet
                tErr = gcnnMain.ExecuteAdapter(WW_Sql.ToString, ds, "")
                Select Case tErr
                    Case Com01Def.Com01Err.Success
                        '排他終了
                        ds.Dispose()
                        ds = Nothing
                        WW_Sql.Length = 0
                        ' DENHA_FL is the flag SubMakeJokenSql tests for order forms under Yet and
                        ' Already.
                        WW_Sql.AppendLine("UPDATE D21_HTU_HD SET DENHA_FL = 1 WHERE HDATA_NO IN (" & WW_NO & ")" _
                                             & " AND KAISYA_CD = '" & gstrKaiCd & "'")


                        tErr = gcnnMain.RunSql(WW_Sql.ToString, 0)
                        If tErr <> Com01Def.Com01Err.Success Then
                            PO_ErrMsg = "注文書発行ﾌﾗｸﾞの更新に失敗しました"
                            Exit Try

                        End If

                    Case Com01Def.Com01Err.LockErr
                        PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません（受注データNo= " & WW_NO & "）"
                        Exit Try
                    Case Com01Def.Com01Err.Inv
                        PO_ErrMsg = "他の端末または他の処理により削除されています（受注データNo= " & WW_NO & "）"
                        Exit Try
                    Case Else
                        PO_ErrMsg = "見積受注データのロックに失敗しました（受注データNo= " & WW_NO & "）"
                        Exit Try
                End Select
            Next
            gcnnMain.Commit()
            WW_TRANS = False

            UpdateFl_DENHA_FL = 0

        Catch ex As Exception
            Dim wst As New StackTrace()
            Dim wsf As StackFrame = wst.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & wsf.GetMethod.ReflectedType.ToString & vbCrLf & wsf.GetMethod.Name
        Finally
            If UpdateFl_DENHA_FL <> 0 And WW_TRANS Then
                gcnnMain.RollBack()
                WW_TRANS = False
            End If
        End Try
    End Function

    '----------------------------------------------------------
    '   共有情報を読み込み
    '----------------------------------------------------------
    Public Sub ReadUnyo_Kyoyu()

        ' Reads each stored print option for "DL21" into m_Joken. WW_Ret_Msg is filled by each
        ' read but never checked, and any exception ends the reads early, leaving the options not
        ' yet read at their current values.
        Dim WW_Ret_Msg As String = ""

        Try

            Dim WW_STR As String

            '注文書  「 発行時 単価・金額を印刷しない」
            WW_STR = ""
            ' WW_STR is reset before each read, so a key that returns nothing falls to that
            ' option's default branch instead of reusing the previous value.
            FK01_GetUnyoInfoOne("DL21", "", "CHUMON_NOT_PRINT_TNK_KIN", WW_STR, WW_Ret_Msg, "", "", "")
            ' Anything but "1" sets False.
            If WW_STR = "1" Then
                m_Joken.Chumon_NotPrint_TnkKin = True
            Else
                m_Joken.Chumon_NotPrint_TnkKin = False
            End If

            '見積依頼書  「 発行時 値引き行は印刷しない」
            WW_STR = ""
            FK01_GetUnyoInfoOne("DL21", "", "IRAI_NOT_PRINT_NEBIKI", WW_STR, WW_Ret_Msg, "", "", "")
            ' The opposite default to the order-form flag: only "0" turns this off, so a missing
            ' setting leaves discount-line suppression on.
            If WW_STR = "0" Then
                m_Joken.Irai_NotPrint_Nebiki = False
            Else
                m_Joken.Irai_NotPrint_Nebiki = True
            End If

            '祝 ONにて 依頼時 見積金額等を印刷  
            WW_STR = ""
            FK01_GetUnyoInfoOne("DL21", "", "SYUYAKU_ON", WW_STR, WW_Ret_Msg, "", "", "")
            If WW_STR = "1" Then
                m_Joken.SyuyakuOn = True
            Else
                m_Joken.SyuyakuOn = False
            End If


            'ｺﾒﾝﾄ
            WW_STR = ""
            FK01_GetUnyoInfoOne("DL21", "", "COMMENT", WW_STR, WW_Ret_Msg, "", "", "")
            ' Trimmed, so leading or trailing blanks are never kept in the comment.
            m_Joken.Comment = WW_STR.Trim

            '数量  「 小数点以下がゼロの場合」  0:なし  1:印刷する  2:印刷しない
            WW_STR = ""
            FK01_GetUnyoInfoOne("DL21", "", "SUR_INJI_DEC_ZERO", WW_STR, WW_Ret_Msg, "", "", "")
            ' CInt fails on an empty or non-numeric string, and the empty Catch then keeps the
            ' current value; for example, "1" sets Zero and "" leaves it unchanged.
            Try
                m_Joken.SurInjiDecZero = CInt(WW_STR)
            Catch ex As Exception
                '今のまま
            End Try

            '単価  「 小数点以下がゼロの場合」  0:なし  1:印刷する  2:印刷しない
            WW_STR = ""
            FK01_GetUnyoInfoOne("DL21", "", "TANKA_INJI_DEC_ZERO", WW_STR, WW_Ret_Msg, "", "", "")
            Try
                m_Joken.TankaInjiDecZero = CInt(WW_STR)
            Catch ex As Exception
                '今のまま
            End Try

            '品名の後に品番を印刷する
            WW_STR = ""
            FK01_GetUnyoInfoOne("DL21", "", "INJI_HIN_CD", WW_STR, WW_Ret_Msg, "", "", "")
            ' Like the request discount flag: only "0" turns it off, so any other value leaves the
            ' product code printed.
            If WW_STR = "0" Then
                m_Joken.InjiHinCd = False
            Else
                m_Joken.InjiHinCd = True
            End If

        Catch ex As Exception

        End Try

    End Sub

    '----------------------------------------------------------
    '   共有情報を書き込み
    '----------------------------------------------------------
    Public Sub WriteUnyo_Kyoyu()

        ' Saves each print option under "DL21" in the form ReadUnyo_Kyoyu parses: flags as "1" or
        ' "0", decimal-zero modes as their integer values, and the comment as is. Write errors are
        ' swallowed, so a failure stops the remaining writes without notice.
        Dim WW_Ret_Msg As String = ""

        Try


            '注文書  「 発行時 単価・金額を印刷しない」
            If m_Joken.Chumon_NotPrint_TnkKin = True Then
                ' Writing "1" or "0" for each flag lets the read side restore it whichever default
                ' it uses.
                FK01_WriteUnyoInfo("DL21", "", "CHUMON_NOT_PRINT_TNK_KIN", "1", WW_Ret_Msg, True, True, "", "", "")
            Else
                FK01_WriteUnyoInfo("DL21", "", "CHUMON_NOT_PRINT_TNK_KIN", "0", WW_Ret_Msg, True, True, "", "", "")
            End If


            '見積依頼書  「 発行時 値引き行は印刷しない」
            If m_Joken.Irai_NotPrint_Nebiki = True Then
                FK01_WriteUnyoInfo("DL21", "", "IRAI_NOT_PRINT_NEBIKI", "1", WW_Ret_Msg, True, True, "", "", "")
            Else
                FK01_WriteUnyoInfo("DL21", "", "IRAI_NOT_PRINT_NEBIKI", "0", WW_Ret_Msg, True, True, "", "", "")
            End If

            '祝 ONにて 依頼時 見積金額等を印刷  
            If m_Joken.SyuyakuOn = True Then
                FK01_WriteUnyoInfo("DL21", "", "SYUYAKU_ON", "1", WW_Ret_Msg, True, True, "", "", "")
            Else
                FK01_WriteUnyoInfo("DL21", "", "SYUYAKU_ON", "0", WW_Ret_Msg, True, True, "", "", "")
            End If


            ' Saved without trimming; ReadUnyo_Kyoyu trims it on the next load.
            FK01_WriteUnyoInfo("DL21", "", "COMMENT", m_Joken.Comment, WW_Ret_Msg, True, True, "", "", "")

            ' The enum is written as its number, for example Space as "2", so CInt in
            ' ReadUnyo_Kyoyu turns it back into the same member.
            FK01_WriteUnyoInfo("DL21", "", "SUR_INJI_DEC_ZERO", CInt(m_Joken.SurInjiDecZero).ToString, WW_Ret_Msg, True, True, "", "", "")

            FK01_WriteUnyoInfo("DL21", "", "TANKA_INJI_DEC_ZERO", CInt(m_Joken.TankaInjiDecZero).ToString, WW_Ret_Msg, True, True, "", "", "")

            If m_Joken.InjiHinCd = True Then
                FK01_WriteUnyoInfo("DL21", "", "INJI_HIN_CD", "1", WW_Ret_Msg, True, True, "", "", "")
            Else
                FK01_WriteUnyoInfo("DL21", "", "INJI_HIN_CD", "0", WW_Ret_Msg, True, True, "", "", "")
            End If
        Catch ex As Exception

        End Try

    End Sub

End Module
