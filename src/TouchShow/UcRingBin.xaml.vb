' Lays out UcInkCanvas items along a quarter-circle ring on the left or right edge, in the order
' held by mLstImg. AddInkc and SetLoc rebuild Can0 through ReSit, which gets each slot's point
' from getLocPoint. Clicking the last item removes it and raises ItemClicked. Clicking any other
' item moves it to the end, while a copy image slides along PathAni on can1 until a timer shows
' the real item.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading

Namespace TouchShow
Public Class UcRingBin
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    ''' <summary>
    ''' Index 0 sits at the start angle; the last index is the item that leaves the ring when
    ''' clicked.
    ''' </summary>
    Friend mLstImg As New List(Of UcInkCanvas)
    Public Event ItemClicked(ByVal img As UcInkCanvas, ByVal p As System.Windows.Point)

    Public LocLR As Int16 '左为0，右为1

    ''' <summary>
    ''' getLocPoint mirrors X by LocLR, so the layout is rebuilt after the ellipse shifts sides.
    ''' </summary>
    Public Sub SetLoc(ByVal left0Right1 As Int16)
        LocLR = left0Right1
        If left0Right1 = 0 Then
            ElliRing.Margin = New System.Windows.Thickness(-300, -300, 0, 0)
        Else
            ElliRing.Margin = New System.Windows.Thickness(0, -300, 0, 0)
        End If

        ' ReSit adds every item to Can0 again, and WPF rejects adding an element that already has
        ' a parent, so Can0 is emptied first.
        Can0.Children.Clear()
        ReSit(True)
    End Sub

    Private Sub UcRingBin_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        PathAni.Stroke = Brushes.Transparent
        PathAni1.Stroke = Brushes.Transparent
        Can0.Children.Clear()
    End Sub

    Public Sub AddInkc(ByVal ic As UcInkCanvas)
        ' Skips an item already held, or one with the same ImageFn as a held item.
        If mLstImg.Contains(ic) Then Exit Sub
        For Each inkc As UcInkCanvas In mLstImg
            If inkc.ImageFn = ic.ImageFn Then Exit Sub
        Next
        ic.Width = 100
        ic.Height = 80
        If ic.MedType = ModuMain.MediaType.Video Then ic.StopPlay()
        AddHandler ic.MouseLeftButtonDown, AddressOf img_MouseLeftButtonDown

        mLstImg.Add(ic)
        Can0.Children.Clear()
        ReSit(True)
    End Sub

    ''' <summary>
    ''' 重新安置所有图片。
    ''' </summary>
    ''' <param name="bolFirstLoad">是否初始加载图片到此控件；否则是添加一个图片到此控件。</param>
    Public Function ReSit(ByVal bolFirstLoad As Boolean) As Windows.Point
        Dim iCt As Int16
        ' With False, the slot count is one larger, so the remaining items spread out and leave
        ' the final slot free for the item being moved.
        If bolFirstLoad Then
            iCt = mLstImg.Count
        Else
            iCt = mLstImg.Count + 1
        End If
        Dim ii As Int16
        For ii = 1 To mLstImg.Count
            Dim ic As UcInkCanvas = mLstImg.Item(ii - 1)
            Dim p As Windows.Point = getLocPoint(ii, iCt)
            ic.Tag = p
            Can0.Children.Add(ic)

            Dim l As Double = p.X - ic.Width / 2
            Dim t As Double = p.Y - ic.Height / 2
            Canvas.SetLeft(ic, l)
            Canvas.SetTop(ic, t)
        Next
        ' After the loop ii equals Count + 1, so this returns the center of the slot after the
        ' last item. On an empty list, getLocPoint falls back to slot 1 of 1.
        Return getLocPoint(ii, iCt)
    End Function

    Private Sub img_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim inkc As UcInkCanvas = sender
        Dim xh As Int16 = mLstImg.IndexOf(inkc)
        If xh = mLstImg.Count - 1 Then
            ' 最下侧，向上滑，加入收藏，从视图移除
            mLstImg.Remove(inkc)
            Can0.Children.Remove(inkc)
            ' It is no longer in the ring: on the table it is clicked like any other piece, and AddInkc attaches this again.
            RemoveHandler inkc.MouseLeftButtonDown, AddressOf img_MouseLeftButtonDown
            RaiseEvent ItemClicked(inkc, e.GetPosition(Can0))
        Else
            ' 中间的图片，向前移动
            Dim p0 As Windows.Point = inkc.Tag
            ' The path starts at the item's old top-left, worked out from the center that ReSit
            ' stored in Tag.
            PthFigure.StartPoint = New Windows.Point(p0.X - inkc.Width / 2, p0.Y - inkc.Height / 2)
            mLstImg.Remove(inkc)
            Can0.Children.Clear()
            Dim p1 As Windows.Point = ReSit(False)
            mLstImg.Add(inkc)
            Can0.Children.Add(inkc)
            inkc.Visibility = Windows.Visibility.Collapsed
            Dim l As Double = p1.X - inkc.Width / 2
            Dim t As Double = p1.Y - inkc.Height / 2
            inkc.Tag = New Windows.Point(l, t)
            LastLinSeg.Point = New Windows.Point(l, t)

            Dim imgA As New Image
            imgA.Source = inkc.img1.Source
            imgA.Width = 120
            imgA.Height = 80
            ' The ID tag lets timDisp_Tick find this copy and remove it.
            imgA.Tag = inkc.ID
            can1.Children.Add(imgA)

            AnimateObjPath(imgA, can1, PathAni, False, 0.5, New Windows.Point(0.5, 0.5), False, False)
            Dim timDisp As New System.Windows.Threading.DispatcherTimer
            ' A little longer than the 0.5 second animation, so the real item appears after the
            ' copy arrives.
            timDisp.Interval = TimeSpan.FromSeconds(0.51)
            With timDisp
                .Tag = inkc
                AddHandler .Tick, AddressOf timDisp_Tick
                .Start()
            End With

            Canvas.SetLeft(inkc, l)
            Canvas.SetTop(inkc, t)

        End If
    End Sub
    Private Sub timDisp_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim timDisp As DispatcherTimer = CType(sender, DispatcherTimer)
        timDisp.Stop()
        Dim inkc As UcInkCanvas = CType(timDisp.Tag, UcInkCanvas)
        inkc.Visibility = Windows.Visibility.Visible
        For Each ele As FrameworkElement In can1.Children
            ' Exiting right after Remove stops enumerating the collection that was just changed.
            If ele.Tag = inkc.ID Then
                can1.Children.Remove(ele)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取指定位置的点坐标
    ''' </summary>
    ''' <param name="K">所要的位置，从 1 开始。</param>
    ''' <param name="ImgCount">总共有几个图片。</param>
    Friend Function getLocPoint(ByVal K As Int16, ByVal ImgCount As Int16) As Windows.Point
        ' A zero position or count is treated as slot 1 of 1, which also keeps jj from dividing by
        ' zero.
        If K = 0 Or ImgCount = 0 Then
            K = 1 : ImgCount = 1
        End If
        Dim r As Double = 300 - ElliRing.StrokeThickness / 2
        Dim jd As Double = 10 '起始角度
        Dim jj As Double = 5 '角度增量
        With ImgCount
            Select Case ImgCount
                Case Is <= 7
                    jd = 30
                Case 8 To 20
                    jd = 20
                Case Is > 20
                    jd = 15
            End Select
        End With
        ' The arc from jd to 90 - jd is split into ImgCount steps. For 5 items, jd is 30 and jj is
        ' (90 - 60) / 5 = 6, so slots 1 to 5 sit at 30, 36, 42, 48 and 54 degrees.
        jj = (90 - 2 * jd) / ImgCount
        Dim a As Double = jd + (K - 1) * jj
        Dim xx As Double = Math.Cos(a * Math.PI / 180) * r
        Dim yy As Double = Math.Sin(a * Math.PI / 180) * r
        If Me.LocLR = 0 Then
            Return New Windows.Point(xx, yy)
        Else
            Return New Windows.Point(300 - xx, yy)
        End If

    End Function

    Public Sub clear()
        Can0.Children.Clear()
        mLstImg.Clear()
        GC.Collect()
    End Sub
End Class
End Namespace
