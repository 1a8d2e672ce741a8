Imports System.Text
Imports System.Windows.Forms

' コード変更 (F70, 016 MDL_F70_001): ファイルの 旧コード・新コード の組で得意先コードを変える
Public Class FRM_F70_001Test
    Implements IDisposable

    ''' <summary>
    ''' Created and shown once per test in the constructor, and disposed in Dispose.
    ''' </summary>
    Private ReadOnly frm As FRM_F70_001
    ''' <summary>
    ''' The same temp file is overwritten by every Run.
    ''' </summary>
    Private ReadOnly m_strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "t70_code.txt")
    ' 得意先コードを持つ表と列 (請求先・相殺得意先も)
    Private ReadOnly m_Cols As String() = {"M32_TOKSK.TOKSK_CD", "M32_TOKSK.SEQSK_CD", "M33_GENBA.TOKSK_CD", "M42_SIRSK.SOUSAI_TOKSK_CD",
                                           "D11_URI_HD.TOKSK_CD", "D11_URI_HD.SEQSK_CD", "MR32_TOKSK_LOG.TOKSK_CD"}

    ''' <summary>
    ''' F70A is seeded into every column in m_Cols. F70C exists only in M32_TOKSK, so it can serve
    ''' as a new code that is already registered.
    ''' </summary>
    Public Sub New()
        Db.Start()
        Clean()
        Db.Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, SEQSK_CD) VALUES (@p0, 'F70A', '東建設', '本店', 'F70A'), (@p0, 'F70C', '西建設', '', 'F70C')", gstrKaiCd)
        Db.Exec("INSERT INTO M33_GENBA (KAISYA_CD, TOKSK_CD, GENBA_CD) VALUES (@p0, 'F70A', 'G1')", gstrKaiCd)
        Db.Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SOUSAI_TOKSK_CD) VALUES (@p0, 'F70S', 'F70A')", gstrKaiCd)
        Db.Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, TOKSK_CD, SEQSK_CD) VALUES (@p0, 7001, 'F70A', 'F70A')", gstrKaiCd)
        Db.Exec("INSERT INTO MR32_TOKSK_LOG (KAISYA_CD, TOKSK_CD, SEQSK_CD) VALUES (@p0, 'F70A', 'F70A')", gstrKaiCd)
        frm = New FRM_F70_001
        frm.Show()
        CType(Modal.GetMember(frm, "txtFilePath"), Control).Text = m_strFile
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        Clean()
    End Sub
    Private Sub Clean()
        Db.Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'F70%'; DELETE FROM M33_GENBA WHERE TOKSK_CD LIKE 'F70%'; DELETE FROM M42_SIRSK WHERE SIRSK_CD = 'F70S'; " &
                "DELETE FROM D11_URI_HD WHERE DATA_NO = 7001; DELETE FROM MR32_TOKSK_LOG WHERE TOKSK_CD LIKE 'F70%'; DELETE FROM C15_UNYO WHERE PG_ID = 'F70' AND UNYO_VAL LIKE '%[F70A]%'")
    End Sub

    ' ファイルを書いて F5 (実行) を押し、出たメッセージを返す
    Private Function Run(ByVal PI_Line As String) As List(Of String)
        ' One tab-separated old/new pair per line, written in code page 932 with a trailing CRLF.
        IO.File.WriteAllText(m_strFile, PI_Line & vbCrLf, Encoding.GetEncoding(932))
        ' Messages raised while F5 runs are collected by the Modal instance, and the Using block
        ' disposes it before returning.
        Using mdl As New Modal
            frm.btnF5.PerformClick()
            Return mdl.Messages
        End Using
    End Function

    ' 列ごとに得意先コードを持つ行の数 (旧, 新)
    Private Function Counts(ByVal PI_Old As String, ByVal PI_New As String) As List(Of String)
        Dim lst As New List(Of String)
        For Each s As String In m_Cols
            Dim t As String() = s.Split("."c), ds As New DataSet
            ' Each query returns "old count/new count" for one column; for example, after a full
            ' rename every column reads 0/1.
            gcnnMain.ExecuteAdapter("SELECT SUM(CASE WHEN " & t(1) & " = @p0 THEN 1 ELSE 0 END) || '/' || SUM(CASE WHEN " & t(1) & " = @p1 THEN 1 ELSE 0 END) FROM " & t(0), ds, "", PI_Old, PI_New)
            lst.Add(s & "=" & ds.Tables(0).Rows(0)(0).ToString)
        Next
        Return lst
    End Function

    <Fact>
    Public Sub RenamesCustomerInEveryTableWithItsHistoryRow()
        Assert.Equal({"1件の得意先コードを変更しました。"}, Run("F70A" & vbTab & "F70B"))
        Assert.Equal(m_Cols.Select(Function(s) s & "=0/1"), Counts("F70A", "F70B"))
        Dim item As ListViewItem = CType(Modal.GetMember(frm, "lstRireki"), ListView).Items(0)
        Assert.Equal("得意先コードを[F70A]から[F70B]に変更", item.SubItems(1).Text)
        ' The history row is expected to keep the name from before the change, TOKSK_NM1 and
        ' TOKSK_NM2 joined by a space.
        Assert.Equal("東建設 本店", item.SubItems(2).Text)                      ' 変更前の名称
    End Sub

    <Fact>
    Public Sub NewCodeThatExistsIsRefusedAndNothingChanges()
        Assert.Equal({"新コード [ F70C] は既に登録されているため指定できません"}, Run("F70A" & vbTab & "F70C"))
        ' After the refusal every column still holds the old code once. The new code appears only
        ' in M32_TOKSK, where it was seeded.
        Assert.Equal(m_Cols.Select(Function(s) s & "=1/" & If(s.StartsWith("M32_"), "1", "0")), Counts("F70A", "F70C"))
        Assert.Equal(0, CType(Modal.GetMember(frm, "lstRireki"), ListView).Items.Cast(Of ListViewItem).Count(Function(i) i.SubItems(1).Text.Contains("[F70A]")))
        ' 商品分類コードは 4 桁まで
        CType(Modal.GetMember(frm, "_cboTaisyo"), Ctl_GcColorCombo).SelectedIndex = MDL_F70_001.enmTaisyo.HinBnrCd1
        Assert.Equal({"新コード [ B7012 ] の桁数が4桁を超えています"}, Run("B701" & vbTab & "B7012"))
    End Sub

End Class
