Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace TouchShow
''' <summary>
''' Lets a grid on a canvas be dragged with the mouse or a touch while CanDraged is set; Draged
''' gives its new left and top when it is let go.
''' </summary>
Public Class Dragger
    Public Property CanDraged As Boolean
    Public Event Draged(ByVal grd As Grid, ByVal x As Double, ByVal y As Double)

    Private ReadOnly grd As Grid
    Private ReadOnly can As Canvas
    Private offset As Point
    Private dragging As Boolean

    Public Sub New(ByVal grd As Grid, ByVal can As Canvas)
        Me.grd = grd
        Me.can = can
        AddHandler grd.MouseLeftButtonDown, AddressOf grd_MouseLeftButtonDown
        AddHandler grd.MouseMove, Sub(s, e) MoveTo(e.GetPosition(can))
        AddHandler grd.MouseLeftButtonUp, AddressOf grd_MouseLeftButtonUp
        AddHandler grd.TouchDown, AddressOf grd_TouchDown
        AddHandler grd.TouchMove, Sub(s, e) MoveTo(e.GetTouchPoint(can).Position)
        AddHandler grd.TouchUp, AddressOf grd_TouchUp
    End Sub

    Private Sub grd_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        StartDrag(e.GetPosition(grd))
        grd.CaptureMouse()
    End Sub

    Private Sub grd_MouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        grd.ReleaseMouseCapture()
        EndDrag()
    End Sub

    ''' <summary>A handled touch is not promoted to the mouse, so a drag is not taken twice.</summary>
    Private Sub grd_TouchDown(ByVal sender As Object, ByVal e As TouchEventArgs)
        StartDrag(e.GetTouchPoint(grd).Position)
        grd.CaptureTouch(e.TouchDevice)
        e.Handled = True
    End Sub

    Private Sub grd_TouchUp(ByVal sender As Object, ByVal e As TouchEventArgs)
        grd.ReleaseTouchCapture(e.TouchDevice)
        EndDrag()
    End Sub

    Private Sub StartDrag(ByVal p As Point)
        If Not CanDraged Then Return
        offset = p
        dragging = True
    End Sub

    Private Sub MoveTo(ByVal p As Point)
        If Not dragging Then Return
        Canvas.SetLeft(grd, p.X - offset.X)
        Canvas.SetTop(grd, p.Y - offset.Y)
    End Sub

    Private Sub EndDrag()
        If Not dragging Then Return
        dragging = False
        RaiseEvent Draged(grd, Canvas.GetLeft(grd), Canvas.GetTop(grd))
    End Sub
End Class
End Namespace
