''' <summary>
''' 商品マスタ (M52_HIN)。会社コード gstrKaiCd の範囲。戻り値は 0:正常、負:エラー (メッセージは PO_ErrMsg)。
''' </summary>
Public Class CLS_M52_Hin

    ''' <summary>
    ''' Connection used for the read, for opening and ending transactions, and for the writes below;
    ''' the constructor refuses Nothing so later calls never meet a missing connection.
    ''' </summary>
    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then Throw New Exception("CLS_M52_Hin初期化エラー  PI_Com01がNothingです")
        m_Com01 = PI_Com01
    End Sub

    ' 書かない列 (会社・登録日時・更新日時・入力担当者・更新回数と、読込時に引いた名称)
    Private Shared ReadOnly C_NOWRITE As String() = {"KAISYA_CD", "TRK_YMD", "MNT_YMD", "INPMAN", "CNTER",
        "HIN_BNR_NM1", "HIN_BNR_NM2", "HIN_BNR_NM3", "SEIBI_BNR_NM", "JIGYOU_RM", "TOKSK_RM", "SIRSK_RM"}

    ' 商品を名称付きでコード順に PO_Ds の表 "M52" へ。PI_JigyouCd が "" なら全事業所。0:正常 15:無し -255:エラー
    Public Function GetHin(ByVal PI_JigyouCd As String, ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' Every name comes from a LEFT JOIN, so a product whose codes have no master row is still
        ' returned, with '' for that name; levels 2 and 3 of the category are matched under their
        ' parent codes, e.g. a level-3 name is found only where KBN is '3' and its CD1 and CD2
        ' equal the product's CD1 and CD2.
        Dim strSql As String = "SELECT HN.*, IsNull(B1.HIN_BNR_NM, '') AS HIN_BNR_NM1, IsNull(B2.HIN_BNR_NM, '') AS HIN_BNR_NM2, IsNull(B3.HIN_BNR_NM, '') AS HIN_BNR_NM3, " &
            " IsNull(SB.SEIBI_BNR_NM, '') AS SEIBI_BNR_NM, IsNull(JG.JIGYOU_RM, '') AS JIGYOU_RM, IsNull(TK.TOKSK_RM, '') AS TOKSK_RM, IsNull(SR.SIRSK_RM, '') AS SIRSK_RM " &
            "FROM M52_HIN AS HN " &
            " LEFT JOIN M51_HIN_BNR AS B1 ON B1.HIN_BNR_KBN = '1' AND B1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND B1.KAISYA_CD = HN.KAISYA_CD " &
            " LEFT JOIN M51_HIN_BNR AS B2 ON B2.HIN_BNR_KBN = '2' AND B2.HIN_BNR_CD1 = HN.HIN_BNR_CD1 AND B2.HIN_BNR_CD = HN.HIN_BNR_CD2 AND B2.KAISYA_CD = HN.KAISYA_CD " &
            " LEFT JOIN M51_HIN_BNR AS B3 ON B3.HIN_BNR_KBN = '3' AND B3.HIN_BNR_CD1 = HN.HIN_BNR_CD1 AND B3.HIN_BNR_CD2 = HN.HIN_BNR_CD2 AND B3.HIN_BNR_CD = HN.HIN_BNR_CD3 AND B3.KAISYA_CD = HN.KAISYA_CD " &
            " LEFT JOIN M72_SEIBI_BNR AS SB ON SB.SEIBI_BNR_CD = HN.SEIBI_BNR_CD AND SB.KAISYA_CD = HN.KAISYA_CD " &
            " LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = HN.JIGYOU_CD AND JG.KAISYA_CD = HN.KAISYA_CD " &
            " LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = HN.TOKSK_CD AND TK.KAISYA_CD = HN.KAISYA_CD " &
            " LEFT JOIN M42_SIRSK AS SR ON SR.SIRSK_CD = HN.SIRSK_CD AND SR.KAISYA_CD = HN.KAISYA_CD " &
            "WHERE HN.KAISYA_CD = @p0 AND (@p1 = '' OR HN.JIGYOU_CD = @p1) ORDER BY HN.HIN_CD"
        ' @p1 appears twice, so an empty PI_JigyouCd makes the first half of the OR true and every
        ' office is returned; rows go into table "M52", and if PO_Ds already has that table they
        ' are added to it.
        Select Case m_Com01.ExecuteAdapter(strSql, PO_Ds, "M52", gstrKaiCd, PI_JigyouCd)
            Case Com01Def.Com01Err.Inv : Return 15
            Case Com01Def.Com01Err.Ok : Return 0
            Case Else
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Return -255
        End Select
    End Function

    ' 商品を追加する (PI_Row の列を書く)
    Public Function FncInsert(ByVal PI_Row As DataRow, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Insert path: PI_Add True skips the CNTER check and builds an INSERT.
        Return FncKousin(PI_Row, True, PI_CanCommit, PO_ErrMsg)
    End Function

    ' 商品を更新する (更新回数 CNTER を照合し +1)
    Public Function FncUpdate(ByVal PI_Row As DataRow, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Return FncKousin(PI_Row, False, PI_CanCommit, PO_ErrMsg)
    End Function

    ' 商品を削除する (更新と同じく更新回数 CNTER を照合する)
    Public Function FncDelete(ByVal PI_Row As DataRow, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Delete runs the update path first, so it gets the same CNTER check, and only then is the
        ' statement swapped for a DELETE.
        Return FncKousin(PI_Row, False, PI_CanCommit, PO_ErrMsg, True)
    End Function

    ''' <summary>
    ''' Shared body of insert, update and delete; PI_CanCommit True means this call opens and ends
    ''' its own transaction, False means it runs inside whatever transaction the caller holds.
    ''' Returns 0, -100 (CNTER mismatch or duplicate key), -150 (row already deleted) or -255.
    ''' </summary>
    Private Function FncKousin(ByVal PI_Row As DataRow, ByVal PI_Add As Boolean, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String,
                               Optional ByVal PI_Del As Boolean = False) As Integer
        ' True only while this call owns an open transaction; the Finally block rolls back
        ' whenever it is still True, so every early Return after BeginTrans undoes the work.
        Dim blnTrn As Boolean = False
        Dim strCd As String = CStr(PI_Row("HIN_CD"))
        Dim strKey As String = "(商品マスタ　商品コード[" & strCd & "])"
        PO_ErrMsg = ""
        Try
            If PI_CanCommit Then
                If m_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Return -255
                End If
                blnTrn = True
            End If
            ' Read once so that on insert TRK_YMD and MNT_YMD get the identical time, both bound
            ' to @p2.
            Dim strNow As String = m_Com01.GetSvrTime(False)
            Dim lstCol As New List(Of String)
            ' The first four values fill @p0 to @p3 in this order (company, code, time, entry
            ' person); the row's writable columns follow from @p4, e.g. two such columns become
            ' @p4 and @p5.
            Dim lstVal As New List(Of Object) From {gstrKaiCd, strCd, strNow, PI_Row("INPMAN")}
            For Each col As DataColumn In PI_Row.Table.Columns
                ' Columns in C_NOWRITE or HIN_CD are skipped because they are either set at the
                ' fixed slots above or must not be overwritten; names are compared upper-cased
                ' since the DataTable's column names may come back in either case.
                If Array.IndexOf(C_NOWRITE, col.ColumnName.ToUpper) >= 0 OrElse col.ColumnName.ToUpper = "HIN_CD" Then Continue For
                lstCol.Add(col.ColumnName.ToUpper)
                lstVal.Add(PI_Row(col))
            Next
            Dim strSql As String
            If PI_Add Then
                strSql = "INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, TRK_YMD, MNT_YMD, INPMAN"
                ' With two writable columns X and Y this yields "(KAISYA_CD, HIN_CD, TRK_YMD,
                ' MNT_YMD, INPMAN, X, Y) VALUES (@p0, @p1, @p2, @p2, @p3, @p4, @p5)".
                Dim strP As String = "@p0, @p1, @p2, @p2, @p3"
                For i As Integer = 0 To lstCol.Count - 1
                    strSql &= ", " & lstCol(i)
                    strP &= ", @p" & (i + 4)
                Next
                strSql &= ") VALUES (" & strP & ")"
            Else
                ' 読んだ後に他で更新・削除されていれば更新しない
                Dim ds As New DataSet
                ' Here the code is @p0 and the company @p1, the opposite of the write statements;
                ' the count is read inside the same transaction as the write that follows.
                Select Case m_Com01.ExecuteAdapter("SELECT CNTER FROM M52_HIN WITH (UPDLOCK) WHERE HIN_CD = @p0 AND KAISYA_CD = @p1", ds, "", strCd, gstrKaiCd)
                    Case Com01Def.Com01Err.Ok
                        ' Example: the caller read the product with CNTER 3, another terminal has
                        ' since saved it and the table now holds 4, so this save is refused with
                        ' -100.
                        If CInt(ds.Tables(0).Rows(0)("CNTER")) <> CInt(PI_Row("CNTER")) Then
                            PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。" & strKey
                            Return -100
                        End If
                    Case Com01Def.Com01Err.Inv
                        PO_ErrMsg = "他の端末または他の処理により削除されています。" & strKey
                        Return -150
                    ' Lock and other read failures end here with -255.
                    Case Else
                        PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。" & strKey
                        Return -255
                End Select
                ' CNTER is raised in SQL so the next caller still holding the old value fails the
                ' comparison above.
                strSql = "UPDATE M52_HIN SET MNT_YMD = @p2, INPMAN = @p3, CNTER = (CNTER + 1)"
                For i As Integer = 0 To lstCol.Count - 1
                    strSql &= ", " & lstCol(i) & " = @p" & (i + 4)
                Next
                strSql &= " WHERE KAISYA_CD = @p0 AND HIN_CD = @p1"
                If PI_Del Then
                    ' The DELETE has only @p0 and @p1, so the value list is cut back to its first
                    ' two entries to match.
                    strSql = "DELETE FROM M52_HIN WHERE KAISYA_CD = @p0 AND HIN_CD = @p1"
                    lstVal.RemoveRange(2, lstVal.Count - 2)
                End If
            End If
            ' PrKeyErr comes from a unique-key violation, i.e. inserting a code that already
            ' exists, and is reported as -100 like a CNTER conflict.
            Select Case m_Com01.RunSql(strSql, 0, lstVal.ToArray())
                Case Com01Def.Com01Err.Ok
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。" & strKey
                    Return -100
                Case Else
                    PO_ErrMsg = "商品マスタの" & If(PI_Add, "追加", If(PI_Del, "削除", "更新")) & "に失敗しました。" & strKey
                    Return -255
            End Select
            If blnTrn Then
                ' blnTrn is cleared after the commit so the Finally block does not roll the
                ' finished work back.
                m_Com01.Commit()
                blnTrn = False
            End If
            Return 0
        Catch ex As Exception
            ' Unexpected exceptions, such as a CNTER value CInt cannot convert, become -255; the
            ' Finally block still rolls back an owned transaction.
            PO_ErrMsg = ex.Message
            Return -255
        Finally
            If blnTrn Then m_Com01.RollBack()
        End Try
    End Function

    ' 大文字・小文字だけが違う同じコードの商品があれば -100
    Public Function CheckCd_Lower(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        ' Same shared check as the supplier master, pointed at the product table.
        Return MstDef.CheckCd_Lower(m_Com01, "M52_HIN", "HIN_CD", PI_Cd, "商品マスタ", "商品コード", PO_ErrMsg)
    End Function

End Class
