Imports System.ComponentModel

''' <summary>
''' 処理中のアニメーション (点が流れる)。StartDsp で表示して動かし、EndDsp で止めて隠す。
''' </summary>
Public Class Ani_ProgressRev
    Inherits Control

    ''' <summary>
    ''' Drives the animation: each Tick moves the highlighted dot one place, and it only runs
    ''' between StartDsp and EndDsp.
    ''' </summary>
    Private WithEvents m_Timer As New Timer
    Private m_intPos As Integer

    Public Sub New()
        ' Every tick calls Invalidate, so the control repaints often. Double buffering and
        ' painting only in WM_PAINT keep those repaints from flickering.
        ' SupportsTransparentBackColor lets BackColor be set to Transparent.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    ' 点が進む間隔 (ミリ秒)
    <DefaultValue(100)>
    Public Property StepInterval As Integer
        Get
            Return m_Timer.Interval
        End Get
        Set(ByVal value As Integer)
            ' The Windows Forms Timer rejects an interval below 1, so 0 or negative values are
            ' raised to 1 here.
            m_Timer.Interval = Math.Max(1, value)
        End Set
    End Property

    ' 先頭の点の色
    Public Property TopDotColor As Color = Color.OrangeRed

    Public Sub StartDsp()
        ' The control is shown before the timer starts, so the first tick already has something
        ' visible to repaint.
        Me.Visible = True
        m_Timer.Start()
    End Sub

    Public Sub EndDsp()
        m_Timer.Stop()
        Me.Visible = False
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        ' m_intPos only counts upward; OnPaint maps it onto the dots with Mod, so it never needs
        ' resetting.
        m_intPos += 1
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Worked example: for a height of 16 the dot is 10 pixels across, and for a width of 100
        ' there are 100 \ 14 = 7 dots at x = 2, 16, 30 and so on. When m_intPos is 9, 9 Mod 7 = 2,
        ' so the third dot gets TopDotColor. Very small controls still get a 4-pixel dot and at
        ' least one dot.
        Dim intDot As Integer = Math.Max(4, Me.Height - 6)
        Dim intCnt As Integer = Math.Max(1, Me.Width \ (intDot + 4))
        For i As Integer = 0 To intCnt - 1
            ' Exactly one dot per paint takes TopDotColor; all the others are silver.
            Dim col As Color = If(i = m_intPos Mod intCnt, TopDotColor, Color.Silver)
            Using br As New SolidBrush(col)
                e.Graphics.FillEllipse(br, i * (intDot + 4) + 2, (Me.Height - intDot) \ 2, intDot, intDot)
            End Using
        Next
    End Sub

End Class
