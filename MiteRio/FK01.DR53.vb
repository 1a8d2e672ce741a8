Imports System.IO

' FK01: 見出し・色の設定値、数値の表示書式、操作履歴、起動中の画面の記録
Partial Public Module FK01

    Public gstrKIKAKU_TITLE As String = "管理番号"           '規格項目の見出し
    Public gstrSYANAI_SEIBI1_TITLE As String = "社内整備１"  '社内整備1の見出し
    Public gstrSYANAI_SEIBI2_TITLE As String = "社内整備２"  '社内整備2の見出し
    Public gstrSYANAI_SEIBI3_TITLE As String = "社内整備３"  '社内整備3の見出し
    ''' <summary>
    ''' Stays "" until something assigns it.
    ''' </summary>
    Public gstrSEIBI_HIN_CD As String = ""                  '整備品の品コード
    Public gcolorLightBlue As Color = Color.FromArgb(204, 236, 255)

    ' 数量・単価・重量の表示書式 (表示桁数から)
    Public ReadOnly Property gstrFmtSurSyosuDisp As String
        Get
            ' Recomputed on every read, so a change to gKetaSUR_SYOSU_DISP takes effect at once.
            ' The two properties below work the same way.
            Return FmtSyosu(gKetaSUR_SYOSU_DISP)
        End Get
    End Property
    Public ReadOnly Property gstrFmtTankaSyosuDisp As String
        Get
            Return FmtSyosu(gKetaTANKA_SYOSU_DISP)
        End Get
    End Property
    Public ReadOnly Property gstrFmtJurSyosuDisp As String
        Get
            Return FmtSyosu(gKetaJUR_SYOSU_DISP)
        End Get
    End Property
    Private Function FmtSyosu(ByVal PI_Keta As Integer) As String
        ' Example: 2 digits gives "#,##0.00". 0 or a negative count gives "#,##0", with no decimal
        ' point.
        Return "#,##0" & If(PI_Keta > 0, "." & New String("0"c, PI_Keta), "")
    End Function

    ' 操作履歴 (一時フォルダの OpeLog.txt に 日時・PG・担当者・端末・操作・内容 を追記)
    Public Sub FK01_WriteOpeLog(ByVal PI_Sousa As String, ByVal PI_Naiyo As String)
        Try
            ' Appends one tab-separated line per call, with a local-time stamp. File.AppendAllText
            ' creates the file if it is missing.
            File.AppendAllText(Path.Combine(gstrMyTmpDirNm, "OpeLog.txt"), String.Join(vbTab, Now.ToString("yyyy/MM/dd HH:mm:ss"), gstrPgID, gstrInpMan,
                                                                                        gstrTanmatu, PI_Sousa, PI_Naiyo) & vbCrLf)
        Catch
            '履歴が書けなくても業務は続ける
        End Try
    End Sub

End Module
