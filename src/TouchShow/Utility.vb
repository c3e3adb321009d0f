' Helpers that start WPF animations, read a rendered pixel, measure distances and find z-orders.
' AnimateObjDB finds a Double dependency property from its XAML-style name through reflection and
' runs one DoubleAnimation on it. AnimateObjPath drives Canvas.Left, Canvas.Top and, optionally, a
' rotation from one path geometry, so they move in step.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes
Imports Microsoft.Surface.Presentation.Controls

Namespace TouchShow
''' <summary>Animation and geometry helpers of the show.</summary>
Public Module Utility
    ''' <summary>
    ''' Animates a Double property of obj, named as in XAML ("Opacity", "(Canvas.Left)"), from
    ''' fromV to toV in the given seconds.
    ''' </summary>
    Public Sub AnimateObjDB(ByVal obj As UIElement, ByVal prop As String, ByVal fromV As Double, ByVal toV As Double, ByVal seconds As Double, ByVal autoReverse As Boolean, ByVal repeat As Boolean)
        ' "(Canvas.Left)" becomes ["Canvas","Left"], an attached property; "Opacity" gives one
        ' part, so it is looked up on obj's own type.
        Dim parts As String() = prop.Trim("("c, ")"c).Split("."c)
        Dim owner As Type = obj.GetType
        If parts.Length = 2 Then owner = GetType(Canvas).Assembly.GetType("System.Windows.Controls." & parts(0))
        ' The field looked up is the name plus "Property" (e.g. LeftProperty); FlattenHierarchy
        ' also finds static fields declared on base classes, such as UIElement.OpacityProperty.
        Dim dp As DependencyProperty = owner.GetField(parts(parts.Length - 1) & "Property", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.FlattenHierarchy).GetValue(Nothing)
        Dim da As New DoubleAnimation(fromV, toV, New Duration(TimeSpan.FromSeconds(seconds)))
        da.AutoReverse = autoReverse
        If repeat Then da.RepeatBehavior = RepeatBehavior.Forever
        ' Starting a new animation on a property replaces any animation already running on it.
        obj.BeginAnimation(dp, da)
    End Sub

    ''' <summary>
    ''' Moves obj (a child of can) along the geometry of path in the given seconds, turning it with
    ''' the path when rotate is set.
    ''' </summary>
    Public Sub AnimateObjPath(ByVal obj As FrameworkElement, ByVal can As Canvas, ByVal path As Path, ByVal rotate As Boolean, ByVal seconds As Double, ByVal origin As Point, ByVal autoReverse As Boolean, ByVal repeat As Boolean)
        ' CreateFromGeometry turns any geometry into the PathGeometry that the path animations
        ' read.
        Dim geo As PathGeometry = PathGeometry.CreateFromGeometry(path.Data)
        Dim dur As New Duration(TimeSpan.FromSeconds(seconds))
        obj.RenderTransformOrigin = origin
        ' A new RotateTransform replaces obj's RenderTransform; its angle is animated only when
        ' rotate is set.
        Dim rt As New RotateTransform
        obj.RenderTransform = rt
        ' All the animations share the same geometry and duration, so the left, top and angle stay
        ' in step along the path.
        For Each src In {PathAnimationSource.X, PathAnimationSource.Y, PathAnimationSource.Angle}
            If src = PathAnimationSource.Angle AndAlso Not rotate Then Continue For
            Dim da As New DoubleAnimationUsingPath With {.PathGeometry = geo, .Source = src, .Duration = dur, .AutoReverse = autoReverse}
            If repeat Then da.RepeatBehavior = RepeatBehavior.Forever
            Select Case src
                Case PathAnimationSource.X : obj.BeginAnimation(Canvas.LeftProperty, da)
                Case PathAnimationSource.Y : obj.BeginAnimation(Canvas.TopProperty, da)
                Case Else : rt.BeginAnimation(RotateTransform.AngleProperty, da)
            End Select
        Next
    End Sub

    ''' <summary>The colour of img as shown at p (in img's coordinates).</summary>
    Public Function GetPixelColor(ByVal img As FrameworkElement, ByVal p As Point) As Color
        ' The bitmap is at least 1 by 1, so an element that has not been laid out still renders;
        ' at 96 dpi one pixel is one unit.
        Dim rtb As New RenderTargetBitmap(Math.Max(1, CInt(img.ActualWidth)), Math.Max(1, CInt(img.ActualHeight)), 96, 96, PixelFormats.Pbgra32)
        Dim dv As New DrawingVisual
        Using dc = dv.RenderOpen()
            dc.DrawRectangle(New VisualBrush(img), Nothing, New Rect(0, 0, img.ActualWidth, img.ActualHeight))
        End Using
        rtb.Render(dv)
        ' p is clamped into the bitmap, so p.X = -3 reads column 0.
        Dim x As Integer = Math.Min(rtb.PixelWidth - 1, Math.Max(0, CInt(p.X)))
        Dim y As Integer = Math.Min(rtb.PixelHeight - 1, Math.Max(0, CInt(p.Y)))
        Dim px(3) As Byte
        rtb.CopyPixels(New Int32Rect(x, y, 1, 1), px, 4, 0)
        ' Pbgra32 stores the bytes as blue, green, red, alpha, so they are reversed for FromArgb;
        ' colours stay premultiplied.
        Return Color.FromArgb(px(3), px(2), px(1), px(0))
    End Function

    Public Function Dist2Point(ByVal p1 As Point, ByVal p2 As Point) As Double
        Return Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
    End Function

    ''' <summary>A z-index above every item of sv.</summary>
    Public Function getTopZindex(ByVal sv As ScatterView) As Integer
        ' Starting from 0, an empty view gives 1; items that are not ScatterViewItems are skipped.
        Dim top As Integer = 0
        For Each o As Object In sv.Items
            If TypeOf o Is ScatterViewItem Then top = Math.Max(top, DirectCast(o, ScatterViewItem).ZIndex)
        Next
        Return top + 1
    End Function
End Module
End Namespace
