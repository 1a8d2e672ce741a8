''' <summary>
''' 業務共通のグローバル変数と共通関数。起動時 (StartUp) に設定ファイルと起動引数から設定する。
''' </summary>
Public Module FK01

    Public gcnnMain As Com01

    Public gstrPgID As String = ""              'プログラムID
    Public gstrPgNm As String = ""              'プログラム名
    Public gstrKaiCd As String = ""             '会社コード
    Public gstrInpMan As String = ""            '入力担当者
    Public gstrTanmatu As String = ""           '端末
    Public gstrTanmatuName As String = ""       '端末名
    Public gstrInpJigyou As String = ""         '入力事業所

    Public gstrExeDirNm As String = ""          'プログラムのフォルダ
    Public gstrXlsDirNm As String = ""          'テンプレートのフォルダ
    Public gstrMyTmpDirNm As String = ""        '一時ファイルのフォルダ
    Public gstrPrintOutDirNm As String = ""     'プリンターが無いときの印刷出力フォルダ
    Public gstrMyPgIniFullPath As String = ""   'プログラムごとの INI

    Public gKetaTANKA_SYOSU_DISP As Integer = 2 '単価の小数桁数 (表示)

    ' PI_Value を小数 PI_Keta 桁で端数処理する (0:切捨 1:切上 2:四捨五入、いずれも 0 から遠近で)
    Public Function FK01_RoundDecimal(ByVal PI_Value As Double, ByVal PI_Keta As Integer, ByVal PI_HsuFl As FKDef.genmKngHsuFl) As Decimal
        Dim decVal As Decimal = CDec(PI_Value)
        Dim decPow As Decimal = CDec(10 ^ PI_Keta)
        Select Case PI_HsuFl
            Case FKDef.genmKngHsuFl.Kiriage
                Return Math.Sign(decVal) * Math.Ceiling(Math.Abs(decVal) * decPow) / decPow
            Case FKDef.genmKngHsuFl.Sisyagonyu
                Return Math.Round(decVal, PI_Keta, MidpointRounding.AwayFromZero)
            Case Else
                Return Math.Truncate(decVal * decPow) / decPow
        End Select
    End Function

End Module
