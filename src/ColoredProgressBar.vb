Imports System.Drawing.Drawing2D

''' <summary>
''' A progress bar painted from BackColor to BackColor2, filled from ProgressBarColor to ProgressBarColor2
''' for the share of Value between Minimum and Maximum; gradients in GradientMode where Gradient is set.
''' </summary>
Public Class ColoredProgressBar
    Inherits Control

    Dim _Minimum As Integer = 0
    Dim _Maximum As Integer = 100
    Dim _Value As Integer = 0

    Public Property BackColor2 As Color = Color.White
    Public Property ProgressBarColor As Color = Color.LightCoral
    Public Property ProgressBarColor2 As Color = Color.Red
    Public Property Gradient As Boolean
    Public Property GradientMode As LinearGradientMode = LinearGradientMode.Vertical
    Public Property EnableBorder3D As Boolean

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property Minimum As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal value As Integer)
            _Minimum = value
            Me.Value = _Value
        End Set
    End Property

    Public Property Maximum As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal value As Integer)
            _Maximum = value
            Me.Value = _Value
        End Set
    End Property

    ''' <summary>
    ''' Kept between Minimum and Maximum, as a progress bar's value is.
    ''' </summary>
    Public Property Value As Integer
        Get
            Return _Value
        End Get
        Set(ByVal value As Integer)
            _Value = Math.Max(_Minimum, Math.Min(_Maximum, value))
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim rect As Rectangle = ClientRectangle
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
        Using back As Brush = FillBrush(rect, BackColor, BackColor2, Gradient, GradientMode)
            e.Graphics.FillRectangle(back, rect)
        End Using
        If _Maximum > _Minimum AndAlso _Value > _Minimum Then
            Dim bar As New Rectangle(rect.X, rect.Y, CInt(CLng(rect.Width) * (_Value - _Minimum) \ (_Maximum - _Minimum)), rect.Height)
            If bar.Width > 0 Then
                Using fill As Brush = FillBrush(bar, ProgressBarColor, ProgressBarColor2, Gradient, GradientMode)
                    e.Graphics.FillRectangle(fill, bar)
                End Using
            End If
        End If
        If EnableBorder3D Then ControlPaint.DrawBorder3D(e.Graphics, rect, Border3DStyle.Sunken)
    End Sub

    ''' <summary>
    ''' A gradient brush from color1 to color2 over rect where gradient is set, else a plain one of color1.
    ''' </summary>
    Friend Shared Function FillBrush(ByVal rect As Rectangle, ByVal color1 As Color, ByVal color2 As Color,
                                     ByVal gradient As Boolean, ByVal mode As LinearGradientMode) As Brush
        If gradient Then Return New LinearGradientBrush(rect, color1, color2, mode)
        Return New SolidBrush(color1)
    End Function

End Class
