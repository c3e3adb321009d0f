' Stand-in for the Microsoft Surface SDK controls (Microsoft.Surface.Presentation.Controls), which no
' registry serves: plain WPF counterparts with only the members TouchShow uses.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

<Assembly: System.Windows.Markup.XmlnsDefinition("http://schemas.microsoft.com/surface/2008", "Microsoft.Surface.Presentation.Controls")>

Namespace Microsoft.Surface.Presentation.Controls

    ''' <summary>The Surface application window: a plain WPF Window.</summary>
    Public Class SurfaceWindow
        Inherits Window
    End Class

    Public Class SurfaceButton
        Inherits Button
    End Class

    Public Class SurfaceScrollViewer
        Inherits ScrollViewer
    End Class

    Public Class ElementMenuItem
        Inherits MenuItem
    End Class

    ''' <summary>A stack of items: the items it is given, side by side.</summary>
    Public Class LibraryContainer
        Inherits ItemsControl
        Shared Sub New()
            ' Items just wrap in a WrapPanel here, whereas the Surface LibraryContainer lays them
            ' out in its own stack or bar view.
            ItemsPanelProperty.OverrideMetadata(GetType(LibraryContainer), New FrameworkPropertyMetadata(New ItemsPanelTemplate(New FrameworkElementFactory(GetType(WrapPanel)))))
        End Sub
    End Class

    Public Enum SurfaceInkEditingMode
        None = 0
        Ink = 1
        GestureOnly = 2
        InkAndGesture = 3
        [Select] = 4
        EraseByPoint = 5
        EraseByStroke = 6
    End Enum

    ''' <summary>An InkCanvas whose editing mode is a SurfaceInkEditingMode.</summary>
    Public Class SurfaceInkCanvas
        Inherits InkCanvas
        ''' <summary>
        ''' This stub stores UsesTouchShape but nothing reads it, whereas the Surface canvas uses it
        ''' to size strokes from the touch shape.
        ''' </summary>
        Public Property UsesTouchShape As Boolean = True
        Public Shadows Property EditingMode As SurfaceInkEditingMode
            Get
                Return MyBase.EditingMode
            End Get
            Set(value As SurfaceInkEditingMode)
                MyBase.EditingMode = value
            End Set
        End Property
    End Class

    ''' <summary>Items placed freely on a canvas, each a ScatterViewItem.</summary>
    Public Class ScatterView
        Inherits ItemsControl
        Shared Sub New()
            ItemsPanelProperty.OverrideMetadata(GetType(ScatterView), New FrameworkPropertyMetadata(New ItemsPanelTemplate(New FrameworkElementFactory(GetType(Canvas)))))
        End Sub
        Protected Overrides Function IsItemItsOwnContainerOverride(item As Object) As Boolean
            Return TypeOf item Is ScatterViewItem
        End Function
        Protected Overrides Function GetContainerForItemOverride() As DependencyObject
            Return New ScatterViewItem
        End Function
    End Class

    Public Class ContainerManipulationCompletedEventArgs
        Inherits RoutedEventArgs
    End Class

    ''' <summary>An item of a ScatterView that a touch or the mouse moves, turns and sizes.</summary>
    Public Class ScatterViewItem
        Inherits ContentControl
        Private mCenter As Point
        Private mOrientation As Double
        Public Property CanMove As Boolean = True
        Public Property CanRotate As Boolean = True
        Public Property CanScale As Boolean = True
        Public Event ContainerManipulationCompleted As EventHandler(Of ContainerManipulationCompletedEventArgs)

        Public Sub New()
            IsManipulationEnabled = True
        End Sub

        Public Property Center As Point
            Get
                Return mCenter
            End Get
            Set(value As Point)
                mCenter = value
                Place()
            End Set
        End Property

        Public Property Orientation As Double
            Get
                Return mOrientation
            End Get
            Set(value As Double)
                mOrientation = value
                RenderTransformOrigin = New Point(0.5, 0.5)
                RenderTransform = New RotateTransform(value)
            End Set
        End Property

        Public Property ZIndex As Integer
            Get
                Return Panel.GetZIndex(Me)
            End Get
            Set(value As Integer)
                Panel.SetZIndex(Me, value)
            End Set
        End Property

        Private Sub Place()
            ' Here an item with no set Width or Height is never placed from Center and never
            ' scaled, whereas the Surface ScatterViewItem places and scales any item.
            If Double.IsNaN(Width) OrElse Double.IsNaN(Height) Then Return
            Canvas.SetLeft(Me, mCenter.X - Width / 2)
            Canvas.SetTop(Me, mCenter.Y - Height / 2)
        End Sub

        Protected Overrides Sub OnRenderSizeChanged(info As SizeChangedInfo)
            MyBase.OnRenderSizeChanged(info)
            Place()
        End Sub

        Protected Overrides Sub OnManipulationDelta(e As ManipulationDeltaEventArgs)
            Dim d = e.DeltaManipulation
            If CanScale AndAlso Not Double.IsNaN(Width) Then
                Width *= d.Scale.X
                Height *= d.Scale.Y
            End If
            If CanRotate Then Orientation += d.Rotation
            If CanMove Then Center = New Point(mCenter.X + d.Translation.X, mCenter.Y + d.Translation.Y)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnManipulationCompleted(e As ManipulationCompletedEventArgs)
            RaiseEvent ContainerManipulationCompleted(Me, New ContainerManipulationCompletedEventArgs)
        End Sub
    End Class
End Namespace
