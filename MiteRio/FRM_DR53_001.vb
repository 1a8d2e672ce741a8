'================================================================================
' FORM   : 返却伝票入力 (FrmDR53_01)
' NAME   : FRM_DR53_001
' BASE   : FRM_COM01_001
'================================================================================
Option Explicit On

Imports MiteRio.FRM_COM01_001
Imports MiteRio.FRM_COM14_001
Imports MiteRio.DR_COM01
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_DR53_001
    Inherits FRM_COM01_001

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the designer container is released here, and only on an explicit dispose;
        ' components stays Nothing when the designer added no components, so the check avoids a
        ' null call.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form's Dispose runs whether or not disposing is True, so its own cleanup still
        ' happens on the finalizer path.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that handlers using Handles clauses attach to these controls
    ''' automatically when the designer assigns them.
    ''' </summary>
    Friend WithEvents lblHan1Sur As System.Windows.Forms.Label
    Friend WithEvents lblHan1HinNm As System.Windows.Forms.Label
    Friend WithEvents lblHan1HinCd As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblHan1_Title As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' The Han3 set and the Han2 set below each have the same eight labels (Sirsk, Bikou, GenTanka,
    ''' Tanka, Sur, HinNm, HinCd and a title), while the Han1 set above has only Sur, HinNm, HinCd
    ''' and a title.
    ''' </summary>
    Friend WithEvents lblHan3Sirsk As System.Windows.Forms.Label
    Friend WithEvents lblHan3Bikou As System.Windows.Forms.Label
    Friend WithEvents lblHan3GenTanka As System.Windows.Forms.Label
    Friend WithEvents lblHan3Tanka As System.Windows.Forms.Label
    Friend WithEvents lblHan3Sur As System.Windows.Forms.Label
    Friend WithEvents lblHan3HinNm As System.Windows.Forms.Label
    Friend WithEvents lblHan3HinCd As System.Windows.Forms.Label
    Friend WithEvents lblHan3_Title As System.Windows.Forms.Label
    Friend WithEvents lblHan2Sirsk As System.Windows.Forms.Label
    Friend WithEvents lblHan2Bikou As System.Windows.Forms.Label
    Friend WithEvents lblHan2GenTanka As System.Windows.Forms.Label
    Friend WithEvents lblHan2Tanka As System.Windows.Forms.Label
    Friend WithEvents lblHan2Sur As System.Windows.Forms.Label
    Friend WithEvents lblHan2HinNm As System.Windows.Forms.Label
    Friend WithEvents lblHan2HinCd As System.Windows.Forms.Label
    Friend WithEvents lblHan2_Title As System.Windows.Forms.Label
    Friend WithEvents btnEditor As System.Windows.Forms.Button
    Friend WithEvents btnEditor_Seibi As System.Windows.Forms.Button
    Friend WithEvents lblMemo As System.Windows.Forms.Label
    Friend WithEvents lblSimeType As System.Windows.Forms.Label
    Friend WithEvents lblZeiKbn_Title As System.Windows.Forms.Label

    ''' <summary>
    ''' Fixed at 2, so each logical line of the spread takes two rows of the sheet.
    ''' </summary>
    Private Const C_SPD_DANSUU_ONELINE As Integer = 2       'スプレッドの1行分の段数

    '================================================================================
    '   I.変数宣言
    '================================================================================
#Region "変数宣言"

    ' スプレッドスタイル名称
    Private Const C_STYLENAME_CHK As String = "styChk"
    ''' <summary>
    ''' Each style name string is distinct, so a style registered under one name cannot overwrite
    ''' another.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_MID As String = "styTextMid"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    Private Const C_STYLENAME_YMD As String = "styYmd"
    Private Const C_STYLENAME_KIN As String = "styKin"
    Private Const C_STYLENAME_INTEGER As String = "styNum"
    ''' <summary>
    ''' A separate name from styNum, so integer cells that should hide zero keep their own style
    ''' rather than sharing the plain one.
    ''' </summary>
    Private Const C_STYLENAME_INTEGER_HIDE_ZERO As String = "styNum_HideZero"
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_JUR As String = "styJur"
    Private Const C_STYLENAME_TANKA As String = "styTanka"

    Private m_curEditor As Control       '一覧のコントロールバッファ
    ''' <summary>
    ''' Spread settings are held in a structure, so a copy of this field is a separate value and
    ''' changes to that copy do not reach the field.
    ''' </summary>
    Private m_SpdInfo As SpdComm2.gtypSpdInfo

    Private m_Mode As MyMode

    '変数
    Private m_clsToksk As CLS_M32_Toksk
    ''' <summary>
    ''' The customer structure is kept in a field of its own, alongside the class instance held in
    ''' m_clsToksk.
    ''' </summary>
    Private m_Toksk As CLS_M32_Toksk.gtypToksk

    ''' <summary>
    ''' Index of the history entry now on screen, so moving through the history goes on from this
    ''' position.
    ''' </summary>
    Private m_nRirekiPos As Integer               '履歴遷移時にいま何番目を表示しているのかを示す

    ''' <summary>
    ''' The bold and non-bold fonts are kept as fields, so rows with data and rows without data are
    ''' drawn with these two shared Font objects.
    ''' </summary>
    Private m_fntBold As Font       'セルにデータがある行の書式
    Private m_fntUnBold As Font   'セルにデータがない行の書式

    ''' <summary>
    ''' Other code subscribes with AddHandler, and RaiseEvent calls those subscribers with the
    ''' AfterBgwKickEventHandler signature.
    ''' </summary>
    Public Event AfterBgwKick As AfterBgwKickEventHandler
#End Region

    '================================================================================
    '   II.関数
    '================================================================================
End Class
