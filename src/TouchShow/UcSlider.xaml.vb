' Horizontal slider. Clicking the canvas sets Value in proportion to the click's X, moves the
' thumb there and raises ValueChanged. Setting Value in code only moves the thumb.
Imports System.Windows.Controls

Namespace TouchShow
Public Class UcSlider
    Public Sub New()
        Minimum = 0

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Private mValue As Double
    Public Property Maximum As Double
    Public Property Minimum As Double

    Public Event ValueChanged(ByVal sender As Object, ByVal oldValue As Double)
    Public Property Value() As Double
        Get
            Return mValue
        End Get
        Set(ByVal value As Double)
            mValue = value
            ' With Maximum 100 and width 400, a Value of 25 puts the thumb at 100. The check below
            ' keeps the thumb inside the right edge.
            Dim left As Double = mValue / Maximum * ActualWidth
            If left > Me.ActualWidth - imgThumb.ActualWidth Then
                Canvas.SetLeft(imgThumb, Me.ActualWidth - imgThumb.ActualWidth)
            Else
                Canvas.SetLeft(imgThumb, left)
            End If
        End Set
    End Property

    Public Event MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
    Private Sub Can0_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Can0.MouseLeftButtonDown
        ' Raised before the value changes, so handlers still read the old Value.
        RaiseEvent MouseLeftButtonDown(Me, e)

        Dim p As Windows.Point = e.GetPosition(Can0)
        Dim l As Double = p.X
        Dim oldValue As Double = mValue
        ' A click at X 200 on a 400-wide slider with Maximum 100 gives 50. ValueChanged then
        ' passes the previous value.
        mValue = Maximum * l / Me.ActualWidth
        RaiseEvent ValueChanged(Me, oldValue)

        If l > Me.ActualWidth - imgThumb.ActualWidth Then
            Canvas.SetLeft(imgThumb, Me.ActualWidth - imgThumb.ActualWidth)
        Else
            Canvas.SetLeft(imgThumb, l)
        End If

    End Sub
End Class
End Namespace
