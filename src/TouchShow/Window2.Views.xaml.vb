' Manages the interactive layer of the touch window: ten numbered, draggable link points,
' invisible hit areas that open image folders, the view-mode buttons, and the pieces shown in the
' scatter view. Each link point's centre is stored in the ini file under section "parm" with key
' "pos" plus its number. LoadFlowers reads those same numbered keys to place one hit area per
' subfolder of backlink and one flower per loose image. The view buttons rebuild the chosen layout
' and save it as "styleMode". Pieces from the carousel or the ring bin are matched by ID, so a
' piece already on the scatter view is raised to the top instead of being added again.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Media.Animation
Imports Microsoft.Surface.Presentation.Controls
Imports System.Windows.Threading

Namespace TouchShow
Partial Public Class Window2

    Inherits SurfaceWindow

#Region "连接点"
    ''' <summary>
    ''' Builds markers numbered 1 to 10 on CanPos, each an 80x80 grid holding an ellipse and its
    ''' number. The grid's Tag keeps the number, and drg_Draged uses it to choose which ini key to
    ''' write.
    ''' </summary>
    Private Sub LoadPosElli()
        Dim i As Int16
        For i = 1 To 10
            Dim CanPosElli As Grid = New Grid
            CanPosElli.Tag = i
            CanPosElli.Width = 80
            CanPosElli.Height = 80

            Dim ell As New Ellipse
            ell.Fill = Brushes.LightGoldenrodYellow
            ell.Width = 80
            ell.Height = 80

            Dim txt As New TextBlock
            txt.Text = i
            txt.HorizontalAlignment = Windows.HorizontalAlignment.Center
            txt.VerticalAlignment = Windows.VerticalAlignment.Center
            txt.Foreground = Brushes.Red
            txt.FontSize = 16
            CanPosElli.Children.Add(ell)
            CanPosElli.Children.Add(txt)
            ' The Dragger lets the grid be moved within CanPos, and its Draged event persists the
            ' new position through drg_Draged.
            Dim drg As New Dragger(CanPosElli, CanPos)

            AddHandler drg.Draged, AddressOf drg_Draged
            drg.CanDraged = True
            Dim spos As String = ModuFuns.GetUini("parm", "pos" & i, "500,100", IniFile)
            Dim pos As Point = ModuFuns.Str2Pnt(spos)
            CanPos.Children.Add(CanPosElli)

            Canvas.SetLeft(CanPosElli, pos.X - CanPosElli.Width / 2)
            Canvas.SetTop(CanPosElli, pos.Y - CanPosElli.Height / 2)
        Next
    End Sub
    ''' <summary>
    ''' Treats x and y as the grid's top-left corner and adds 40, half of the 80-pixel size, to save
    ''' a centre. This matches what LoadPosElli reads back; for example, a drop at 460,60 saves
    ''' "500,100".
    ''' </summary>
    Private Sub drg_Draged(ByVal grd As Grid, ByVal x As Double, ByVal y As Double)
        ModuFuns.SaveUini("parm", "pos" & grd.Tag, x + 40 & "," & y + 40, IniFile)
    End Sub
    ''' <summary>
    ''' Subfolders are placed first and loose images second, sharing one counter j. So with two
    ''' subfolders and three images, the folders take Pos1 and Pos2 and the images take Pos3 to
    ''' Pos5. Any item without a saved key falls back to "300,300".
    ''' </summary>
    Private Sub LoadFlowers()
        CanPos.Children.Clear()
        CanPos.Visibility = Windows.Visibility.Visible

        Dim rootDir As DirectoryInfo = New DirectoryInfo(appPath & "\backlink\")
        ' Loose images get IDs 1000, 1001 and so on. Subfolders get 2000, 3000 and so on, and
        ' rct_MouseLeftButtonDown numbers that folder's thumbnails upward from its base value.
        Dim dirID As Int16 = 1000
        Dim flowerID As Int16 = 2000
        Dim j As Int16 = 1
        For Each dir As DirectoryInfo In rootDir.GetDirectories()
            Dim rct As New Rectangle
            rct.Width = 50
            rct.Height = 50
            ' The fill is nearly transparent but not null, so the rectangle stays invisible while
            ' still receiving mouse hits.
            rct.Fill = New SolidColorBrush(Color.FromArgb(2, 9, 9, 9))
            rct.Tag = New clsDirID With {.dirPath = dir, .dirID = flowerID}
            flowerID += 1000
            rct.Cursor = Windows.Input.Cursors.Hand
            CanPos.Children.Add(rct)

            Dim spos As String = ModuFuns.GetUini("parm", "Pos" & j, "300,300", IniFile)
            j += 1
            Dim pos As Point = ModuFuns.Str2Pnt(spos)
            Canvas.SetLeft(rct, pos.X - rct.Width / 2)
            Canvas.SetTop(rct, pos.Y - rct.Height / 2)

            AddHandler rct.MouseLeftButtonDown, AddressOf rct_MouseLeftButtonDown
        Next
        ' Only files with one of these five extensions, in any letter case, become flowers and
        ' consume a position number. Other files are skipped.
        For Each File As FileInfo In rootDir.GetFiles()
            Select Case File.Extension.ToLower()
                Case ".jpg", ".png", ".jpeg", ".gif", ".bmp"
                    Dim spos As String = ModuFuns.GetUini("parm", "Pos" & j, "300,300", IniFile)
                    Dim pos As Point = ModuFuns.Str2Pnt(spos)
                    AddFlower(File.FullName, pos, dirID)
                    dirID += 1
                    j += 1
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Fills the centre wrap panel with a thumbnail for each image in the clicked folder. IDs run
    ''' upward from the folder's base value. A close tile is always appended last; clicking or
    ''' touching it hides svCenter again.
    ''' </summary>
    Private Sub rct_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        Dim tg As clsDirID = DirectCast(sender, Rectangle).Tag
        Dim dirID As Int16 = tg.dirID
        svCenter.Visibility = Windows.Visibility.Visible
        WpCenter.Children.Clear()

        For Each File As FileInfo In tg.dirPath.GetFiles()
            Select Case File.Extension.ToLower()
                Case ".jpg", ".png", ".jpeg", ".gif", ".bmp"
                    Dim ic As UcInkCanvas = New UcInkCanvas
                    ic.ID = dirID
                    ic.EditingMode = SurfaceInkEditingMode.InkAndGesture
                    ic.ImageFn = File.FullName
                    ' MedType is read after ImageFn is set. Video thumbnails are paused and their
                    ' play button hidden, so the grid shows still frames.
                    If ic.MedType = MediaType.Video Then
                        ic.Pause()
                        ic.butPlay.Visibility = Visibility.Hidden
                    End If
                    ic.Width = 160
                    ic.Height = 120
                    ic.Margin = New Thickness(3)
                    WpCenter.Children.Add(ic)
                    AddHandler ic.MouseLeftButtonDown, AddressOf ic_MouseLeftButtonDown
                    AddHandler ic.PreviewTouchDown, AddressOf ic_TouchDown
                    AddHandler ic.TouchLeave, AddressOf ic_TouchLeave
                    dirID += 1
            End Select
        Next

        ' The close tile uses the "imgsClosePan" resource at the same 160x120 size as the
        ' thumbnails, so it fits in line with them.
        Dim img As System.Windows.Controls.Image = New System.Windows.Controls.Image
        img.Cursor = Windows.Input.Cursors.Hand
        img.Width = 160
        img.Height = 120
        img.Stretch = Windows.Media.Stretch.Uniform
        img.Margin = New Thickness(3)
        img.Source = Me.Resources("imgsClosePan")
        WpCenter.Children.Add(img)

        AddHandler img.MouseLeftButtonDown, AddressOf img_MouseLeftButtonDown
        AddHandler img.PreviewTouchDown, AddressOf img_TouchDown

    End Sub

    Private Sub flower_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

    End Sub
    Private Sub img_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        svCenter.Visibility = Windows.Visibility.Hidden
    End Sub
    Private Sub img_TouchDown(ByVal sender As Object, ByVal e As TouchEventArgs)
        svCenter.Visibility = Windows.Visibility.Hidden
    End Sub
#End Region


    ''' <summary>
    ''' Hides the view menu, then looks for a scatter-view piece with the same ID as the dragged
    ''' carousel item. If one is found, it is given the top ZIndex and no new piece is created.
    ''' </summary>
    Private Sub UcCar_CarouseItemDraged(ByVal UccItem As UcCarouseItem) Handles UcCar.CarouseItemDraged
        spMenuShow(False)
        Dim ic As UcInkCanvas = Nothing
        '在scatterview里是否已经有这个视频了
        '是有的话，直接挪到最上面
        For Each item As ScatterViewItem In scatterView.Items
            ' Content is identified by its type name, so only UcInkCanvas pieces take part in the
            ' ID comparison.
            If item.Content.GetType().Name = "UcInkCanvas" Then
                ic = DirectCast(item.Content, UcInkCanvas)
                If ic.ID = UccItem.ID Then
                    item.ZIndex = getTopZindex(scatterView)
                    Exit Sub
                End If
            End If
        Next

        ShowCarouseItemToScatterview(UccItem)
    End Sub
    ''' <summary>
    ''' Records the item as current in cuIdx and wraps a new UcInkCanvas in a ScatterViewItem sized
    ''' from the image's aspect ratio. A portrait 400x800 image becomes 90x180, and a landscape
    ''' 800x400 image becomes 200x100.
    ''' </summary>
    Private Sub ShowCarouseItemToScatterview(ByVal UccItem As UcCarouseItem)
        cuIdx = UccItem.ID
        Dim scitem = New ScatterViewItem()
        Dim ic As UcInkCanvas = Nothing

        If UccItem.MedType = MediaType.Music Then

        Else
            ic = New UcInkCanvas
            ic.ID = UccItem.ID
            ic.ImageFn = UccItem.ImgFn
            ic.MedType = UccItem.MedType
            ' For the "$xps$.png" name, the picture comes from the carousel item's image source
            ' rather than from a file.
            If ic.ImageFn = "$xps$.png" Then ic.ImgSrc = UccItem.Imgsource

            scitem.Content = ic
            If ic.ImgH > ic.ImgW Then
                scitem.Height = 180
                scitem.Width = ic.ImgW / ic.ImgH * 180
            Else
                scitem.Width = 200
                scitem.Height = ic.ImgH / ic.ImgW * 200
            End If
        End If
        AddHandler scitem.ContainerManipulationCompleted, AddressOf Svi_ContainerManipulationCompleted
        AddHandler scitem.MouseWheel, AddressOf svi_MouseWheel
        AddHandler scitem.MouseDoubleClick, AddressOf svi_MouseDoubleClick

        Dim pos As Point = New Point(WW, HH / 2)
        Dim tr As GeneralTransform = UccItem.TransformToAncestor(RootLayout)
        ' The piece's starting point is the carousel item's top-left corner mapped into RootLayout
        ' coordinates, so it appears where the drag began.
        pos = tr.Transform(New Point(0, 0))

        ' Pictures, videos and Audio reach AddPiece. For Music, ic stays Nothing and nothing is
        ' shown.
        Select Case UccItem.MedType
            Case MediaType.Video, MediaType.Image
                AddPiece(scitem, pos)
                ' The play button is hidden for still and video pieces after they are added.
                ic.butPlay.Visibility = Windows.Visibility.Hidden

            ' An audio piece hides its image, shows the play button, starts playing at once, and
            ' gets a transparent background before being added.
            Case MediaType.Audio
                ic.img1.Visibility = Windows.Visibility.Hidden
                ic.butPlay.Visibility = Windows.Visibility.Visible
                ic.Play()
                scitem.Background = Brushes.Transparent
                AddPiece(scitem, pos)
            Case MediaType.Music
        End Select
    End Sub

    Private Sub UcCar_CarouseItemSelected(ByVal UccItem As UcCarouseItem) Handles UcCar.CarouseItemSelected

    End Sub


#Region "views"

#Region "切换视频视角图标显示"
    ''' <summary>
    ''' Toggles the view-type menu by its current visibility.
    ''' </summary>
    Private Sub ImgViewType_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ImgViewType.MouseDown
        If spMenu.Visibility = Windows.Visibility.Visible Then
            spMenuShow(False)
        Else
            spMenuShow(True)
        End If
    End Sub
    ''' <summary>
    ''' Shows or hides the menu and swaps the toggle icon between the "imgsType" and "imgsGreenup"
    ''' resources.
    ''' </summary>
    Private Sub spMenuShow(ByVal bolShow As Boolean)
        If bolShow Then
            spMenu.Visibility = Windows.Visibility.Visible
            ImgViewType.Source = Me.Resources("imgsType")
        Else
            spMenu.Visibility = Windows.Visibility.Hidden
            ImgViewType.Source = Me.Resources("imgsGreenup")
        End If
    End Sub
#End Region

#Region "视角切换按钮"
    ''' <summary>
    ''' Every view button follows the same pattern: hide the clicked button, close the menu, build
    ''' the layout, and save the mode to the ini file. The three wheel views reload the carousel
    ''' list before setting the wheel position.
    ''' </summary>
    Private Sub tbView1_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbView1.Click
        HideView(sender)
        spMenuShow(False)
        UcCar.LoadImageList()
        SetWheelView(ModuMain.ViewTypeMode.WheelLeft)
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.WheelLeft, ModuMain.IniFile)
    End Sub
    Private Sub tbView2_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbView2.Click
        HideView(sender)
        spMenuShow(False)
        SetAlbumnMode()
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.Albumn, ModuMain.IniFile)
    End Sub
    Private Sub tbView3_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbView3.Click
        HideView(sender)
        UcCar.LoadImageList()
        SetWheelView(ModuMain.ViewTypeMode.WheelRight)

        spMenuShow(False)
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.WheelRight, ModuMain.IniFile)
    End Sub
    Private Sub tbView4_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbView4.Click
        HideView(sender)
        UcCar.LoadImageList()
        SetWheelView(ModuMain.ViewTypeMode.WheelBottom)

        spMenuShow(False)
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.WheelBottom, ModuMain.IniFile)
    End Sub
    Private Sub tbView5_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbView5.Click
        HideView(sender)
        SetCDMode()
        spMenuShow(False)
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.CD, ModuMain.IniFile)
    End Sub
    Private Sub tbView6_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbView6.Click
        spMenuShow(False)
        HideView(sender)
        LoadImagesAsBook("")
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.BookView, ModuMain.IniFile)
    End Sub

    Private Sub tbClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbClose.Click
        App.Current.Shutdown()
    End Sub
    ''' <summary>
    ''' Shows all view buttons, then hides only the one that was clicked, so the active mode is not
    ''' offered again. The edit-link button is visible only when the link view is the one chosen.
    ''' </summary>
    Private Sub HideView(ByVal Tbut As TButton)
        tbView1.Visibility = Windows.Visibility.Visible
        tbView2.Visibility = Windows.Visibility.Visible
        tbView3.Visibility = Windows.Visibility.Visible
        tbView4.Visibility = Windows.Visibility.Visible
        tbView5.Visibility = Windows.Visibility.Visible
        tbView6.Visibility = Windows.Visibility.Visible
        tbbackLink.Visibility = Windows.Visibility.Visible
        Tbut.Visibility = Windows.Visibility.Hidden

        If Tbut.Equals(tbbackLink) Then
            tbEditLink.Visibility = Windows.Visibility.Visible
        Else
            tbEditLink.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
#End Region

#Region "弹出链接 "
    Private Sub tbbackLink_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbbackLink.Click
        HideView(sender)
        SetBackLink()
        spMenuShow(False)
        ModuFuns.SaveUini("parm", "styleMode", ModuMain.ViewTypeMode.BackLink, ModuMain.IniFile)
    End Sub
    ''' <summary>
    ''' Toggles link-point editing. Entering edit mode adds the ten draggable markers and relabels
    ''' the button. Leaving it clears CanPos and calls SetBackLink, so the layout is rebuilt from
    ''' the positions just saved.
    ''' </summary>
    Private Sub tbEditLink_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbEditLink.Click
        spMenuShow(False)
        scatterView.Background = Nothing
        If bolLinkEditing = False Then
            LoadPosElli()
            bolLinkEditing = True

            tbEditLink.Text = "结束链点编辑"
        Else
            tbEditLink.Text = "编辑链接点"
            bolLinkEditing = False
            CanPos.Children.Clear()
            SetBackLink()
        End If

    End Sub
#End Region

#End Region

#Region "小篮子展示"
    ''' <summary>
    ''' Raises an existing piece with the same ID instead of duplicating it. Otherwise p is
    ''' converted to window coordinates and stored as the piece's oldPos before it is shown.
    ''' </summary>
    Private Sub RingBin_ItemClicked(ic As UcInkCanvas, p As Point) Handles RingBin.ItemClicked
        '在scatterview里是否已经有这个视频了
        '是有的话，直接挪到最上面
        For Each item As ScatterViewItem In scatterView.Items
            If item.Content.GetType().Name = "UcInkCanvas" Then
                Dim ic1 As UcInkCanvas = DirectCast(item.Content, UcInkCanvas)
                If ic1.ID = ic.ID Then
                    item.ZIndex = getTopZindex(scatterView)
                    Exit Sub
                End If
            End If
        Next
        ' When the bin sits on the right, p is shifted by the screen width minus the bin's width.
        ' For example, with ScrW 1920, a bin width of 300 and p.X 50, X becomes 1670.
        If Not bolRubishLeft Then
            p = New Point(ModuMain.ScrW - RingBin.Width + p.X, p.Y)
        End If
        ic.oldPos = p
        showTheImage_List(ic, p)
    End Sub
#End Region

#Region "显示控制"
    ''' <summary>
    ''' Flips bolViewShow and applies Collapsed or Visible to the panel that belongs to the current
    ''' StyleMod. Modes not listed here only swap the icon.
    ''' </summary>
    Private Sub imgView_MouseLeftButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles imgView.MouseLeftButtonDown
        Dim vis As Visibility
        If bolViewShow Then
            bolViewShow = False
            vis = Visibility.Collapsed
            imgView.Source = Me.Resources("imgsView1")
        Else
            bolViewShow = True
            vis = Visibility.Visible
            imgView.Source = Me.Resources("imgsView")
        End If
        Select Case StyleMod
            Case ModuMain.ViewTypeMode.CD
                Svi1.Visibility = vis
            Case ModuMain.ViewTypeMode.Albumn
                svCenter.Visibility = vis
            Case ModuMain.ViewTypeMode.WheelCenter
                SSV.Visibility = vis
            Case ModuMain.ViewTypeMode.WheelLeft, ModuMain.ViewTypeMode.WheelRight, ModuMain.ViewTypeMode.WheelBottom
                UcCar.Visibility = vis
        End Select
    End Sub
    ''' <summary>
    ''' Walks the scatter view from the last index down to 1, so removals do not shift the items
    ''' still to be visited, and the item at index 0 is kept. Each removed piece has its playback
    ''' stopped and its content detached. The ring bin and the background strokes are then cleared.
    ''' </summary>
    Private Sub imgClear_MouseLeftButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles imgClear.MouseLeftButtonDown
        Dim i As Int16 = scatterView.Items.Count - 1
        While i >= 1
            Dim si As ScatterViewItem = scatterView.Items(i)
            Dim ic As UcInkCanvas = si.Content
            ic.StopPlay()
            ic = Nothing
            si.Content = Nothing
            scatterView.Items.Remove(si)
            i = i - 1
        End While
        RingBin.clear()
        backInkCan0.Strokes.Clear()
        GC.Collect()
    End Sub
    Private Sub backInkCan0_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles backInkCan0.MouseLeftButtonDown
        spMenuShow(False)
    End Sub
    ''' <summary>
    ''' Toggles the ring bin and swaps the trash icon to match its state.
    ''' </summary>
    Private Sub imgTrash_MouseLeftButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles imgTrash.MouseLeftButtonDown
        If RingBin.Visibility <> Windows.Visibility.Visible Then
            RingBin.Visibility = Windows.Visibility.Visible
            imgTrash.Source = Me.Resources("imgsTrash1")
        Else
            RingBin.Visibility = Windows.Visibility.Hidden
            imgTrash.Source = Me.Resources("imgsTrash")
        End If

    End Sub
#End Region


#Region "单独读入文件加载"
    '单独文件加载
    Private Sub tbLoadImg_Click(sender As Object, e As RoutedEventArgs) Handles tbLoadImg.Click
        loadImgs()
    End Sub

#End Region
    '弹出注册
    Private Sub tbReg_Click(sender As Object, e As RoutedEventArgs) Handles tbReg.Click
        ' The registration window opens modally, so this window waits until it closes.
        Dim reg As New WinReg
        reg.ShowDialog()
    End Sub

    'BOOKVIEW 相关----------------------------------


    Private Function TileCounts() As Int16

        ' The number of pages equals the number of loaded images, which is the upper bound for
        ' cuIdx in butNext_Click.
        TileCounts = images.Count
    End Function


    ''' <summary>
    ''' Steps cuIdx back, keeping it at 1 or above; a press at index 1 changes nothing. Each
    ''' UcInkCanvas visited is given an oldPos at the screen edge for the current wheel mode. The
    ''' piece for the page just left, ID cuIdx+1, is removed, and then FindAndShowTile runs. For
    ''' example, going from 3 to 2 removes ID 3.
    ''' </summary>
    Private Sub butPrev_Click(ByVal sender As Object) Handles butPrev.Click
        cuIdx = cuIdx - 1
        If cuIdx = 0 Then
            cuIdx = 1
            Exit Sub
        End If

        For Each item As ScatterViewItem In scatterView.Items
            Dim o As FrameworkElement = item.Content
            If o.GetType().Name = "UcInkCanvas" Then
                Select Case StyleMod
                    Case ModuMain.ViewTypeMode.WheelBottom
                        Dim a = DirectCast(o, UcInkCanvas)
                        a.oldPos = New Point(ScrW / 2, ScrH)
                    Case ModuMain.ViewTypeMode.WheelLeft
                        Dim a = DirectCast(o, UcInkCanvas)
                        a.oldPos = New Point(0, ScrH / 2)
                    Case ModuMain.ViewTypeMode.WheelRight
                        Dim a = DirectCast(o, UcInkCanvas)
                        a.oldPos = New Point(ScrW, ScrH / 2)
                End Select
                ' The loop stops at the first match, so oldPos is updated only on pieces visited
                ' up to that point.
                If DirectCast(o, UcInkCanvas).ID = cuIdx + 1 Then
                    RemoveAllPiece(item)
                    Exit For
                End If
            End If
        Next
        FindAndShowTile()
    End Sub

    ''' <summary>
    ''' Steps cuIdx forward, keeping it at TileCounts or below. It then sets oldPos the same way as
    ''' butPrev_Click, removes the piece whose ID is cuIdx-1, and shows the new tile. For example,
    ''' going from 2 to 3 removes ID 2.
    ''' </summary>
    Private Sub butNext_Click(ByVal sender As Object) Handles butNext.Click
        cuIdx = cuIdx + 1
        If cuIdx > TileCounts() Then
            cuIdx = TileCounts()
            Exit Sub
        End If
        For Each item As ScatterViewItem In scatterView.Items
            Dim o As FrameworkElement = item.Content
            If o.GetType().Name = "UcInkCanvas" Then
                Select Case StyleMod
                    Case ModuMain.ViewTypeMode.WheelBottom
                        Dim a = DirectCast(o, UcInkCanvas)
                        a.oldPos = New Point(ScrW / 2, ScrH)
                    Case ModuMain.ViewTypeMode.WheelLeft
                        Dim a = DirectCast(o, UcInkCanvas)
                        a.oldPos = New Point(0, ScrH / 2)
                    Case ModuMain.ViewTypeMode.WheelRight
                        Dim a = DirectCast(o, UcInkCanvas)
                        a.oldPos = New Point(ScrW, ScrH / 2)
                End Select
                If DirectCast(o, UcInkCanvas).ID = cuIdx - 1 Then
                    RemoveAllPiece(item)
                    Exit For
                End If
            End If
        Next
        FindAndShowTile()
    End Sub

End Class


End Namespace
