Imports System.Drawing.Drawing2D

''' <summary>
''' A button painted from Color to Color2 (a gradient in GradientMode where Gradient is set) with ButtonText
''' centred on it, grey while disabled.
''' </summary>
Public Class ColoredButton
    Inherits UserControl

    Public Property ButtonText As String = ""
    Public Property Color As Color = Color.LightCoral
    Public Property Color2 As Color = Color.Red
    Public Property Gradient As Boolean
    Public Property GradientMode As LinearGradientMode = LinearGradientMode.Vertical

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim rect As Rectangle = ClientRectangle
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
        Using fill As Brush = ColoredProgressBar.FillBrush(rect, Color, Color2, Gradient, GradientMode)
            e.Graphics.FillRectangle(fill, rect)
        End Using
        TextRenderer.DrawText(e.Graphics, ButtonText, Font, rect, If(Enabled, ForeColor, SystemColors.GrayText),
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

End Class
