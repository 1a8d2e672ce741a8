''' <summary>
''' 見積明細表 (LU03) の条件と進捗画面、保存した条件 (C15_UNYO、PG_ID 'LU03'、キー "Joken&lt;No&gt;_&lt;項目&gt;") の番号と読込。
''' </summary>
Partial Module MDL_LU03_001

    Public m_Joken As Joken
    Public m_frmSyori As FRM_COM09_001

    ' 条件名 PI_JokenNm の条件番号。0 = あり (PO_JokenNo)、15 = なし、-255 = エラー
    Public Function GetJokenNo(ByVal PI_JokenNm As String, ByRef PO_JokenNo As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        ' The LIKE pattern picks up keys such as "Joken3_JokenNm". The backslash before the
        ' underscore makes it match a literal underscore instead of any single character, the same
        ' escaping ReadUserJoken applies to PI_Head.
        Select Case gcnnMain.ExecuteAdapter("SELECT UNYO_KEY FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'LU03' AND TAN_CD = '' AND UNYO_KEY LIKE 'Joken%\_JokenNm' AND UNYO_VAL = @p1",
                                            ds, "", gstrKaiCd, PI_JokenNm)
            Case Com01Def.Com01Err.Success
                Dim strKey As String = CStr(ds.Tables(0).Rows(0)("UNYO_KEY"))
                ' Only the first returned row is used. The number is the text between the
                ' 5-character prefix "Joken" and the first underscore. For "Joken12_JokenNm",
                ' IndexOf("_") is 7, so Substring(5, 2) gives "12".
                PO_JokenNo = CInt(strKey.Substring(5, strKey.IndexOf("_"c) - 5))
                Return 0
            Case Com01Def.Com01Err.Inv
                ' When no row matches, PO_JokenNo keeps whatever value the caller passed in.
                Return 15
        End Select
        ' Any result other than Success or Inv ends here.
        PO_ErrMsg = "運用設定マスタの読み込みに失敗しました。"
        Return -255
    End Function

    ' 新しい条件番号 (保存済みの最大の番号 + 1)。0 = 正常、-255 = エラー
    Public Function GetNewJokenNo(ByRef PO_JokenNo As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim ds As New DataSet
        PO_ErrMsg = ""
        If gcnnMain.ExecuteAdapter("SELECT UNYO_KEY FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'LU03' AND TAN_CD = '' AND UNYO_KEY LIKE 'Joken%\_JokenNm'", ds, "", gstrKaiCd) < 0 Then
            PO_ErrMsg = "運用設定マスタの読み込みに失敗しました。"
            Return -255
        End If
        ' Starting at 1 means no saved conditions gives number 1. With Joken1_JokenNm and
        ' Joken4_JokenNm saved, the result is 5; gaps such as 2 and 3 are not reused.
        PO_JokenNo = 1
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim strKey As String = CStr(dr("UNYO_KEY"))
            PO_JokenNo = Math.Max(PO_JokenNo, CInt(strKey.Substring(5, strKey.IndexOf("_"c) - 5)) + 1)
        Next
        Return 0
    End Function

    ' キーが PI_Head で始まる条件の行 (UNYO_KEY, UNYO_VAL) を読む。0 = あり、15 = なし、-255 = エラー
    Public Function ReadUserJoken(ByVal PI_Head As String, ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        ' Escaping turns PI_Head "Joken3_" into "Joken3\_%". This matches every Joken3_ item but
        ' not Joken30_, because an underscore must follow the 3.
        Select Case gcnnMain.ExecuteAdapter("SELECT UNYO_KEY, UNYO_VAL FROM C15_UNYO WHERE KAISYA_CD = @p0 AND PG_ID = 'LU03' AND TAN_CD = '' AND UNYO_KEY LIKE @p1",
                                            PO_ds, "", gstrKaiCd, PI_Head.Replace("_", "\_") & "%")
            Case Com01Def.Com01Err.Success
                Return 0
            Case Com01Def.Com01Err.Inv
                Return 15
        End Select
        PO_ErrMsg = "運用設定マスタの読み込みに失敗しました。"
        Return -255
    End Function

End Module
