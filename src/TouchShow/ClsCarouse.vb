Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Namespace TouchShow
''' <summary>
''' The wheel: a panel whose children turn on a ring seen from the side. With Width 0 the ring
''' stands upright (left or right edge), with Height 0 it lies along the bottom; LookDownOffset
''' pushes the front items that far into the screen. A tap selects an item and turns it to the
''' front, a drag along the ring turns it, a drag into the screen takes the item out.
''' </summary>
Public Class ClsCarouse
    Inherits Canvas

    Public Property LookDownOffset As Double = 40
    Public ReadOnly Property CurrentlySelected As FrameworkElement
    Public Event OnElementSelected(ByVal sender As Object)
    Public Event OnElementDraged(ByVal sender As Object)

    Private rotation As Double = 0
    Private downAt As Point
    Private downEl As FrameworkElement
    Private lastMain As Double
    Private moved As Boolean

    Private ReadOnly Property Upright As Boolean
        Get
            Return Double.IsNaN(Width) OrElse Width = 0
        End Get
    End Property

    Private Function MainOf(ByVal p As Point) As Double
        Return If(Upright, p.Y, p.X)
    End Function

    Private Function CrossOf(ByVal p As Point) As Double
        Return If(Upright, p.X, p.Y)
    End Function

    Public Sub AddItem(ByVal el As FrameworkElement)
        Children.Add(el)
        SetElementPositions()
    End Sub

    ''' <summary>Turns the ring back to its first item.</summary>
    Public Sub ReInitialize()
        rotation = 0
        _CurrentlySelected = Nothing
        SetElementPositions()
    End Sub

    Public Sub SetElementPositions()
        Dim n As Integer = Children.Count
        If n = 0 Then Return
        Dim len As Double = If(Upright, Height, Width)
        If Double.IsNaN(len) Then len = 0
        Dim r As Double = len / 2 - 60
        For i As Integer = 0 To n - 1
            Dim el As FrameworkElement = Children(i)
            Dim a As Double = 2 * Math.PI * i / n + rotation
            Dim depth As Double = Math.Cos(a)
            Dim main As Double = len / 2 + r * Math.Sin(a)
            Dim cross As Double = 2 * LookDownOffset + LookDownOffset * depth
            Dim s As Double = 0.6 + 0.2 * (1 + depth)
            el.RenderTransformOrigin = New Point(0.5, 0.5)
            el.RenderTransform = New ScaleTransform(s, s)
            el.Opacity = 0.5 + 0.25 * (1 + depth)
            Panel.SetZIndex(el, CInt(100 + 100 * depth))
            Dim x As Double = If(Upright, cross, main)
            Dim y As Double = If(Upright, main, cross)
            Canvas.SetLeft(el, x - el.Width / 2)
            Canvas.SetTop(el, y - el.Height / 2)
        Next
    End Sub

    Private Function ChildOf(ByVal o As Object) As FrameworkElement
        Dim d As DependencyObject = TryCast(o, DependencyObject)
        While d IsNot Nothing AndAlso Not Children.Contains(TryCast(d, UIElement))
            d = VisualTreeHelper.GetParent(d)
        End While
        Return d
    End Function

    Protected Overrides Sub OnPreviewMouseLeftButtonDown(e As MouseButtonEventArgs)
        downEl = ChildOf(e.OriginalSource)
        If downEl Is Nothing Then Return
        downAt = e.GetPosition(Me)
        lastMain = MainOf(downAt)
        moved = False
        CaptureMouse()
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        If downEl Is Nothing OrElse e.LeftButton <> MouseButtonState.Pressed Then Return
        Dim p As Point = e.GetPosition(Me)
        If Math.Abs(MainOf(p) - MainOf(downAt)) > 5 Then moved = True
        ' A drag into the screen (the way LookDownOffset points) takes the item out.
        If (CrossOf(p) - CrossOf(downAt)) * Math.Sign(LookDownOffset) > 60 Then
            Dim el As FrameworkElement = downEl
            downEl = Nothing
            ReleaseMouseCapture()
            RaiseEvent OnElementDraged(el)
            Return
        End If
        Dim len As Double = If(Upright, Height, Width)
        rotation += (MainOf(p) - lastMain) / Math.Max(60, len / 2 - 60)
        lastMain = MainOf(p)
        SetElementPositions()
    End Sub

    Protected Overrides Sub OnMouseLeftButtonUp(e As MouseButtonEventArgs)
        ReleaseMouseCapture()
        If downEl IsNot Nothing AndAlso Not moved Then
            _CurrentlySelected = downEl
            rotation = -2 * Math.PI * Children.IndexOf(downEl) / Children.Count
            SetElementPositions()
            RaiseEvent OnElementSelected(downEl)
        End If
        downEl = Nothing
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseWheelEventArgs)
        If Children.Count = 0 Then Return
        rotation += Math.Sign(e.Delta) * 2 * Math.PI / Children.Count
        SetElementPositions()
    End Sub
End Class
End Namespace
