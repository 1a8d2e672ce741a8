' Holds helpers for the FRM_DR53_001 form: one copies a DataRow into a typBd_Seibi structure, one
' compares two typHd values member by member, four format numbers into labels, and one builds and
' shows a lookup grid for a list of FK03Ken records. CompareDataList walks the typHd members
' first, then each Bd element, then each element's Bd_Seibi list. It stops at the first difference
' and returns 50, returns 0 only when every check passes, and returns -255 on an exception. The
' label helpers share one pattern: a negative value turns the label red, and the format string
' differs per helper, three of them coming from global format settings. ShowSansyoForDenNo turns
' each input record into one grid row in input order, hands the column layout and rows to
' FK05.ShowSansyo, and returns 0 only when that call returns 0.
Option Explicit On
Option Strict On
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports System.Reflection

Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Fills PO_OneBd from one row. Text columns are trimmed, numeric columns go through CInt or
    ''' CDec, and the three timestamp columns become fixed-pattern text. There is no Try here, so a
    ''' DBNull or an unconvertible value in any column makes its conversion throw, and the exception
    ''' goes to the caller with PO_OneBd only partly filled.
    ''' </summary>
    Private Sub SetToStructBd_Seibi(ByRef PI_dr As DataRow,
                                    ByRef PO_OneBd As typBd_Seibi
                                    )

        ' Resetting first means any member not assigned below holds whatever Initialize gives it,
        ' not a value left from an earlier use of the same PO_OneBd.
        PO_OneBd.Initialize()
        PO_OneBd.KENSYU_DATA_NO = CInt(PI_dr("KENSYU_DATA_NO"))
        PO_OneBd.KENSYU_MEI_SEQ = CInt(PI_dr("KENSYU_MEI_SEQ"))
        PO_OneBd.KENSYU_LINE_NO = CInt(PI_dr("KENSYU_LINE_NO"))
        PO_OneBd.HIN_CD = CStr(PI_dr("HIN_CD")).Trim 'HIN_CD
        PO_OneBd.HIN_NM = CStr(PI_dr("HIN_NM")).Trim 'HIN_NM
        PO_OneBd.SUR = CDec(PI_dr("SUR")) 'SUR
        PO_OneBd.TANI_NM = CStr(PI_dr("TANI_NM")).Trim '単位名称
        PO_OneBd.TANKA = CDec(PI_dr("TANKA")) '単価
        PO_OneBd.GENTANKA = CDec(PI_dr("GENTANKA")) '原単価
        PO_OneBd.BIKOU = CStr(PI_dr("BIKOU")).Trim 'BIKOU
        PO_OneBd.SIRSK_CD = CStr(PI_dr("SIRSK_CD")).Trim 'SIRSK_CD
        ' With the invariant culture, the slashes and colons in the pattern come out as written
        ' whatever the machine's regional settings are, so the three timestamp strings always
        ' share one layout and can be compared as text.
        PO_OneBd.TRK_YMD = CDate(PI_dr("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_OneBd.MNT_YMD = CDate(PI_dr("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_OneBd.CHG_YMD = CDate(PI_dr("CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_OneBd.INPMAN = CStr(PI_dr("INPMAN")).Trim
        PO_OneBd.CNTER = CInt(PI_dr("CNTER")) 'CNTER
        PO_OneBd.SIRSK_RM = CStr(PI_dr("SIRSK_RM")).Trim

        Exit Sub

    End Sub
    '-----------------------------------------------------------------------
    '機能：DataLstの比較
    '引数：(INP)PI_OneHd 比較対象１
    '　　：(INP)PI_OneHd 比較対象２
    '    ：(OUT)PO_ErrMsg エラー内容
    '戻値：0:変更なし、50:変更あり
    '-----------------------------------------------------------------------
    Private Function CompareDataList(ByRef PI_OneHd1 As typHd,
                                     ByRef PI_OneHd2 As typHd,
                                     ByRef PO_ErrMsg As String
                                     ) As Integer

        Const THIS_METHOD_NAME As String = "CompareDataList"
        ' The result starts as "changed" (50), so each Exit Function below reports a difference
        ' without setting the value again. Only the assignment after both loops turns it into 0.
        ' For example, if the two values differ only in MEMO, every earlier check passes, the MEMO
        ' check exits, and the result is 50.
        CompareDataList = 50   '戻り値初期化

        Try
            ' Cleared at the start so the caller sees an empty message on both the 0 and the 50
            ' outcome, and text only when the result is -255.
            PO_ErrMsg = ""

            '返却日
            If PI_OneHd1.HENK_YMD <> PI_OneHd2.HENK_YMD Then
                ' The checks run in a fixed order, and the first mismatch ends the method.
                ' Reordering them changes only which member is found first, not whether the result
                ' is 0 or 50.
                Exit Function
            End If
            '得意先名1
            If PI_OneHd1.TOKSK_NM1 <> PI_OneHd2.TOKSK_NM1 Then
                Exit Function
            End If
            '得意先名2
            If PI_OneHd1.TOKSK_NM2 <> PI_OneHd2.TOKSK_NM2 Then
                Exit Function
            End If
            'シメ種類
            If PI_OneHd1.SIME_TYPE <> PI_OneHd2.SIME_TYPE Then
                Exit Function
            End If
            '現場CD
            If PI_OneHd1.GENBA_CD <> PI_OneHd2.GENBA_CD Then
                Exit Function
            End If
            '倉庫CD
            If PI_OneHd1.SOUKO_CD <> PI_OneHd2.SOUKO_CD Then
                Exit Function
            End If
            '検収年月日
            If PI_OneHd1.KENSYU_YMD <> PI_OneHd2.KENSYU_YMD Then
                Exit Function
            End If
            'ﾚｰｽ期間満了日
            If PI_OneHd1.LEASE_END_YMD <> PI_OneHd2.LEASE_END_YMD Then
                Exit Function
            End If
            '担当者CD
            If PI_OneHd1.TAN_CD <> PI_OneHd2.TAN_CD Then
                Exit Function
            End If
            '事業場CD
            If PI_OneHd1.JIGYOU_CD <> PI_OneHd2.JIGYOU_CD Then
                Exit Function
            End If
            '販売品1品CD
            If PI_OneHd1.HANBAI_1_HIN_CD <> PI_OneHd2.HANBAI_1_HIN_CD Then
                Exit Function
            End If
            '販売品1品名1
            If PI_OneHd1.HANBAI_1_HIN_NM1 <> PI_OneHd2.HANBAI_1_HIN_NM1 Then
                Exit Function
            End If
            '販売品1数量
            If PI_OneHd1.HANBAI_1_SUR <> PI_OneHd2.HANBAI_1_SUR Then
                Exit Function
            End If
            '販売品1単価
            If PI_OneHd1.HANBAI_1_TANKA <> PI_OneHd2.HANBAI_1_TANKA Then
                Exit Function
            End If
            '販売品1原単価
            If PI_OneHd1.HANBAI_1_GENTANKA <> PI_OneHd2.HANBAI_1_GENTANKA Then
                Exit Function
            End If
            '販売品1備考
            If PI_OneHd1.HANBAI_1_BIKOU <> PI_OneHd2.HANBAI_1_BIKOU Then
                Exit Function
            End If
            '販売品1仕入先CD
            If PI_OneHd1.HANBAI_1_SIRSK_CD <> PI_OneHd2.HANBAI_1_SIRSK_CD Then
                Exit Function
            End If
            '販売品2品CD
            If PI_OneHd1.HANBAI_2_HIN_CD <> PI_OneHd2.HANBAI_2_HIN_CD Then
                Exit Function
            End If
            '販売品2品名1
            If PI_OneHd1.HANBAI_2_HIN_NM1 <> PI_OneHd2.HANBAI_2_HIN_NM1 Then
                Exit Function
            End If
            '販売品2数量
            If PI_OneHd1.HANBAI_2_SUR <> PI_OneHd2.HANBAI_2_SUR Then
                Exit Function
            End If
            '販売品2単価
            If PI_OneHd1.HANBAI_2_TANKA <> PI_OneHd2.HANBAI_2_TANKA Then
                Exit Function
            End If
            '販売品2原単価
            If PI_OneHd1.HANBAI_2_GENTANKA <> PI_OneHd2.HANBAI_2_GENTANKA Then
                Exit Function
            End If
            '販売品2備考
            If PI_OneHd1.HANBAI_2_BIKOU <> PI_OneHd2.HANBAI_2_BIKOU Then
                Exit Function
            End If
            '販売品2仕入先CD
            If PI_OneHd1.HANBAI_2_SIRSK_CD <> PI_OneHd2.HANBAI_2_SIRSK_CD Then
                Exit Function
            End If
            '販売品3品CD
            If PI_OneHd1.HANBAI_3_HIN_CD <> PI_OneHd2.HANBAI_3_HIN_CD Then
                Exit Function
            End If
            '販売品3品名1
            If PI_OneHd1.HANBAI_3_HIN_NM1 <> PI_OneHd2.HANBAI_3_HIN_NM1 Then
                Exit Function
            End If
            '販売品3数量
            If PI_OneHd1.HANBAI_3_SUR <> PI_OneHd2.HANBAI_3_SUR Then
                Exit Function
            End If
            '販売品3単価
            If PI_OneHd1.HANBAI_3_TANKA <> PI_OneHd2.HANBAI_3_TANKA Then
                Exit Function
            End If
            '販売品3原単価
            If PI_OneHd1.HANBAI_3_GENTANKA <> PI_OneHd2.HANBAI_3_GENTANKA Then
                Exit Function
            End If
            '販売品3備考
            If PI_OneHd1.HANBAI_3_BIKOU <> PI_OneHd2.HANBAI_3_BIKOU Then
                Exit Function
            End If
            '販売品3仕入先CD
            If PI_OneHd1.HANBAI_3_SIRSK_CD <> PI_OneHd2.HANBAI_3_SIRSK_CD Then
                Exit Function
            End If
            'メモ
            If PI_OneHd1.MEMO <> PI_OneHd2.MEMO Then
                Exit Function
            End If
            '明細行数
            If PI_OneHd1.Bd.Count <> PI_OneHd2.Bd.Count Then
                Exit Function
            End If
            '明細行数分ループ
            For ii As Integer = 0 To PI_OneHd1.Bd.Count - 1
                '品CD
                If PI_OneHd1.Bd(ii).HIN_CD <> PI_OneHd2.Bd(ii).HIN_CD Then
                    Exit Function
                End If
                '規格
                If PI_OneHd1.Bd(ii).KIKAKU <> PI_OneHd2.Bd(ii).KIKAKU Then
                    Exit Function
                End If
                '仕入先CD
                If PI_OneHd1.Bd(ii).SIRSK_CD <> PI_OneHd2.Bd(ii).SIRSK_CD Then
                    Exit Function
                End If
                '受入番号
                If PI_OneHd1.Bd(ii).JYU_NO <> PI_OneHd2.Bd(ii).JYU_NO Then
                    Exit Function
                End If
                '受入行通番
                If PI_OneHd1.Bd(ii).JYU_LINE_NO <> PI_OneHd2.Bd(ii).JYU_LINE_NO Then
                    Exit Function
                End If
                'レース期間満了日
                If PI_OneHd1.Bd(ii).LEASE_END_YMD <> PI_OneHd2.Bd(ii).LEASE_END_YMD Then
                    Exit Function
                End If
                'レース期間間近(赤字判定値)
                If PI_OneHd1.Bd(ii).LEASE_END_AKA_FL <> PI_OneHd2.Bd(ii).LEASE_END_AKA_FL Then
                    Exit Function
                End If
                '数量
                If PI_OneHd1.Bd(ii).SUR <> PI_OneHd2.Bd(ii).SUR Then
                    Exit Function
                End If
                '整備済み数量
                If PI_OneHd1.Bd(ii).SEIBI_SUMI_SUR <> PI_OneHd2.Bd(ii).SEIBI_SUMI_SUR Then
                    Exit Function
                End If
                '備考
                If PI_OneHd1.Bd(ii).BIKOU <> PI_OneHd2.Bd(ii).BIKOU Then
                    Exit Function
                End If
                'ﾒｯｿﾝ数量
                If PI_OneHd1.Bd(ii).MESSON_SUR <> PI_OneHd2.Bd(ii).MESSON_SUR Then
                    Exit Function
                End If
                'ﾒｯｿﾝ品CD
                If PI_OneHd1.Bd(ii).MESSON_HIN_CD <> PI_OneHd2.Bd(ii).MESSON_HIN_CD Then
                    Exit Function
                End If
                'ﾒｯｿﾝ品名
                If PI_OneHd1.Bd(ii).MESSON_HIN_NM <> PI_OneHd2.Bd(ii).MESSON_HIN_NM Then
                    Exit Function
                End If
                'ﾒｯｿﾝ単価
                If PI_OneHd1.Bd(ii).MESSON_TANKA <> PI_OneHd2.Bd(ii).MESSON_TANKA Then
                    Exit Function
                End If
                'ﾒｯｿﾝ原単価
                If PI_OneHd1.Bd(ii).MESSON_GENTANKA <> PI_OneHd2.Bd(ii).MESSON_GENTANKA Then
                    Exit Function
                End If
                'ﾒｯｿﾝ備考
                If PI_OneHd1.Bd(ii).MESSON_BIKOU <> PI_OneHd2.Bd(ii).MESSON_BIKOU Then
                    Exit Function
                End If
                'ﾒｯｿﾝ仕入先CD
                If PI_OneHd1.Bd(ii).MESSON_SIRSK_CD <> PI_OneHd2.Bd(ii).MESSON_SIRSK_CD Then
                    Exit Function
                End If
                '前損数量
                If PI_OneHd1.Bd(ii).ZENSON_SUR <> PI_OneHd2.Bd(ii).ZENSON_SUR Then
                    Exit Function
                End If
                '前損品CD
                If PI_OneHd1.Bd(ii).ZENSON_HIN_CD <> PI_OneHd2.Bd(ii).ZENSON_HIN_CD Then
                    Exit Function
                End If
                '前損品名
                If PI_OneHd1.Bd(ii).ZENSON_HIN_NM <> PI_OneHd2.Bd(ii).ZENSON_HIN_NM Then
                    Exit Function
                End If
                '前損単価
                If PI_OneHd1.Bd(ii).ZENSON_TANKA <> PI_OneHd2.Bd(ii).ZENSON_TANKA Then
                    Exit Function
                End If
                '前損原単価
                If PI_OneHd1.Bd(ii).ZENSON_GENTANKA <> PI_OneHd2.Bd(ii).ZENSON_GENTANKA Then
                    Exit Function
                End If
                '前損備考
                If PI_OneHd1.Bd(ii).ZENSON_BIKOU <> PI_OneHd2.Bd(ii).ZENSON_BIKOU Then
                    Exit Function
                End If
                '前損仕入先CD
                If PI_OneHd1.Bd(ii).ZENSON_SIRSK_CD <> PI_OneHd2.Bd(ii).ZENSON_SIRSK_CD Then
                    Exit Function
                End If
                '社内整備1数量
                If PI_OneHd1.Bd(ii).SYANAI_SEIBI_1_SUR <> PI_OneHd2.Bd(ii).SYANAI_SEIBI_1_SUR Then
                    Exit Function
                End If
                '社内整備1備考
                If PI_OneHd1.Bd(ii).SYANAI_SEIBI_1_BIKOU <> PI_OneHd2.Bd(ii).SYANAI_SEIBI_1_BIKOU Then
                    Exit Function
                End If
                '社内整備2数量
                If PI_OneHd1.Bd(ii).SYANAI_SEIBI_2_SUR <> PI_OneHd2.Bd(ii).SYANAI_SEIBI_2_SUR Then
                    Exit Function
                End If
                '社内整備2備考
                If PI_OneHd1.Bd(ii).SYANAI_SEIBI_2_BIKOU <> PI_OneHd2.Bd(ii).SYANAI_SEIBI_2_BIKOU Then
                    Exit Function
                End If
                '社内整備3数量
                If PI_OneHd1.Bd(ii).SYANAI_SEIBI_3_SUR <> PI_OneHd2.Bd(ii).SYANAI_SEIBI_3_SUR Then
                    Exit Function
                End If
                '社内整備3備考
                If PI_OneHd1.Bd(ii).SYANAI_SEIBI_3_BIKOU <> PI_OneHd2.Bd(ii).SYANAI_SEIBI_3_BIKOU Then
                    Exit Function
                End If
                '社内整備数量小計
                If PI_OneHd1.Bd(ii).SumSeibiSur <> PI_OneHd2.Bd(ii).SumSeibiSur Then
                    Exit Function
                End If
                '整備詳細の明細数
                If PI_OneHd1.Bd(ii).Bd_Seibi.Count <> PI_OneHd2.Bd(ii).Bd_Seibi.Count Then
                    Exit Function
                End If
                '整備詳細の明細数分チェック
                For jj As Integer = 0 To PI_OneHd1.Bd(ii).Bd_Seibi.Count - 1
                    '品ＣＤ
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).HIN_CD <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).HIN_CD Then
                        Exit Function
                    End If
                    '品名
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).HIN_NM <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).HIN_NM Then
                        Exit Function
                    End If
                    '数量
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).SUR <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).SUR Then
                        Exit Function
                    End If
                    '単位名称
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).TANI_NM <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).TANI_NM Then
                        Exit Function
                    End If
                    '単価
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).TANKA <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).TANKA Then
                        Exit Function
                    End If
                    '原単価
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).GENTANKA <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).GENTANKA Then
                        Exit Function
                    End If
                    '備考
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).BIKOU <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).BIKOU Then
                        Exit Function
                    End If
                    '仕入先CD
                    If PI_OneHd1.Bd(ii).Bd_Seibi(jj).SIRSK_CD <> PI_OneHd2.Bd(ii).Bd_Seibi(jj).SIRSK_CD Then
                        Exit Function
                    End If
                Next
            Next

            ' Reaching this line means every member, every row count and every paired element
            ' matched.
            CompareDataList = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            ' Frame 0 of a StackTrace created here is this method itself. The message therefore
            ' names the declaring class and CompareDataList after the exception text.
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
            ' -255 is separate from 0 and 50. A caller that tests only for 0 would treat a failed
            ' comparison as a change.
            CompareDataList = -255
        Finally

        End Try

        Exit Function
    End Function

    '-----------------------------------------------------------------------------------------
    '機能：グラフィカムラベルに数値を設定（整数）
    '引数：(INP)PI_Label：Labelコントロール
    '　　：(INP)PI_Value      ：数値
    '戻値：無し
    '-----------------------------------------------------------------------------------------
    Private Sub SetNumericLabelText_Kin(ByVal PI_Label As Label,
                                        ByVal PI_Value As Object
                                        )

        ' With no label there is nothing to update, so the value is ignored.
        If PI_Label Is Nothing Then Exit Sub

        With PI_Label

            ' AndAlso stops CDec from running on a non-numeric value, where it would throw. For
            ' -1500, the label turns red. For a non-numeric value, the label becomes black and its
            ' text empty.
            If IsNumeric(PI_Value) AndAlso CDec(PI_Value) < 0 Then
                .ForeColor = Color.Red
            Else
                .ForeColor = Color.Black
            End If

            ' The text is blanked before the numeric check so that a non-numeric value leaves the
            ' label empty instead of keeping its previous text.
            .Text = ""
            If IsNumeric(PI_Value) Then
                ' The "#,##0" pattern rounds to a whole number and adds group separators from the
                ' current culture. For example, 1234.56 shows as "1,235" and -1234.56 as "-1,235",
                ' the latter in red.
                .Text = Format(CDec(PI_Value), "#,##0")
            End If

        End With

    End Sub
    '-----------------------------------------------------------------------------------------
    '機能：グラフィカムラベルに数値を設定（数量用）
    '引数：(INP)PI_Label：Labelコントロール
    '　　：(INP)PI_Value      ：数値
    '戻値：無し
    '-----------------------------------------------------------------------------------------
    Private Sub SetNumericLabelText_Sur(ByVal PI_Label As Label,
                                        ByVal PI_Value As Object
                                        )
        ' This follows the same steps as SetNumericLabelText_Kin: null check, red for negatives,
        ' blank for non-numeric input. Only the format string differs.
        If PI_Label Is Nothing Then Exit Sub

        With PI_Label

            If IsNumeric(PI_Value) AndAlso CDec(PI_Value) < 0 Then
                .ForeColor = Color.Red
            Else
                .ForeColor = Color.Black
            End If

            .Text = ""
            If IsNumeric(PI_Value) Then
                ' The decimal places and separators come entirely from gstrFmtSurSyosuDisp, so
                ' changing that global changes every label filled by this helper.
                .Text = Format(CDec(PI_Value), gstrFmtSurSyosuDisp)
            End If

        End With

    End Sub

    '-----------------------------------------------------------------------------------------
    '機能：グラフィカムラベルに数値を設定（単価）
    '引数：(INP)PI_Label：Labelコントロール
    '　　：(INP)PI_Value      ：数値
    '戻値：無し
    '-----------------------------------------------------------------------------------------
    Private Sub SetNumericLabelText_Tanka(ByVal PI_Label As Label,
                                          ByVal PI_Value As Object
                                          )
        ' This is the same pattern as the other label helpers, except that it uses the global
        ' format for this kind of value.
        If PI_Label Is Nothing Then Exit Sub

        With PI_Label

            If IsNumeric(PI_Value) AndAlso CDec(PI_Value) < 0 Then
                .ForeColor = Color.Red
            Else
                .ForeColor = Color.Black
            End If

            .Text = ""
            If IsNumeric(PI_Value) Then
                ' The output depends on gstrFmtTankaSyosuDisp. A value with more decimal places
                ' than that format allows is rounded in the displayed text only.
                .Text = Format(CDec(PI_Value), gstrFmtTankaSyosuDisp)
            End If

        End With

    End Sub

    '-----------------------------------------------------------------------------------------
    '機能：グラフィカムラベルに数値を設定（受）
    '引数：(INP)PI_Label：Labelコントロール
    '　　：(INP)PI_Value      ：数値
    '戻値：無し
    '-----------------------------------------------------------------------------------------
    Private Sub SetNumericLabelText_Jur(ByVal PI_Label As Label,
                                        ByVal PI_Value As Object
                                        )
        ' This is the same pattern again. The only difference is the global format string used
        ' below.
        If PI_Label Is Nothing Then Exit Sub

        With PI_Label

            If IsNumeric(PI_Value) AndAlso CDec(PI_Value) < 0 Then
                .ForeColor = Color.Red
            Else
                .ForeColor = Color.Black
            End If

            .Text = ""
            If IsNumeric(PI_Value) Then
                ' gstrFmtJurSyosuDisp supplies the pattern. A negative value is still shown red,
                ' whatever that pattern prints for the sign.
                .Text = Format(CDec(PI_Value), gstrFmtJurSyosuDisp)
            End If

        End With

    End Sub

    '-----------------------------------------------------------------------
    '機能：伝票No参照表示
    '引数：(INP)PI_DataLst 表示データ
    '　　：(OUT)PO_SelIdx 選択行
    '戻値：0：指定行で確定、-255：キャンセル
    '   備考：エラー時はMsgBox表示済み
    '-----------------------------------------------------------------------
    Private Function ShowSansyoForDenNo(ByVal PI_DataLst As List(Of FK03Ken.gtypFK03Ken),
                                        ByRef PO_SelIdx As Integer
                                        ) As Integer

        Const THIS_METHOD_NAME As String = "ShowSansyoForDenNo"
        ' The result starts at -255, so both an early exit after the dialog and an exception
        ' report the same outcome as a cancel. Only the assignment after a successful dialog sets
        ' 0.
        ShowSansyoForDenNo = -255   '戻り値初期化

        ' Besides holding the text, strMsg acts as the error flag read in Finally. It stays empty
        ' unless the Catch block fills it, so a normal return or a cancel shows no message box.
        Dim strMsg As String = "" '表示用メッセージ
        Dim typColSet As New FK05.gtypFK05ColStyles
        Dim typDataLst As New List(Of FK05.gtypFK05Data)
        Dim typData As New FK05.gtypFK05Data

        Try

            ' PO_SelIdx is set to 0 before anything else, so the caller gets 0 in it even if an
            ' exception occurs before the dialog runs.
            PO_SelIdx = 0               '戻り値初期化

            '列定義設定
            typColSet.Initialize()
            typColSet.FrozenColCnt = 4

            'データNo
            With typColSet.Col_0
                .Title = "データNo"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                ' The data number is placed in column 0 with width 0 while still marked visible.
                ' Its value is carried in each row (Fld_0), but no width is given to the column.
                .Width = 0
                .Visible = True
            End With
            '削除
            With typColSet.Col_1
                .Title = "削除"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                .Width = 40
                .Visible = True
            End With
            '検収No
            With typColSet.Col_2
                .Title = "検収No"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                .Width = 70
                .Visible = True
            End With
            '返却日
            With typColSet.Col_3
                .Title = "返却日"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                .Width = 80
                .Visible = True
            End With
            '得意先略名
            With typColSet.Col_4
                .Title = "得意先略名"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                .Width = 160
                .Visible = True
            End With
            '現場名１
            With typColSet.Col_5
                .Title = "現場名１"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                .Width = 230
                .Visible = True
            End With
            '担当者略名
            With typColSet.Col_6
                .Title = "担当者略名"
                .HAlign = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                .Width = 80
                .Visible = True
            End With

            'データグリッドへ代入
            With typDataLst
                .Clear()
                ' Rows are added in the same order as PI_DataLst, so position ii in the grid list
                ' matches position ii in the input. With an empty PI_DataLst, the grid list stays
                ' empty and the dialog is still called.
                For ii = 0 To PI_DataLst.Count - 1

                    ' The same typData variable is reused for every row. Initialize clears the
                    ' previous row's values before the new ones are filled in.
                    typData.Initialize()
                    typData.Fld_0 = CStr(PI_DataLst(ii).KENSYU_DATA_NO) 'データNo
                    ' A LOG_FL equal to the Delete value marks the row with a filled square. Any
                    ' other value gives an empty square, so only deleted entries stand out in the
                    ' 削除 column.
                    If PI_DataLst(ii).LOG_FL = FKDef.genmLogKbn.Delete Then
                        typData.Fld_1 = "■" '削除フラグ
                    Else
                        typData.Fld_1 = "□" '削除フラグ
                    End If
                    typData.Fld_2 = PI_DataLst(ii).KENSYU_NO '検収No
                    typData.Fld_3 = PI_DataLst(ii).HENK_YMD '返却日
                    ' Only an eight-character HENK_YMD is reformatted through Com06.ToYMDFormat
                    ' with the slash style. Any other length, including an empty string, is shown
                    ' exactly as stored.
                    If typData.Fld_3.Length = 8 Then
                        typData.Fld_3 = Com06.ToYMDFormat(typData.Fld_3, Com06.FORMAT_DATE_TYPE.SLASH_YMD)
                    End If
                    typData.Fld_4 = PI_DataLst(ii).TOKSK_NM1 '得意先略名
                    typData.Fld_5 = PI_DataLst(ii).GENBA_NM1 '現場名１
                    typData.Fld_6 = PI_DataLst(ii).TAN_RM '担当者略名

                    .Add(typData)

                Next
            End With

            ' Any result other than 0 from the dialog is treated as "not confirmed" and returns
            ' -255. Leaving from inside Try still runs Finally, but strMsg is empty there, so no
            ' message box appears.
            If FK05.ShowSansyo(Me, "伝票No", typColSet, typDataLst, PO_SelIdx) <> 0 Then
                Exit Function
            End If

            ' This is reached only when the dialog returns 0. PO_SelIdx then holds whatever the
            ' dialog wrote into it.
            ShowSansyoForDenNo = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ' Frame 0 is this method, so the text names ShowSansyoForDenNo and its class after the
            ' exception message.
            strMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If strMsg <> "" Then
                ' The error is shown here, inside the method, and the return value stays -255. A
                ' caller therefore cannot tell a failure from a cancel by the return value and
                ' should not show the message again.
                MessageBox.Show(strMsg, "検収更新履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Exit Function
    End Function

End Class
