' A toolbar control that switches between hand, pen and erase modes and passes each choice to
' mainWIN. The PenState setter shows or collapses the color, eraser and width tools, and the pen
' and eraser click handlers set it and call SetEditMode. Pen color is sampled from ImgColor while
' the left button is held. Pen width comes from snapping the pointer to the nearest vertex of
' pyTrack, where vertex index plus one becomes the width. Loc mirrors the whole layout through one
' shared ScaleTransform that the Loaded handler attaches.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Media.Animation

Namespace TouchShow
Partial Public Class UcToolbar

    ''' <summary>
    ''' The same instance is written by Loc and attached in Loaded, so a Loc value set before or
    ''' after loading still takes effect.
    ''' </summary>
    Dim scx As New ScaleTransform

    Dim mPenState As String = "hand"

    Public Property PenState() As String
        Get
            Return mPenState
        End Get
        Set(ByVal value As String)
            mPenState = value

            ' A value outside these three cases is stored but leaves visibility unchanged.
            Select Case mPenState

                Case "pen", "erase"
                    ImgColor.Visibility = Windows.Visibility.Visible
                    ImgErase.Visibility = Windows.Visibility.Visible
                    ImgInkw.Visibility = Windows.Visibility.Visible
                    pyTrack.Visibility = Windows.Visibility.Visible
                    Can1.Visibility = Windows.Visibility.Visible

                Case "hand"
                    ImgPen.Source = Resources("imgsPen1")
                    ImgColor.Visibility = Windows.Visibility.Collapsed
                    ImgErase.Visibility = Windows.Visibility.Collapsed
                    ImgInkw.Visibility = Windows.Visibility.Collapsed
                    pyTrack.Visibility = Windows.Visibility.Collapsed
                    Can1.Visibility = Windows.Visibility.Collapsed

            End Select

        End Set
    End Property

    ''' <summary>
    ''' Write-only in practice: the getter always returns an empty string.
    ''' </summary>
    Public Property Loc() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            ' For example, "righttop" sets both scales to -1, flipping the layout horizontally and
            ' vertically about its center. Unknown values keep the previous scale.
            Select Case value

                Case "leftbottom"
                    scx.ScaleX = 1
                    scx.ScaleY = 1
                Case "righttop"
                    scx.ScaleX = -1
                    scx.ScaleY = -1
                Case "rightbottom"
                    scx.ScaleX = -1
                    scx.ScaleY = 1
                Case "lefttop"
                    scx.ScaleX = 1
                    scx.ScaleY = -1
            End Select

        End Set
    End Property

    Private Sub UcToolbar_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        LayoutRoot.RenderTransform = scx
        ' A centered origin makes a flip mirror the control in place instead of moving it off its
        ' own bounds.
        LayoutRoot.RenderTransformOrigin = New Point(0.5, 0.5)

    End Sub
    ''' <summary>
    ''' True from a left press on ImgColor until mouse up or leave, so MouseMove picks colors only
    ''' during a drag.
    ''' </summary>
    Private bolColorDown As Boolean = False
    Private Sub ImgColor_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ImgColor.MouseLeave
        bolColorDown = False
    End Sub

    Private Sub ImgColor_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ImgColor.MouseLeftButtonDown
        bolColorDown = True

        Dim p As Point = e.GetPosition(ImgColor)
        ' Samples only inside the top-left 145 by 145 area of the image.
        If p.X < 145 And p.Y < 145 Then
            Dim c As Color = GetPixelColor(ImgColor, p)
            mainWIN.SetPenColor(c)
            ElliInkw.Fill = New SolidColorBrush(c)
        End If

    End Sub

    Private Sub ImgColor_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ImgColor.MouseMove

        If bolColorDown Then

            Dim p As Point = e.GetPosition(ImgColor)
            If p.X < 145 And p.Y < 145 Then
                Dim c As Color = GetPixelColor(ImgColor, p)
                mainWIN.SetPenColor(c)
                ElliInkw.Fill = New SolidColorBrush(c)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Set by a press on ElliInkw and cleared by mouse up on ElliInkw or ImgColor.
    ''' </summary>
    Private bolInkwDown As Boolean = False
    Private Sub ImgColor_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ImgColor.MouseUp
        bolColorDown = False
        bolInkwDown = False
    End Sub

    Private Sub pyTrack_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles pyTrack.MouseDown

        Dim p As Point = e.GetPosition(pyTrack)

        Dim pi As Point = getMinPoint(p)
        ' The offset of 10 centers the ellipse only if it is 20 units wide; the move handler uses
        ' its actual size.
        Canvas.SetLeft(ElliInkw, pi.X - 10)
        Canvas.SetTop(ElliInkw, pi.Y - 10)

    End Sub

    ''' <summary>
    ''' Linear scan for the pyTrack vertex nearest to p. It also applies the width as a side effect:
    ''' if the nearest vertex is the third one (index 2), the stroke thickness and pen width both
    ''' become 3.
    ''' </summary>
    Private Function getMinPoint(ByVal p As Point) As Point
        Dim di As Double = 1000
        Dim i1 As Int16 = 0
        Dim i2 As Int16 = 0
        For Each pi As Point In pyTrack.Points

            Dim d As Double = Dist2Point(p, pi)
            ' Strict comparison keeps the earliest vertex on ties. Vertices 1000 or more away
            ' never win, leaving index 0.
            If d < di Then
                di = d
                i1 = i2
            End If
            i2 += 1
        Next

        pyTrack.StrokeThickness = i1 + 1
        mainWIN.SetPenInkw(i1 + 1)

        Return pyTrack.Points(i1)
    End Function

    Private p0 As Point
    Private Sub ImgInkw_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ElliInkw.MouseDown
        bolInkwDown = True

        p0 = e.GetPosition(LayoutRoot)
        ' Capture keeps move events arriving while the pointer drags off the small ellipse.
        ElliInkw.CaptureMouse()
    End Sub

    Private Sub ImgInkw_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ImgInkw.MouseLeave
    End Sub

    Private Sub ImgInkw_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ElliInkw.MouseMove

        If bolInkwDown Then
            Dim p As Point = e.GetPosition(LayoutRoot)


            Dim pi As Point = getMinPoint(p)

            Canvas.SetLeft(ElliInkw, pi.X - ElliInkw.Width / 2)
            Canvas.SetTop(ElliInkw, pi.Y - ElliInkw.Height / 2)

        End If

    End Sub

    Private Sub ImgInkw_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ElliInkw.MouseUp
        ElliInkw.ReleaseMouseCapture()
        bolInkwDown = False
    End Sub

    Private Sub ImgPen_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ImgPen.MouseLeftButtonDown
        ' Pen toggles back to hand, while hand or erase switch to pen.
        Select Case PenState
            Case "hand", "erase"
                PenState = "pen"
                mainWIN.SetEditMode(myEditMode.Pen)
                ImgPen.Source = Resources("imgsPen")

            Case "pen"
                PenState = "hand"
                mainWIN.SetEditMode(myEditMode.Hand)
                ImgPen.Source = Resources("imgsPen1")

        End Select
        ' The eraser image returns to its unselected look after either branch.
        ImgErase.Source = Resources("imgsErase")

    End Sub

    Private Sub ImgErase_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ImgErase.MouseLeftButtonDown

        ' Through the setter, "erase" keeps the color and width tools visible, the same as pen.
        PenState = "erase"
        ImgErase.Source = Resources("imgsErase1")
        ImgPen.Source = Resources("imgsPen1")
        mainWIN.SetEditMode(myEditMode.EraseStroke)

    End Sub


End Class
End Namespace
