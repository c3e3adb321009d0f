Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Microsoft.Surface.Presentation.Controls

Namespace TouchShow
''' <summary>
''' Window2's pieces (the media opened on the table), the edit modes and pen, the menu and basket
''' places, and the thumbnails of the list and CD views.
''' </summary>
Partial Public Class Window2
    Inherits SurfaceWindow

    Private penColor As Color = Colors.Red
    Private penW As Double = 5
    Private icDown As UcInkCanvas
    Private ReadOnly fullScr As New Dictionary(Of ScatterViewItem, Rect)

#Region "编辑模式与画笔"
    ''' <summary>Hand moves pieces; Pen draws on the table and the pieces; EraseStroke erases strokes.</summary>
    Friend Sub SetEditMode(ByVal mode As myEditMode)
        cuEditMode = mode
        backInkCan0.EditingMode = InkModeOf(mode)
        For Each ic As UcInkCanvas In InkCanvases()
            ic.EditingMode = InkModeOf(mode)
        Next
        ImgToolHand.Visibility = If(mode = myEditMode.Hand, Visibility.Hidden, Visibility.Visible)
    End Sub

    Private Function InkModeOf(ByVal mode As myEditMode) As SurfaceInkEditingMode
        Select Case mode
            Case myEditMode.Pen
                Return SurfaceInkEditingMode.Ink
            Case myEditMode.EraseStroke
                Return SurfaceInkEditingMode.EraseByStroke
        End Select
        Return SurfaceInkEditingMode.None
    End Function

    Friend Sub SetPenColor(ByVal c As Color)
        penColor = c
        backInkCan0.DefaultDrawingAttributes.Color = c
        For Each ic As UcInkCanvas In InkCanvases()
            ic.SetColor(c)
        Next
    End Sub

    Friend Sub SetPenInkw(ByVal w As Double)
        penW = w
        backInkCan0.DefaultDrawingAttributes.Width = w
        backInkCan0.DefaultDrawingAttributes.Height = w
        For Each ic As UcInkCanvas In InkCanvases()
            ic.SetInkW(w)
        Next
    End Sub

    ''' <summary>The pieces on the table and the pages of the book.</summary>
    Private Iterator Function InkCanvases() As IEnumerable(Of UcInkCanvas)
        For Each o As Object In scatterView.Items
            If TypeOf o Is ScatterViewItem AndAlso TypeOf DirectCast(o, ScatterViewItem).Content Is UcInkCanvas Then Yield DirectCast(o, ScatterViewItem).Content
        Next
        For Each sl As ScatterView In SPB.Children
            For Each sv As ScatterViewItem In sl.Items
                Yield sv.Content
            Next
        Next
    End Function

    Private Sub ImgToolHand_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles ImgToolHand.MouseDown
        ucTools.PenState = "hand"
        SetEditMode(myEditMode.Hand)
    End Sub

    Private Sub ImgToolHand_TouchDown(ByVal sender As Object, ByVal e As TouchEventArgs) Handles ImgToolHand.TouchDown
        ImgToolHand_MouseDown(sender, Nothing)
        e.Handled = True
    End Sub
#End Region

#Region "菜单与篮子位置"
    ''' <summary>Puts the view menu and its button in a corner: "lefttop", "righttop", "rightbottom"...</summary>
    Friend Sub SetMenuLoc(ByVal loc As String)
        Dim h As HorizontalAlignment = If(loc.StartsWith("left"), HorizontalAlignment.Left, HorizontalAlignment.Right)
        Dim v As VerticalAlignment = If(loc.EndsWith("top"), VerticalAlignment.Top, VerticalAlignment.Bottom)
        ImgViewType.HorizontalAlignment = h
        ImgViewType.VerticalAlignment = v
        spMenu.HorizontalAlignment = h
        spMenu.VerticalAlignment = v
        spMenu.Margin = If(v = VerticalAlignment.Top, New Thickness(0, 70, 0, 0), New Thickness(0, 0, 0, 70))
    End Sub

    ''' <summary>Puts the basket (ElliRubish and the ring RingBin) on the "left" or "right".</summary>
    Friend Sub SetElliRubish(ByVal side As String)
        bolRubishLeft = (side = "left")
        Dim h As HorizontalAlignment = If(bolRubishLeft, HorizontalAlignment.Left, HorizontalAlignment.Right)
        ElliRubish.HorizontalAlignment = h
        RingBin.HorizontalAlignment = h
        RingBin.SetLoc(If(bolRubishLeft, 0, 1))
    End Sub

    ''' <summary>Shows the panel named ("spMenu" the views, "spTools" the tools); "" closes both.</summary>
    Friend Sub ShowSpMenu(ByVal name As String)
        spMenuShow(name = "spMenu")
        spTools.Visibility = If(name = "spTools", Visibility.Visible, Visibility.Hidden)
    End Sub

    Private Sub ElliRubish_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles ElliRubish.MouseLeftButtonDown
        imgTrash_MouseLeftButtonDown(sender, e)
    End Sub

    Private Sub ElliRubish_PreviewTouchDown(ByVal sender As Object, ByVal e As TouchEventArgs) Handles ElliRubish.PreviewTouchDown
        imgTrash_MouseLeftButtonDown(sender, Nothing)
        e.Handled = True
    End Sub

    Private Sub scatterView_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles scatterView.MouseDown
        spMenuShow(False)
    End Sub
#End Region

#Region "列表与CD"
    ''' <summary>A still thumbnail of an item (videos paused, without their buttons).</summary>
    Private Function NewThumb(ByVal ii As ImageInfo, ByVal w As Double, ByVal h As Double) As UcInkCanvas
        Dim ic As New UcInkCanvas
        ic.ID = ii.ID
        ic.EditingMode = SurfaceInkEditingMode.None
        ic.ImageFn = ii.Pafn
        If ii.Pafn = "$xps$.png" Then ic.ImgSrc = ii.Bitmap
        If ic.MedType = MediaType.Video Then
            ic.Pause()
            ic.butPlay.Visibility = Visibility.Collapsed
        End If
        ic.Width = w
        ic.Height = h
        ic.Margin = New Thickness(4)
        Return ic
    End Function

    ''' <summary>Fills the list (SpList) with a thumbnail per item; a thumbnail opens as a piece.</summary>
    Private Sub LoadImagesToListBox()
        SpList.Children.Clear()
        For Each ii As ImageInfo In images
            Dim ic As UcInkCanvas = NewThumb(ii, 240, 180)
            SpList.Children.Add(ic)
            AddHandler ic.MouseLeftButtonDown, AddressOf ic_MouseLeftButtonDown
            AddHandler ic.PreviewTouchDown, AddressOf ic_TouchDown
            AddHandler ic.TouchLeave, AddressOf ic_TouchLeave
        Next
    End Sub

    ''' <summary>Fills the CD stack (libraryContainer1 in Svi1) with a thumbnail per item.</summary>
    Private Sub SetupLibraryContainerImages()
        libraryContainer1.Items.Clear()
        For Each ii As ImageInfo In images
            libraryContainer1.Items.Add(NewThumb(ii, 100, 75))
        Next
    End Sub

    Private Sub libraryContainer1_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles libraryContainer1.MouseDown
        If e.StylusDevice Is Nothing Then OpenFromStack(e.OriginalSource)
    End Sub

    Private Sub libraryContainer1_TouchDown(ByVal sender As Object, ByVal e As TouchEventArgs) Handles libraryContainer1.TouchDown
        OpenFromStack(e.OriginalSource)
        e.Handled = True
    End Sub

    ''' <summary>Opens the thumbnail of the CD stack that src lies in, from the stack's centre.</summary>
    Private Sub OpenFromStack(ByVal src As Object)
        Dim d As DependencyObject = TryCast(src, DependencyObject)
        While d IsNot Nothing AndAlso Not TypeOf d Is UcInkCanvas
            d = VisualTreeHelper.GetParent(d)
        End While
        If d IsNot Nothing Then showTheImage_List(d, Svi1.Center)
    End Sub
#End Region

#Region "缩略图事件"
    ''' <summary>A click opens the thumbnail as a piece; a touch opens it when it lets go or leaves.</summary>
    Private Sub ic_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If e.StylusDevice IsNot Nothing Then Return
        spMenuShow(False)
        showTheImage_List(sender, e.GetPosition(RootLayout))
    End Sub

    Private Sub ic_TouchDown(ByVal sender As Object, ByVal e As TouchEventArgs)
        icDown = sender
    End Sub

    Private Sub ic_TouchLeave(ByVal sender As Object, ByVal e As TouchEventArgs)
        If sender IsNot icDown Then Return
        icDown = Nothing
        spMenuShow(False)
        showTheImage_List(sender, e.GetTouchPoint(RootLayout).Position)
    End Sub
#End Region

#Region "碎片"
    ''' <summary>
    ''' Opens ic as a piece on the table at p (a copy when ic is a thumbnail placed elsewhere),
    ''' fitted into 400 by 300.
    ''' </summary>
    Private Sub showTheImage_List(ByVal ic As UcInkCanvas, ByVal p As Point)
        If ic Is Nothing Then Return
        If ic.Parent IsNot Nothing Then
            Dim cp As UcInkCanvas = ic.clone()
            cp.ID = ic.ID
            cp.oldPos = ic.oldPos
            ic = cp
        End If
        If ic.MedType = MediaType.Video Then ic.butPlay.Visibility = Visibility.Visible
        ic.Width = Double.NaN
        ic.Height = Double.NaN
        ic.Margin = New Thickness(0)
        cuIdx = ic.ID
        Dim sv As New ScatterViewItem
        sv.Content = ic
        If ic.ImgH / ic.ImgW > 0.75 Then
            sv.Height = 300
            sv.Width = ic.ImgW / ic.ImgH * 300
        Else
            sv.Width = 400
            sv.Height = ic.ImgH / ic.ImgW * 400
        End If
        AddHandler sv.ContainerManipulationCompleted, AddressOf Svi_ContainerManipulationCompleted
        AddHandler sv.MouseWheel, AddressOf svi_MouseWheel
        AddHandler sv.MouseDoubleClick, AddressOf svi_MouseDoubleClick
        AddHandler sv.PreviewMouseLeftButtonDown, AddressOf svi_MouseLeftButtonDown
        AddPiece(sv, p)
    End Sub

    ''' <summary>
    ''' Puts a piece on the table, its corner at p and all of it on the screen, on top, slightly
    ''' turned, with the current pen.
    ''' </summary>
    Private Sub AddPiece(ByVal scitem As ScatterViewItem, ByVal p As Point)
        Dim w As Double = If(Double.IsNaN(scitem.Width), 200, scitem.Width)
        Dim h As Double = If(Double.IsNaN(scitem.Height), 150, scitem.Height)
        scitem.Center = New Point(Math.Max(w / 2, Math.Min(WW - w / 2, p.X + w / 2)), Math.Max(h / 2, Math.Min(HH - h / 2, p.Y + h / 2)))
        scitem.Orientation = rando.Next(-10, 11)
        scatterView.Items.Add(scitem)
        scitem.ZIndex = getTopZindex(scatterView)
        Dim ic As UcInkCanvas = TryCast(scitem.Content, UcInkCanvas)
        If ic IsNot Nothing Then
            ic.SviParent = scitem
            If ic.oldPos = New Point Then ic.oldPos = p
            ic.EditingMode = InkModeOf(cuEditMode)
            ic.SetColor(penColor)
            ic.SetInkW(penW)
        End If
        ' Prev and next step through the views that FindAndShowTile knows.
        Select Case StyleMod
            Case ViewTypeMode.CD, ViewTypeMode.Albumn, ViewTypeMode.WheelLeft, ViewTypeMode.WheelRight, ViewTypeMode.WheelBottom
                butPrev.Visibility = Visibility.Visible
                butNext.Visibility = Visibility.Visible
        End Select
    End Sub

    ''' <summary>
    ''' Takes every piece showing the item of this one off the table; with no piece left the
    ''' prev/next buttons hide.
    ''' </summary>
    Private Sub RemoveAllPiece(ByVal item As ScatterViewItem)
        Dim id As Short = DirectCast(item.Content, UcInkCanvas).ID
        Dim left As Boolean = False
        For i As Integer = scatterView.Items.Count - 1 To 0 Step -1
            Dim si As ScatterViewItem = TryCast(scatterView.Items(i), ScatterViewItem)
            Dim ic As UcInkCanvas = If(si Is Nothing, Nothing, TryCast(si.Content, UcInkCanvas))
            If ic Is Nothing Then Continue For
            If ic.ID = id Then
                ic.StopPlay()
                fullScr.Remove(si)
                scatterView.Items.Remove(si)
            Else
                left = True
            End If
        Next
        If Not left Then
            butPrev.Visibility = Visibility.Hidden
            butNext.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>The wheel grows or shrinks a piece (or a book page).</summary>
    Private Sub svi_MouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs)
        Dim sv As ScatterViewItem = sender
        Dim f As Double = If(e.Delta > 0, 1.1, 1 / 1.1)
        sv.Width = sv.ActualWidth * f
        sv.Height = sv.ActualHeight * f
        e.Handled = True
    End Sub

    ''' <summary>A touched piece comes to the top and the menu closes.</summary>
    Private Sub svi_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles Svi1.MouseLeftButtonDown
        DirectCast(sender, ScatterViewItem).ZIndex = getTopZindex(scatterView)
        spMenuShow(False)
    End Sub

    Private Sub Svi1_TouchDown(ByVal sender As Object, ByVal e As TouchEventArgs) Handles Svi1.TouchDown
        svi_MouseLeftButtonDown(sender, Nothing)
    End Sub

    ''' <summary>A double click fills the screen with the piece; another puts it back.</summary>
    Private Sub svi_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles Svi1.MouseDoubleClick
        Dim sv As ScatterViewItem = sender
        Dim r As Rect
        If fullScr.TryGetValue(sv, r) Then
            fullScr.Remove(sv)
            sv.Width = r.Width
            sv.Height = r.Height
            sv.Center = r.Location
        Else
            fullScr(sv) = New Rect(sv.Center, New Size(sv.ActualWidth, sv.ActualHeight))
            Dim k As Double = Math.Min(WW / sv.ActualWidth, HH / sv.ActualHeight)
            sv.Width = sv.ActualWidth * k
            sv.Height = sv.ActualHeight * k
            sv.Orientation = 0
            sv.Center = New Point(WW / 2, HH / 2)
            sv.ZIndex = getTopZindex(scatterView)
        End If
        If TypeOf sv.Content Is UcInkCanvas Then DirectCast(sv.Content, UcInkCanvas).isFullScr = fullScr.ContainsKey(sv)
        e.Handled = True
    End Sub

    ''' <summary>A piece let go on the basket (ElliRubish) goes into the ring (RingBin).</summary>
    Private Sub Svi_ContainerManipulationCompleted(ByVal sender As Object, ByVal e As ContainerManipulationCompletedEventArgs)
        Dim sv As ScatterViewItem = sender
        Dim ic As UcInkCanvas = TryCast(sv.Content, UcInkCanvas)
        If ic Is Nothing Then Return
        Dim bin As Rect = ElliRubish.TransformToAncestor(RootLayout).TransformBounds(New Rect(ElliRubish.RenderSize))
        If Not bin.Contains(sv.Center) Then Return
        sv.Content = Nothing
        fullScr.Remove(sv)
        scatterView.Items.Remove(sv)
        RingBin.AddInkc(ic)
        RingBin.Visibility = Visibility.Visible
        imgTrash.Source = Me.Resources("imgsTrash1")
    End Sub

    ''' <summary>A video piece takes the shape of its video once it is open.</summary>
    Private Sub ic1_VideoOpend(ByVal sender As Object, ByVal wh As Point)
        Dim sv As ScatterViewItem = DirectCast(sender, UcInkCanvas).SviParent
        If sv Is Nothing OrElse wh.X <= 0 OrElse wh.Y <= 0 Then Return
        sv.Height = sv.ActualWidth * wh.Y / wh.X
    End Sub
#End Region

#Region "链接花朵与单独加载"
    ''' <summary>Puts the picture fn of the link view's folder on its spot pos.</summary>
    Private Sub AddFlower(ByVal fn As String, ByVal pos As Point, ByVal id As Short)
        Dim img As New Image
        img.Source = ModuFuns.getImgSource(fn)
        img.Width = 120
        img.Height = 120
        img.Stretch = Stretch.Uniform
        img.Tag = id
        CanPos.Children.Add(img)
        Canvas.SetLeft(img, pos.X - img.Width / 2)
        Canvas.SetTop(img, pos.Y - img.Height / 2)
        AddHandler img.MouseLeftButtonDown, AddressOf flower_MouseLeftButtonDown
    End Sub

    ''' <summary>Adds pictures or videos chosen in a file dialog to the show and rebuilds the view.</summary>
    Private Sub loadImgs()
        Dim dlg As New Microsoft.Win32.OpenFileDialog
        dlg.Multiselect = True
        dlg.Filter = "图片/视频|*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.wmv;*.avi;*.asf;*.mp4;*.mpg;*.mpeg|*.*|*.*"
        If dlg.ShowDialog(Me) <> True Then Return
        For Each fn As String In dlg.FileNames
            images.Add(New ImageInfo(fn, images.Count + 1))
        Next
        Select Case StyleMod
            Case ViewTypeMode.WheelLeft, ViewTypeMode.WheelRight, ViewTypeMode.WheelBottom
                UcCar.LoadImageList()
                SetWheelView(StyleMod)
            Case ViewTypeMode.Albumn
                SetAlbumnMode()
            Case ViewTypeMode.List
                LoadImagesToListBox()
            Case ViewTypeMode.CD
                SetupLibraryContainerImages()
            Case ViewTypeMode.Book
                LoadImagesAsBook("")
        End Select
    End Sub
#End Region

#Region "渐现"
    Private Sub Window2_ContentRendered(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ContentRendered
        CType(Resources("WhipInStoryboard"), Storyboard).Begin(Me)
    End Sub

    ''' <summary>The fade-in is over: the window's opacity is its own again.</summary>
    Private Sub Storyboard_RestoreStoryboard_Completed(ByVal sender As Object, ByVal e As EventArgs)
        Me.BeginAnimation(OpacityProperty, Nothing)
        Me.Opacity = 1
    End Sub
#End Region
End Class
End Namespace
