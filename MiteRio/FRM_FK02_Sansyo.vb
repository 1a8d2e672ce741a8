''' <summary>
''' マスタの参照画面 (FK02_Search_* の PI_Sansyo = True)。先頭の列 (コード・名称) を一覧にし、
''' 絞り込みの文字を含む行だけを出す。Enter・ダブルクリック・「選択」で選び、Esc・「取消」でやめる。
''' </summary>
Public Class FRM_FK02_Sansyo
    Inherits Form

    ''' <summary>
    ''' Set only by SubSelect. It stays Nothing when the dialog is cancelled.
    ''' </summary>
    Public m_drSelect As DataRow                    '選んだ行
    ''' <summary>
    ''' A view over the caller's table. The grid is bound to it and the filter is applied to it, so
    ''' the caller's rows are not removed.
    ''' </summary>
    Private ReadOnly m_dv As DataView
    ''' <summary>
    ''' Number of titles passed in. The first that many table columns are shown and searched, so the
    ''' table needs at least that many columns.
    ''' </summary>
    Private ReadOnly m_intDispCol As Integer
    Private ReadOnly txtFind As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly spdList As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersVisible = False, .AutoGenerateColumns = False}

    Public Sub New(ByVal PI_MstNm As String, ByVal PI_Titles As String(), ByVal PI_Dt As DataTable, ByVal PI_TopCd As String)
        Me.Text = PI_MstNm & "参照"
        Me.Size = New Size(560, 480)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.KeyPreview = True
        m_dv = New DataView(PI_Dt)
        m_intDispCol = PI_Titles.Length
        ' Column i of the grid is bound to column i of the table. The first (code) column is
        ' narrower than the rest.
        For i As Integer = 0 To m_intDispCol - 1
            spdList.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = PI_Titles(i), .DataPropertyName = PI_Dt.Columns(i).ColumnName,
                                                                   .Width = If(i = 0, 110, 200)})
        Next
        spdList.DataSource = m_dv
        Dim pnlBtn As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        Dim btnOk As New Button With {.Text = "選択"}
        pnlBtn.Controls.AddRange(New Control() {btnCancel, btnOk})
        Controls.Add(spdList)
        Controls.Add(txtFind)
        Controls.Add(New Label With {.Text = "絞り込み (コード・名称の一部)", .Dock = DockStyle.Top, .Height = 18})
        Controls.Add(pnlBtn)
        Me.CancelButton = btnCancel
        AddHandler btnOk.Click, Sub() SubSelect()
        ' Header rows give RowIndex -1 and are ignored.
        AddHandler spdList.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then SubSelect()
        AddHandler txtFind.TextChanged, Sub() SubFind()
        ' The start row is chosen once the form is shown, with the grid already filled from the
        ' view.
        AddHandler Me.Shown, Sub() SubTop(PI_TopCd)
    End Sub

    ' コード PI_TopCd の行 (無ければ PI_TopCd 以上の最初の行) を選ぶ
    Private Sub SubTop(ByVal PI_TopCd As String)
        ' Ordinal comparison of the trimmed first column picks the first row whose code is equal
        ' to or after PI_TopCd in view order. For example, with codes 001, 005, 010 and PI_TopCd
        ' "004", row 005 is chosen; if no code qualifies, the current row is not moved.
        For i As Integer = 0 To m_dv.Count - 1
            If String.CompareOrdinal(CStr(m_dv(i)(0)).Trim, PI_TopCd) >= 0 Then
                spdList.CurrentCell = spdList.Rows(i).Cells(0)
                Exit For
            End If
        Next
        spdList.Focus()
    End Sub

    ' 表示列のどれかに絞り込みの文字を含む行だけにする
    Public Sub SubFind()
        ' The typed text is escaped for a DataView LIKE pattern: [, ], * and % are wrapped in
        ' brackets and a quote is doubled, e.g. a%b becomes a[%]b and O'K becomes O''K.
        Dim s As New Text.StringBuilder
        For Each c As Char In txtFind.Text
            s.Append(If("[]*%".IndexOf(c) >= 0, "[" & c & "]", If(c = "'"c, "''", c.ToString)))
        Next
        Dim lst As New List(Of String)
        For i As Integer = 0 To m_intDispCol - 1
            ' Each shown column is converted to text so number columns can be matched too, and the
            ' conditions are joined with OR to search every shown column.
            lst.Add("CONVERT([" & m_dv.Table.Columns(i).ColumnName & "], 'System.String') LIKE '%" & s.ToString & "%'")
        Next
        ' Empty text clears the filter and shows every row again.
        m_dv.RowFilter = If(txtFind.Text = "", "", String.Join(" OR ", lst))
    End Sub

    ' 選んだ行を返して閉じる
    Public Sub SubSelect()
        ' With no current row, for example when the filter matches nothing, nothing is selected
        ' and the dialog stays open.
        If spdList.CurrentRow Is Nothing Then Exit Sub
        m_drSelect = CType(spdList.CurrentRow.DataBoundItem, DataRowView).Row
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' KeyPreview is on, so Enter selects even while the filter box has focus.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            SubSelect()
        End If
    End Sub

End Class
