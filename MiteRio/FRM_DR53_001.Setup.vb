' Builds the layout of a two-tier grid and applies it to the form, then switches the form's areas
' between screen modes. SetSpdInfo fills the shared m_SpdInfo table with each field's column,
' tier, cell style and empty-row value. SpdInitialize and DispSetting_By_DenpyoKinou read that
' table to size spd1_Main, hide unused columns and place header titles, so SetSpdInfo has to run
' first. The Functions report through an RTN_OK/RTN_ERR result plus a ByRef message, while the
' Subs show their own message box. The remaining helpers set Enabled, Visible and AllowDrop
' through nested containers and position the cell editor.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Win.Editors
Imports MiteRio.Com01Def

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

    '定数

    'フィールド

    'コントロール

#Region " スプレッド項目情報 "

    ''' <summary>
    ''' スプレッドの項目情報を初期設定(関数あり)
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0：成功、0以外：失敗</returns>
    Private Function SetSpdInfo(ByRef PO_ErrMsg As String) As Integer
        ' Zero is the empty-row value given to the hidden FLGFLD cell in the second loop.
        Const INTEGER_NULL As Integer = 0
        ' Starts as failure so that every Exit Try and every exception returns RTN_ERR; only
        ' reaching the end of the Try sets RTN_OK.
        Dim Rtn As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""

            With m_SpdInfo
                ' Two tiers per grid row: every field below gets Dan 0 or 1, and the hidden-field
                ' loop wraps its tier back to 0 after 1.
                .DanSuu = 2                        '段数
                ' Both column counts start at zero and are grown in the loops below to the widest
                ' Retu+ColSpan of a visible field, or Retu+1 of a hidden field.
                .ColCnt_Dsp = 0                      '列数(表示列)
                .ColCnt_All = 0                      '列数(非表示含む)
                .FldCnt_Dsp = fldId.CanVisibleFldCnt '項目数(表示項目)
                .FldCnt_All = fldId.MaxCnt           '項目数(非表示含む)
                ' One entry per fldId value below MaxCnt, so fldId values are used directly as
                ' indexes into Fld here and in the other methods.
                ReDim .Fld(.FldCnt_All - 1)          '項目情報をクリア
                .BlankCellStyleNm = C_STYLENAME_TEXT '行が空の場合に行を新規行表示するためのセルスタイル
                .BlankCellValue = ""                 '行が空の場合に行を新規行表示するためのセル値
            End With

            ' Visible fields are the first CanVisibleFldCnt fldId values; each one needs a
            ' matching Case, because an unmatched index falls to Case Else and aborts the whole
            ' setup.
            For i As Integer = 0 To fldId.CanVisibleFldCnt - 1
                With m_SpdInfo.Fld(i)
                    ' The entry is reset first; ColSpan and any other property not set below keep
                    ' whatever value Initialize gives them.
                    .Initialize()
                    ' Nm is the enum member's text, so renaming a fldId member changes the stored
                    ' name.
                    .Nm = CType(i, fldId).ToString        '項目名称
                    .IsDisp = True                        '表示、非表示
                    .IsSkip = True                        'タブアクセス有無
                    .CanEditAsNewRow = False              '空行の入力可能時セル使用可否（trueの場合、空行でも入力可能）
                    ' Two fields that share a Retu stack in one column on different tiers, e.g.
                    ' HIKAZU and Hinmei both use column 3, on tiers 0 and 1.
                    Select Case i
                        Case fldId.DenpyoKbn
                            .Retu = 0
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.Seihokbn_Naiyo
                            .Retu = 0
                            .Dan = 1
                            ' Spanning 3 columns from column 0 on tier 1 puts this field beneath
                            ' DenpyoKbn, Kikaku and HonsyaHinban, which sit on tier 0 of columns
                            ' 0, 1 and 2.
                            .ColSpan = 3             '横結合数
                            .CellStyleNm = C_STYLENAME_TEXT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.Kikaku
                            .Retu = 1
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.HonsyaHinban
                            .Retu = 2
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.HIKAZU
                            .Retu = 3
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_RIGHT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.Hinmei
                            .Retu = 3
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_TEXT_RIGHT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.HIYMD
                            .Retu = 4
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_YMD
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.MakerHinban
                            .Retu = 5
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_CHK
                            ' Fields styled with C_STYLENAME_CHK or C_STYLENAME_SUR get the
                            ' Decimal 0D as their empty-row value, while text and date fields get
                            ' an empty string.
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.MakerMei
                            .Retu = 5
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.SiireTK
                            .Retu = 6
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_TEXT
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.Sire_HKSS_Kikaku
                            .Retu = 7
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_MID
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.SiireHinban
                            .Retu = 7
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.Rev
                            .Retu = 8
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_MID
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.Sire_HKSS_Kikaku_RevNo
                            .Retu = 8
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.EGW
                            .Retu = 9
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.EGW_Kikaku
                            .Retu = 10
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_MID
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.EGW_RevNo
                            .Retu = 10
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.MSDS_Kikaku
                            .Retu = 11
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_MID
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.MSDS_RevNo
                            .Retu = 11
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.HAS_Kikaku
                            .Retu = 12
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_MID
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.HAS_RevNo
                            .Retu = 12
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case fldId.DS_Kikaku
                            .Retu = 13
                            .Dan = 0
                            .CellStyleNm = C_STYLENAME_TEXT_MID
                            .ValueAsNewRow = ""          '空行の場合の表示値
                        Case fldId.DS_RevNo
                            .Retu = 13
                            .Dan = 1
                            .CellStyleNm = C_STYLENAME_SUR
                            .ValueAsNewRow = 0D         '空行の場合の表示値
                        Case Else
                            ' Reached when a visible fldId value has no Case; Exit Try leaves Rtn
                            ' at RTN_ERR and leaves m_SpdInfo only partly filled.
                            PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" & vbCrLf &
                                  "fldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。"
                            Exit Try
                    End Select

                    ' Tracks the rightmost column used by a visible field, span included:
                    ' Seihokbn_Naiyo gives 0+3=3, and a field at column 13 with a span of 1 gives
                    ' 14. ColCnt_All is kept equal to ColCnt_Dsp here and is widened only by
                    ' hidden fields.
                    If .Retu + .ColSpan > m_SpdInfo.ColCnt_Dsp Then
                        m_SpdInfo.ColCnt_Dsp = .Retu + .ColSpan
                        m_SpdInfo.ColCnt_All = .Retu + .ColSpan
                    End If
                End With
            Next

            ' Hidden fields are packed after the visible columns, two per column (tier 0, then
            ' tier 1). With ColCnt_Dsp 14, the first hidden field lands at column 14 tier 0, the
            ' second at column 14 tier 1 and the third at column 15 tier 0.
            Dim tmp_Col As Integer = m_SpdInfo.ColCnt_Dsp
            ' Starting at -1 makes the first increment give tier 0 without moving to a new column.
            Dim tmp_Dan As Integer = -1
            For i As Integer = fldId.CanVisibleFldCnt To fldId.MaxCnt - 1
                tmp_Dan = tmp_Dan + 1
                If tmp_Dan > 1 Then
                    tmp_Dan = 0
                    tmp_Col = tmp_Col + 1
                End If
                With m_SpdInfo.Fld(i)
                    .Initialize()
                    .Nm = CType(i, fldId).ToString 'スプレッドを構成しないが項目情報は必要な非表示項目
                    .Retu = tmp_Col   '非表示項目は列結合等を考慮しない暫定値を設定
                    .Dan = tmp_Dan     '非表示項目は列結合等を考慮しない暫定値を設定
                    .IsDisp = False                                             '表示、非表示
                    .IsSkip = True                                              'タブアクセス有無
                    .CanEditAsNewRow = False                                    '空行の入力可能時セル使用可否（trueの場合、空行でも入力可能）
                    ' FLGFLD is the only hidden field this loop accepts; any other fldId between
                    ' CanVisibleFldCnt and MaxCnt-1 aborts with the same mismatch message and
                    ' RTN_ERR.
                    If i = fldId.FLGFLD Then
                        .CellStyleNm = C_STYLENAME_INTEGER
                        .ValueAsNewRow = INTEGER_NULL '空行の場合の表示値
                    Else
                        PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" & vbCrLf &
                                   "fldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。"
                        Exit Try
                    End If
                    ' Hidden fields are given no span, so Retu+1 is the column count needed to
                    ' hold them.
                    If .Retu + 1 > m_SpdInfo.ColCnt_All Then
                        m_SpdInfo.ColCnt_All = .Retu + 1
                    End If
                End With
            Next

            Rtn = RTN_OK
        Catch ex As Exception
            ' Frame 0 is the current method, so the message carries the class and method name
            ' after the exception text; the other Try blocks in this class build their messages
            ' the same way.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try
        Return Rtn
    End Function

#End Region

    ''' <summary>
    ''' ショートカットキーを設定
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了、0以外:異常終了</returns>
    Private Function SetShortcutsAll(ByRef PO_ErrMsg As String) As Integer
        Dim Rtn As Integer = RTN_ERR
        ' Whatever is in lstFct when ToArray runs is what SetShortcuts receives; the list is left
        ' empty, so a zero-length array is passed.
        Dim lstFct As New List(Of String)

        Try
            PO_ErrMsg = ""

            lstFct.Clear()

            'ショートカット設定 
            Call SetShortcuts(Me, GcShortcut1, lstFct.ToArray, False)

            Rtn = RTN_OK

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try
        Return Rtn
    End Function

    ''' <summary>
    ''' 伝票機能ごとの表示設定等
    ''' </summary>
    ''' <returns>0:成功、0以外：失敗</returns>
    Private Function DispSetting_By_DenpyoKinou(ByRef PO_ErrMsg As String) As Integer
        Dim Rtn As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""

            'FK01にて選択した製品情報が検収管理マスタ上も作成されている場合、検収管理マスタの情報を表示
            If FK01.gstrSEIBI_HIN_CD <> "" Then
                ' Both records are reset before the lookup, so if the search fails g_SeibiHin
                ' keeps no values from an earlier product.
                g_SeibiHin.Initialize()
                gusrFK02_Hin.Initialize()
                ' On a failed lookup the method returns RTN_ERR with PO_ErrMsg still empty, and
                ' none of the header titles below are set.
                If FK02_Search_Hin(FK01.gstrSEIBI_HIN_CD, False, Nothing, FK02Siyokbn.SiyoAll) <> RTN_OK Then
                    Exit Try
                End If
                ' g_SeibiHin takes the lookup result from gusrFK02_Hin, and only after
                ' FK02_Search_Hin returned RTN_OK.
                g_SeibiHin = gusrFK02_Hin
            End If

            '規格項目ヘッダー
            With m_SpdInfo.Fld(fldId.Kikaku)
                ' Header cell positions come from m_SpdInfo, so SetSpdInfo must have run and
                ' spd1_Main must already have its columns; Kikaku sits at tier 0, column 1, so
                ' this writes header cell (0, 1).
                spd1_Main.ColumnHeader.Cells(.Dan, .Retu).Value = FK01.gstrKIKAKU_TITLE
            End With

            '社内整備1ヘッダー
            With m_SpdInfo.Fld(fldId.MSDS_RevNo)
                ' Uses header row 0 rather than the field's Dan: MSDS_RevNo is tier 1 of column
                ' 11, so the title goes above the column it shares with MSDS_Kikaku. HAS_RevNo and
                ' DS_RevNo below do the same for columns 12 and 13.
                spd1_Main.ColumnHeader.Cells(0, .Retu).Value = FK01.gstrSYANAI_SEIBI1_TITLE
            End With

            '社内整備2ヘッダー
            With m_SpdInfo.Fld(fldId.HAS_RevNo)
                spd1_Main.ColumnHeader.Cells(0, .Retu).Value = FK01.gstrSYANAI_SEIBI2_TITLE
            End With

            '社内整備3ヘッダー
            With m_SpdInfo.Fld(fldId.DS_RevNo)
                spd1_Main.ColumnHeader.Cells(0, .Retu).Value = FK01.gstrSYANAI_SEIBI3_TITLE
            End With

            Rtn = RTN_OK

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try
        Return Rtn
    End Function

#Region " ヘッダー部縮小処理 "

    ''' <summary>
    ''' ヘッダー部の縮小処理
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0：成功、0以外：失敗</returns>
    Private Function ShrinkHeaderPanel(ByRef PO_ErrMsg As String) As Integer
        Dim Rtn As Integer = RTN_ERR
        Dim ctl_Curent As New System.Windows.Forms.Control          'パネル内を操作する際の各コントロール用 
        Dim ctl_Parent As New Control          'パネル内を操作する際の親コントロール用 
        Dim blnVisibleExists As Boolean     '全ての入力項目が非表示状態のパネルを非表示にする際に表示中の項目が存在するかを表すフラグ
        Dim intPnlHdBottom As Integer = 0   'ヘッダー表示パネルの縦幅計算用一時変数

        Try
            PO_ErrMsg = ""

            '●入力項目が全て非表示のパネルを非表示に設定
            For Each ctl_Curent In pnlHd.Controls
                ' The runtime type name must be exactly "Panel", so only plain Panel children of
                ' pnlHd are inspected; controls of any other type are left as they are.
                If ctl_Curent.GetType.Name = "Panel" Then
                    '入力項目系コントロールが存在し、かつ可視状態のものが１つも無いパネルの場合
                    blnVisibleExists = False
                    For Each ctl_Parent In ctl_Curent.Controls
                        ' One visible child is enough to keep the panel shown; a panel with no
                        ' children at all ends up hidden.
                        If ctl_Parent.Visible = True Then
                            blnVisibleExists = True
                            Exit For
                        End If
                    Next
                    If blnVisibleExists = False Then
                        ctl_Curent.Visible = False
                    Else
                        ctl_Curent.Visible = True
                    End If
                End If
            Next

            '●ヘッダー部の縦幅を確定
            '非表示のパネルは縦幅を考慮せず、可視状態のパネルの最下部が入力項目の最下部であるとみなす
            For Each ctl_Curent In pnlHd.Controls
                ' Only visible Panels count; the bottom is the largest Top+Height, and grpHd gets
                ' that value plus 37 (1+34+2). A lowest panel at Top 60 with Height 90 gives 150,
                ' so grpHd becomes 187; with no visible panel it shrinks to 37.
                If ctl_Curent.GetType.Name = "Panel" And ctl_Curent.Visible = True Then
                    With ctl_Curent
                        If .Top + .Height > intPnlHdBottom Then
                            intPnlHdBottom = .Top + .Height
                        End If
                    End With
                End If
            Next

            'ヘッダー部の縦幅を設定
            grpHd.Height = intPnlHdBottom + (1 + 34 + 2)     '34はパネル上部タイトルバー用　2はパネル下部に控えているであろう境界線分

            Rtn = RTN_OK
        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try
        Return Rtn
    End Function

#End Region

#Region " スプレッド初期化  "
    ''' <summary>
    ''' スプレッドを初期状態に設定する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了、0以外:異常終了</returns>
    Private Function SpdInitialize(ByRef PO_ErrMsg As String) As Integer
        Dim Rtn As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""

            ' Settings on spd1 apply to the whole control, while the block below configures the
            ' spd1_Main sheet.
            spd1.TabStripPolicy = TabStripPolicy.Always     'シートタブ常時表示
            spd1.Dock = DockStyle.Fill

            'ベース関数
            SetFocusIndicator(spd1)
            '半角入力スプレッド設定（標準のショートカットキー設定を除去）
            ChangeInputmap(spd1)
            'セル選択なし
            spd1.SelectionBlockOptions = SelectionBlockOptions.None

            'スプレッド設定
            With spd1_Main
                .ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1  '行番号を数値で設定
                .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
                .SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
                ' Normal mode keeps cell-by-cell editing; single selection of one cell at a time
                ' is set just above.
                .OperationMode = OperationMode.Normal    '行追加・削除は行わないため固定にする
                .Rows.Default.Height = 20                '初期行高さ設定
                ' Index -1 addresses all rows here and all column-header rows on the next line, so
                ' neither can be resized by the user.
                .Rows(-1).Resizable = False              'スプレッド行拡張不許可
                .ColumnHeader.Rows(-1).Resizable = False 'ヘッダー行拡張不許可

                '行数は0のまま
                '列設定
                .ColumnCount = m_SpdInfo.ColCnt_All                             '列数
                ' Columns ColCnt_Dsp through ColCnt_All-1 hold only the hidden fields placed by
                ' SetSpdInfo, so that whole range is hidden; with 14 display columns and only
                ' FLGFLD hidden, this is column 14 alone.
                .Columns(m_SpdInfo.ColCnt_Dsp, m_SpdInfo.ColCnt_All - 1).Visible = False '非表示項目列の表示を抑止
            End With

            '全項目非表示の列を非表示に設定
            Dim intVisibles() As Boolean = New Boolean(m_SpdInfo.ColCnt_Dsp - 1) {}
            ' One flag per display column. The array is sized from ColCnt_Dsp, which SetSpdInfo
            ' made at least Retu+ColSpan for every visible field, so index j below stays in range.
            For i As Integer = 0 To intVisibles.Length - 1
                intVisibles(i) = False
            Next
            ' Marks every column a displayed field covers, span included: Seihokbn_Naiyo marks
            ' columns 0, 1 and 2.
            For i As Integer = 0 To fldId.CanVisibleFldCnt - 1
                If m_SpdInfo.Fld(i).IsDisp = True Then
                    For j As Integer = m_SpdInfo.Fld(i).Retu To m_SpdInfo.Fld(i).Retu + m_SpdInfo.Fld(i).ColSpan - 1
                        intVisibles(j) = True
                    Next
                End If
            Next
            ' A column is hidden only when no displayed field covers it on either tier, so a field
            ' set to IsDisp False in SetSpdInfo hides its column only if no other field shares
            ' that column.
            For i As Integer = 0 To intVisibles.Length - 1
                If intVisibles(i) = False Then
                    spd1_Main.Columns(i).Visible = False
                End If
            Next

            Rtn = RTN_OK
        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try
        Return Rtn
    End Function
#End Region

#Region " 画面モード設定 "

    ''' <summary>
    ''' 画面モードに応じて画面を使用可能／不能に設定する
    ''' </summary>
    ''' <param name="PI_Mode">画面モード</param>
    ''' <remarks></remarks>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        Dim strErrMsg As String = ""

        Try
            ' InitErr hides everything. KeyInp shows only the key group, with its inputs enabled.
            ' RirekiDsp and QuickDsp show the key, header and body areas with the key inputs
            ' locked, and only RirekiDsp also shows pnlRireki and enables F6.
            Select Case PI_Mode
                Case MyMode.InitErr
                    '初期化エラー時
                    With grpKey
                        .Enabled = False
                        .Visible = False   'チラつき防止のため
                    End With
                    With grpHd
                        .Enabled = False
                        .Visible = False   'チラつき防止のため
                    End With
                    With grpBd
                        .Enabled = False
                        .Visible = False   'チラつき防止のため
                    End With
                    With pnlRireki
                        .Enabled = False
                        .Visible = False   'チラつき防止のため
                    End With
                    ' The two maintenance labels are shown only in the two display modes.
                    lblMntPgId.Visible = False
                    lblMntPcNm.Visible = False

                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)

                Case MyMode.KeyInp
                    'キー入力時
                    With grpKey
                        .Enabled = True
                        .Visible = True
                        ' grpKey stays enabled in every mode except InitErr; whether the key can
                        ' be edited is set through the children of pnlKey instead, enabled here
                        ' and disabled in both display modes.
                        SetChildCtrlEnabled(pnlKey, True)
                    End With
                    With grpHd
                        .Enabled = False
                        .Visible = False
                    End With
                    With grpBd
                        .Enabled = False
                        .Visible = False   'チラつき防止のため
                    End With
                    With pnlRireki
                        .Enabled = False
                        .Visible = False   'チラつき防止のため
                    End With
                    lblMntPgId.Visible = False
                    lblMntPcNm.Visible = False

                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)

                Case MyMode.RirekiDsp
                    '履歴表示時
                    With grpKey
                        .Enabled = True
                        .Visible = True
                        SetChildCtrlEnabled(pnlKey, False)
                    End With
                    With grpHd
                        .Enabled = True
                        .Visible = True
                    End With
                    With grpBd
                        .Enabled = True
                        .Visible = True
                    End With
                    With pnlRireki
                        .Enabled = True
                        .Visible = True
                    End With
                    lblMntPgId.Visible = True
                    lblMntPcNm.Visible = True

                    ' F6 is usable only in this mode; every other mode sets it to OutOfUse.
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)

                Case MyMode.QuickDsp
                    'クイック表示時
                    With grpKey
                        .Enabled = True
                        .Visible = True
                        SetChildCtrlEnabled(pnlKey, False)
                    End With
                    With grpHd
                        .Enabled = True
                        .Visible = True
                    End With
                    With grpBd
                        .Enabled = True
                        .Visible = True
                    End With
                    With pnlRireki
                        .Enabled = False
                        .Visible = False  'チラつき防止のため
                    End With
                    lblMntPgId.Visible = True
                    lblMntPcNm.Visible = True

                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)

                Case Else
                    ' An unknown mode only produces a message; no control on screen is changed.
                    strErrMsg = "入力パラメータが不正です。" & vbCrLf &
                        "PI_Mode = " & CInt(PI_Mode) & "  " & "SubChangeModeプロシージャ"
            End Select

            ' Runs after the Select for every value, including one that fell to Case Else, so
            ' m_Mode holds the last mode passed in unless an exception was thrown first.
            m_Mode = PI_Mode

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        Finally
            ' The message box is shown in Finally, for both the Case Else message and a caught
            ' exception; an empty message shows nothing.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "検収更新履歴照会",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' PI_Container以下に配置されている全てのコントロールの使用可／不能を設定する
    ''' </summary>
    ''' <param name="PI_Container">設定を行うコントロールを含むコントロール</param>
    ''' <param name="PI_ChildEnabled">使用可／不能</param>
    ''' <remarks></remarks>
    Private Overloads Sub SetChildCtrlEnabled(ByRef PI_Container As Control, ByVal PI_ChildEnabled As Boolean)
        ' Recurses into Panel and GroupBox children without changing their own Enabled, so only
        ' the listed input types and Buttons are switched. TypeName compares exact class names, so
        ' classes derived from these are not matched, and any other control type is skipped.
        For Each tmp_Ctrl As Control In PI_Container.Controls()
            Select Case TypeName(tmp_Ctrl)
                Case "Ctl_GcColorText", "Ctl_GcColorNum", "Ctl_GcColorDate",
                     "Ctl_GcColorCombo", "Ctl_GcCdBox", "Ctl_ColorCheck",
                     "Ctl_ColorRadio", "Button"
                    tmp_Ctrl.Enabled = PI_ChildEnabled
                Case "Panel", "GroupBox"
                    If tmp_Ctrl.HasChildren = True Then
                        SetChildCtrlEnabled(tmp_Ctrl, PI_ChildEnabled)
                    End If
            End Select
        Next
    End Sub
#End Region

#Region " AllowDrop設定 "

    ''' <summary>
    ''' PI_Container以深の全GcTextBoxのうちサイドボタンを表示するもののDropDownコントロール(パネル)のAllowDropをTrueに設定する
    ''' </summary>
    ''' <param name="PI_Container">初期化対象コントロールを含むコンテナ</param>
    ''' <remarks>AllowDropをTrueのまま放置するとサイズ0の透明なコントロールのせいで謎のDragDropイベントが発生することがある</remarks>
    Private Overloads Sub InitChildCtrlAllowDrop(ByVal ParamArray PI_Container() As Control)
        ' Several root containers can be passed at once; the recursive call passes one child
        ' container at a time.
        For i As Integer = 0 To PI_Container.Length - 1
            For Each tmp_Ctrl As Control In PI_Container(i).Controls()
                Select Case True
                    ' TypeOf also matches classes derived from Ctl_GcColorText, unlike the
                    ' TypeName test in SetChildCtrlEnabled. Only the first side button decides:
                    ' AllowDrop is set when at least one button exists and the first is not
                    ' NotShown, and otherwise the drop-down is left unchanged.
                    Case TypeOf tmp_Ctrl Is Ctl_GcColorText
                        If DirectCast(tmp_Ctrl, Ctl_GcColorText).SideButtons.Count > 0 AndAlso
                            DirectCast(tmp_Ctrl, Ctl_GcColorText).SideButtons(0).Visible <> ButtonVisibility.NotShown _
                                Then DirectCast(tmp_Ctrl, Ctl_GcColorText).DropDown.AllowDrop = True
                    Case TypeOf tmp_Ctrl Is Panel, TypeOf tmp_Ctrl Is GroupBox
                        If tmp_Ctrl.HasChildren = True Then Call InitChildCtrlAllowDrop(tmp_Ctrl)
                End Select
            Next
        Next
    End Sub

#End Region

#Region " スプレッドエディタ表示 "

    ''' <summary>
    ''' エディターの表示
    ''' </summary>
    ''' <param name="PI_Row">スプレッドの行インデックス</param>
    ''' <param name="PI_Col">スプレッドの列インデックス</param>
    ''' <param name="PI_EditorFocus">エディタにフォーカスをあてるか否か</param>
    ''' <param name="PI_AutoSansyo">参照状態の時、エディタオープンと同時に参照ボタンを押下するか否か</param>
    ''' <remarks></remarks>
    Private Sub ShowEditor(ByVal PI_Row As Integer, ByVal PI_Col As Integer,
                           Optional ByVal PI_EditorFocus As Boolean = True, Optional PI_AutoSansyo As Boolean = False)
        Dim strErrMsg As String = ""

        Try
            '作業用のデータ領域に現在の行・列位置を保持
            m_curCol = PI_Col
            m_curRow = PI_Row
            ' Cleared so that, if SetEditor assigns no editor, the Nothing check below ends the
            ' method instead of reusing an earlier editor.
            m_curEditor = Nothing

            ' The description is shown only when the editor is going to take focus.
            If PI_EditorFocus = True Then
                '説明文を表示
                Call ShowSetumei("", PI_Row, PI_Col)
            End If

            '指定セルを表示
            If m_curRow >= 0 AndAlso m_curCol >= 0 Then
                With spd1
                    .ActiveSheet.SetActiveCell(m_curRow, m_curCol)
                    ' Nearest scrolls only as far as needed to bring the active cell into view.
                    .ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest,
                                                 FarPoint.Win.Spread.HorizontalPosition.Nearest)
                End With
            End If

            Call SetEditor()
            If m_curEditor Is Nothing Then
                ' Exit Sub still runs Finally, but the message is empty, so no box appears.
                Exit Sub
            End If

            'エディタのリサイズ
            Call ResizeEditor()

            'エディタの表示およびフォーカス設定
            m_curEditor.Show()
            ' The editor is resized before it is shown and then brought to the front; it takes
            ' focus only when PI_EditorFocus is True.
            m_curEditor.BringToFront()
            If PI_EditorFocus = True Then
                m_curEditor.Focus()
            End If

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "検収更新履歴照会",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

#End Region

End Class
