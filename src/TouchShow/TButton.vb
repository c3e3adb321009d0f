Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace TouchShow
''' <summary>A menu button of Window2: its Text in a grid; Tag names its action.</summary>
Public Class TButton
    Inherits Button
    Private ReadOnly grd As New Grid
    Private ReadOnly tb As New TextBlock With {.HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center, .FontSize = 16}

    Public Sub New()
        grd.Children.Add(tb)
        Content = grd
    End Sub

    Public Property Text As String
        Get
            Return tb.Text
        End Get
        Set(value As String)
            tb.Text = value
        End Set
    End Property

    Public Sub SetGridWH(ByVal w As Double, ByVal h As Double)
        grd.Width = w
        grd.Height = h
    End Sub
    ''' <summary>
    ''' Window2 runs a touched button's action from its TouchDown, so the mouse press that the
    ''' touch is promoted to makes no second Click.
    ''' </summary>
    Protected Overrides Sub OnPreviewMouseLeftButtonDown(e As System.Windows.Input.MouseButtonEventArgs)
        If e.StylusDevice IsNot Nothing Then e.Handled = True
        MyBase.OnPreviewMouseLeftButtonDown(e)
    End Sub
End Class
End Namespace
