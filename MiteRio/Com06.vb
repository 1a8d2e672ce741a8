Imports System.Globalization
Imports System.Text

''' <summary>
''' 文字列と日付・数値の編集の共通処理。日付は "yyyyMMdd" (スラッシュ付きも可) の文字列で受け取る。
''' 締日の "99" は月末を表す。
''' </summary>
Partial Public Module Com06

    ' ToYMDFormat の書式
    Public Enum FORMAT_DATE_TYPE
        SLASH_YMD       '2024/04/01
        SLASH_MD        '04/01
        DOT_MD          '04.01
        JP_MD           '4月1日
    End Enum

    ''' <summary>
    ''' Shift-JIS, used to count bytes per character in Com06_StrCut.
    ''' </summary>
    Private ReadOnly m_Sjis As Encoding = Encoding.GetEncoding(932)

    ' 日付の数字 8 桁 (yyyyMMdd) を取り出す。8 桁でなければ ""
    Private Function YmdDigits(ByVal PI_Ymd As Object) As String
        ' "2024/04/01" and "2024-04-01" both become "20240401"; only length and digits are
        ' checked, so a closing date such as "20240499" also passes.
        Dim s As String = If(PI_Ymd Is Nothing OrElse IsDBNull(PI_Ymd), "", CStr(PI_Ymd)).Trim.Replace("/", "").Replace("-", "")
        Return If(s.Length = 8 AndAlso IsNumeric(s), s, "")
    End Function

    ' "yyyyMMdd" → "yyyy/MM/dd" (日付でなければそのまま)
    Public Function Com06_DayFmt(ByVal PI_Ymd As Object) As String
        Dim s As String = YmdDigits(PI_Ymd)
        ' Non-date input comes back trimmed, and Nothing or DBNull as "".
        If s = "" Then Return If(PI_Ymd Is Nothing OrElse IsDBNull(PI_Ymd), "", CStr(PI_Ymd).Trim)
        Return s.Substring(0, 4) & "/" & s.Substring(4, 2) & "/" & s.Substring(6, 2)
    End Function

    ' 日付を PI_Type の書式にする (日付でなければそのまま)
    Public Function ToYMDFormat(ByVal PI_Ymd As String, ByVal PI_Type As FORMAT_DATE_TYPE) As String
        Dim s As String = YmdDigits(PI_Ymd)
        If s = "" Then Return If(PI_Ymd, "").Trim
        Select Case PI_Type
            Case FORMAT_DATE_TYPE.SLASH_MD : Return s.Substring(4, 2) & "/" & s.Substring(6, 2)
            Case FORMAT_DATE_TYPE.DOT_MD : Return s.Substring(4, 2) & "." & s.Substring(6, 2)
            ' CInt drops leading zeros, so "20240401" becomes "4月1日".
            Case FORMAT_DATE_TYPE.JP_MD : Return CInt(s.Substring(4, 2)) & "月" & CInt(s.Substring(6, 2)) & "日"
            ' SLASH_YMD and any other value give "yyyy/MM/dd".
            Case Else : Return Com06_DayFmt(s)
        End Select
    End Function

    ' 締日 "yyyyMM99" → その月の末日 "yyyyMMdd"
    Public Function Com06_99toDD(ByVal PI_Ymd As String) As String
        Dim s As String = If(PI_Ymd, "").Trim
        ' Only an 8-digit value ending in 99 is converted; slashes are not removed here, so
        ' "2024/02/99" comes back unchanged.
        If s.Length <> 8 OrElse s.Substring(6) <> "99" OrElse Not IsNumeric(s) Then Return s
        ' Example: "20240299" gives DaysInMonth(2024, 2) = 29, so "20240229".
        Return s.Substring(0, 6) & DateTime.DaysInMonth(CInt(s.Substring(0, 4)), CInt(s.Substring(4, 2))).ToString("00")
    End Function

    ' 月末日の "yyyyMMdd" → 締日 "yyyyMM99"
    Public Function Com06_DDto99(ByVal PI_Ymd As String) As String
        Dim s As String = YmdDigits(PI_Ymd)
        ' Invalid dates such as "20240231" come back unchanged, as trimmed input.
        If s = "" OrElse Com06_CheckYmd(s) <> 0 Then Return If(PI_Ymd, "").Trim
        ' A valid date that is not the month end comes back as bare digits, e.g. "2024/02/28"
        ' gives "20240228", while "2024/02/29" gives "20240299".
        If CInt(s.Substring(6)) <> DateTime.DaysInMonth(CInt(s.Substring(0, 4)), CInt(s.Substring(4, 2))) Then Return s
        Return s.Substring(0, 6) & "99"
    End Function

    ' 日付 (yyyyMMdd) の正否。0 = 正しい日付、-255 = 誤り
    Public Function Com06_CheckYmd(ByVal PI_Ymd As String) As Integer
        Dim d As DateTime
        ' The format is exact, so a slashed date such as "2024/04/01" counts as invalid.
        Return If(DateTime.TryParseExact(If(PI_Ymd, "").Trim, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, d), 0, -255)
    End Function

    ' SQL の文字列リテラルに入れる値 (' を重ねる)。PI_Trim = True なら前後の空白を除く
    Public Function Com06_ForSql(ByVal PI_Str As String, ByVal PI_Trim As Boolean) As String
        Dim s As String = If(PI_Str, "")
        If PI_Trim Then s = s.Trim
        Return s.Replace("'", "''")
    End Function

    ' 文字列を Shift-JIS のバイト数 PI_Byte までに切る。PI_LR = "L" なら左側を、"R" なら右側を残す
    ' (全角文字の途中では切らない)。PI_Pad = True なら足りない分を空白で埋める
    Public Function Com06_StrCut(ByVal PI_Str As String, ByVal PI_Byte As Integer, ByVal PI_LR As String, ByVal PI_Pad As Boolean) As String
        Dim s As String = If(PI_Str, "")
        Dim sb As New StringBuilder
        Dim intByte As Integer = 0
        Dim chars As Char() = s.ToCharArray()
        ' For "R" the characters are scanned from the end and each is inserted at the front, so
        ' the kept text stays in its original order.
        If PI_LR = "R" Then Array.Reverse(chars)
        For Each c As Char In chars
            Dim n As Integer = m_Sjis.GetByteCount(c.ToString)
            ' Stops at the first character that would overflow, so a 2-byte character is never
            ' split: "あいう" cut to 5 bytes from the left gives "あい" (4 bytes).
            If intByte + n > PI_Byte Then Exit For
            If PI_LR = "R" Then sb.Insert(0, c) Else sb.Append(c)
            intByte += n
        Next
        If PI_Pad Then
            ' Padding goes on the left for "R" and on the right for "L", so "あい" padded to 5 bytes
            ' becomes "あい ".
            If PI_LR = "R" Then sb.Insert(0, New String(" "c, PI_Byte - intByte)) Else sb.Append(" "c, PI_Byte - intByte)
        End If
        Return sb.ToString
    End Function

    ' 全銀協の振込データに使える文字 (半角の英大文字・数字・カナ・空白と ().-/\「」,) だけか
    Public Function Com06_IsZenginString(ByVal PI_Str As String) As Boolean
        For Each c As Char In If(PI_Str, "")
            ' FF66 to FF9F is the half-width katakana block, FF62 and FF63 are the half-width
            ' corner brackets and A5 is the yen sign; an empty string passes.
            If Not (c >= "0"c AndAlso c <= "9"c) AndAlso Not (c >= "A"c AndAlso c <= "Z"c) AndAlso Not (c >= ChrW(&HFF66) AndAlso c <= ChrW(&HFF9F)) _
                AndAlso " ().-/\,".IndexOf(c) < 0 AndAlso c <> ChrW(&HFF62) AndAlso c <> ChrW(&HFF63) AndAlso c <> ChrW(&HA5) Then Return False
        Next
        Return True
    End Function

    ' 数値を 3 桁区切りにする。文字列はその小数部と後ろの空白をそのまま残す (数値でなければそのまま)
    Public Function ToCurrency(ByVal PI_Value As Object) As String
        If PI_Value Is Nothing OrElse IsDBNull(PI_Value) Then Return ""
        ' Non-strings are turned into text with the invariant culture, so the decimal separator is
        ' always ".".
        Dim s As String = If(TypeOf PI_Value Is String, CStr(PI_Value), Convert.ToString(PI_Value, CultureInfo.InvariantCulture))
        Dim strNum As String = s.TrimEnd()
        Dim d As Decimal
        If Not Decimal.TryParse(strNum, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return s
        Dim intDot As Integer = strNum.IndexOf("."c)
        ' The fraction is copied as text rather than reformatted, so "1234.50  " becomes "1,234.50
        ' ".
        Dim strDec As String = If(intDot < 0, "", strNum.Substring(intDot))
        Dim strInt As String = Decimal.Truncate(Math.Abs(d)).ToString("#,##0", CultureInfo.InvariantCulture)
        ' The sign is added separately because only the integer magnitude is formatted: "-0.5"
        ' gives "-" & "0" & ".5".
        Return If(d < 0, "-", "") & strInt & strDec & s.Substring(strNum.Length)
    End Function

    ' 数値を小数 PI_Keta 桁 (四捨五入) の文字列にする。小数部の末尾の 0 は残す (12.5 → "12.50")
    Public Function ToEffectiveDigit_Zero(ByVal PI_Value As String, ByVal PI_Keta As Integer) As String
        Dim d As Decimal
        If Not Decimal.TryParse(If(PI_Value, "").Trim, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return If(PI_Value, "")
        ' Halves round away from zero, and the "F" format keeps trailing zeros: 2.345 with 2
        ' digits gives "2.35".
        Return Math.Round(d, PI_Keta, MidpointRounding.AwayFromZero).ToString("F" & PI_Keta, CultureInfo.InvariantCulture)
    End Function

    ' ToEffectiveDigit_Zero の小数部の末尾の 0 (すべて 0 なら小数点も) を空白にして桁をそろえる (12.5 → "12.5 "、12 → "12   ")
    Public Function ToEffectiveDigit(ByVal PI_Value As String, ByVal PI_Keta As Integer) As String
        Dim s As String = ToEffectiveDigit_Zero(PI_Value, PI_Keta)
        If PI_Keta <= 0 OrElse s.IndexOf("."c) < 0 Then Return s
        ' "12.50" becomes "12.5" plus one space and "12.00" becomes "12" plus three, so the text
        ' length never changes and columns stay aligned.
        Dim strTrim As String = s.TrimEnd("0"c).TrimEnd("."c)
        Return strTrim & New String(" "c, s.Length - strTrim.Length)
    End Function

End Module
