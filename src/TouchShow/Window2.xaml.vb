' Switches the window between display modes and loads media from the resource folder into the
' shared images list. LoadInitFolder appends ImageInfo entries numbered from 1. The mode setters
' then read that list: SetAlbumnMode turns each entry into a 160x120 thumbnail in WpCenter, and
' LoadImagesAsBook turns each one into a full-window page in the SPB strip. In book mode,
' Svi_TouchDown, svi_SizeChanged and Svi_TouchLeave share tp0, bolDown and bolChanged. Together
' they turn a horizontal swipe into sliding SPB by one page width WW, updating tbNum and cuIdx and
' switching which video plays.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Input
Imports Microsoft.Surface.Presentation
Imports Microsoft.Surface.Presentation.Controls
Imports System.Windows.Ink
Imports System.Collections.ObjectModel
Imports System.Windows.Threading
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Media.Imaging
Imports System.Windows.Xps.Packaging
Imports PDFLibNet
Namespace TouchShow
Partial Public Class Window2
    Inherits SurfaceWindow

#Region "缩略图相关函数"

    ''' <summary>
    ''' Puts the window into album mode. It forces hand editing, hides the book, carousel and list
    ''' views, shows svCenter and rebuilds its WpCenter grid from images, so the grid matches the
    ''' current list each time it is called.
    ''' </summary>
    Private Sub SetAlbumnMode()

        ucTools.PenState = "hand"
        SetEditMode(ModuMain.myEditMode.Hand)
        tbNum.Visibility = Visibility.Collapsed
        scatterView.Background = Nothing
        SSV.Visibility = Visibility.Collapsed
        Svi1.Visibility = Visibility.Collapsed
        UcCar.Visibility = Visibility.Collapsed
        SpList.Visibility = Visibility.Collapsed
        svCenter.Visibility = Visibility.Visible
        CanPos.Visibility = Visibility.Collapsed
        RingBin.Visibility = Visibility.Collapsed
        can2.Visibility = Visibility.Collapsed
        StyleMod = ModuMain.ViewTypeMode.Alubmn
        SSV.Visibility = Visibility.Collapsed

        ucTools.HorizontalAlignment = Windows.HorizontalAlignment.Right
        ucTools.VerticalAlignment = Windows.VerticalAlignment.Bottom
        ucTools.Loc = "rightbottom"
        SetMenuLoc("righttop")
        imgView.HorizontalAlignment = HorizontalAlignment.Left
        imgView.VerticalAlignment = VerticalAlignment.Bottom
        SetElliRubish("left")
        CanPos.Visibility = Visibility.Collapsed

        ' Clearing first keeps repeated calls from stacking duplicate thumbnails.
        WpCenter.Children.Clear()
        For Each ii In images
            Dim ic As UcInkCanvas = New UcInkCanvas
            ic.ID = ii.ID
            ic.EditingMode = SurfaceInkEditingMode.None
            ic.ImageFn = ii.Pafn
            ' The "$xps$.png" name marks a page rendered in memory from an XPS document, which has
            ' no file behind it, so its bitmap is passed directly as ImgSrc.
            If ii.Pafn = "$xps$.png" Then
                ic.ImgSrc = ii.Bitmap
            End If
            ' A thumbnail should not play, so a video is paused and its play button hidden.
            If ic.MedType = ModuMain.MediaType.Video Then
                ic.Pause()
                ic.butPlay.Visibility = Visibility.Collapsed
            End If
            ic.Width = 160
            ic.Height = 120
            ic.Margin = New Thickness(3)
            WpCenter.Children.Add(ic)
            ' Mouse and touch handlers are both attached so a thumbnail reacts to either kind of
            ' input.
            AddHandler ic.MouseLeftButtonDown, AddressOf ic_MouseLeftButtonDown
            AddHandler ic.PreviewTouchDown, AddressOf ic_TouchDown
            AddHandler ic.TouchLeave, AddressOf ic_TouchLeave
        Next
        '设置悬浮区域内的按钮
        SetElliRubish("left")

    End Sub
    ''' <summary>
    ''' Back-link mode uses the same hand mode and tool layout as album mode, but it hides svCenter
    ''' and shows CanPos, which LoadFlowers fills instead of the images list.
    ''' </summary>
    Private Sub SetBackLink()
        ucTools.PenState = "hand"
        SetEditMode(ModuMain.myEditMode.Hand)
        tbNum.Visibility = Visibility.Collapsed
        svCenter.Visibility = Visibility.Collapsed
        SSV.Visibility = Visibility.Collapsed
        Svi1.Visibility = Visibility.Collapsed
        UcCar.Visibility = Visibility.Collapsed

        CanPos.Visibility = Visibility.Collapsed
        scatterView.Background = Nothing
        can2.Visibility = Visibility.Collapsed
        StyleMod = ModuMain.ViewTypeMode.BackLink
        SSV.Visibility = Visibility.Collapsed
        Svi1.Visibility = Visibility.Collapsed
        ucTools.HorizontalAlignment = Windows.HorizontalAlignment.Right
        ucTools.VerticalAlignment = Windows.VerticalAlignment.Bottom
        ucTools.Loc = "rightbottom"
        SetMenuLoc("righttop")
        imgView.HorizontalAlignment = HorizontalAlignment.Left
        imgView.VerticalAlignment = VerticalAlignment.Bottom
        SetElliRubish("left")

        CanPos.Visibility = Visibility.Visible
        '获取磁盘的文件夹下的图片或视频或flash动画
        Call LoadFlowers()

    End Sub


#End Region

#Region "缩略图鼠标事件"
    ''' <summary>
    ''' Scans appPath/资源文件 and creates it first if absent, so the scan never fails on a missing
    ''' folder. It appends one ImageInfo per displayable page to images, with IDs in sorted
    ''' file-name order.
    ''' </summary>
    Private Sub LoadInitFolder()
        Dim pth As String = ModuMain.appPath & "/资源文件"
        If My.Computer.FileSystem.DirectoryExists(pth) = False Then
            My.Computer.FileSystem.CreateDirectory(pth)
        End If

        Dim fp As DirectoryInfo = New DirectoryInfo(pth)

        Try
            Dim imgNames As List(Of String) = New List(Of String) '存放带数字的文件名
            Dim imgFiles As Dictionary(Of String, FileInfo) = New Dictionary(Of String, FileInfo)

            ' Matched names go into a list for sorting and into a name-keyed dictionary to get the
            ' FileInfo back; names in one folder are unique, so the dictionary Add cannot collide.
            For Each fi As FileInfo In fp.GetFiles
                Select Case fi.Extension.ToLower
                    Case ".png", ".jpg", ".bmp", ".jpeg", ".gif"
                        imgNames.Add(fi.Name)
                        imgFiles.Add(fi.Name, fi)

                End Select

            Next

            ' Sorting the names fixes the display order; nextID then gives 1-based IDs only to the
            ' items actually added.
            imgNames.Sort()
            Dim nextID As Int16 = 1

            For Each st As String In imgNames
                Dim fi As FileInfo = imgFiles(st)
                Dim fns As String = fi.FullName.ToLower
                ' A file can vanish between the directory scan and this check; such entries are
                ' skipped without using up an ID.
                If My.Computer.FileSystem.FileExists(fns) = False Then
                    Continue For '文件不存在
                End If
                ' The extension is taken after the last dot of the lower-cased full path, so
                ' "a.b.PNG" gives "png".
                Dim ex As String = fns.Substring(fns.LastIndexOf(".") + 1).ToLower


                Select Case ex

                    Case "jpeg", "bmp", "png", "jpg", "gif" '图片
                        ' Images that IsVideoSnapImage reports as video snapshots are left out and
                        ' take no ID.
                        If ModuMain.IsVideoSnapImage(fns) = False Then

                            images.Add(New ImageInfo(fns, nextID))
                            nextID += 1
                        End If

                    Case "wmv", "avi", "asf", "mp4", "mpg", "mpeg", "dat" '视频
                        images.Add(New ImageInfo(fns, nextID))
                        nextID += 1

                    Case "mp3", "wma", "mid", "wav" '音频

                    Case "xps" '图片
                        ' Each XPS page is rasterized at 96 DPI at its own page size into a
                        ' RenderTargetBitmap kept in memory. The entry gets the "$xps$.png" marker
                        ' name so the display code uses Bitmap rather than a file.
                        Dim doc As XpsDocument = New XpsDocument(fns, IO.FileAccess.Read)
                        Dim docSeq As FixedDocumentSequence = doc.GetFixedDocumentSequence
                        Dim docPages As DocumentPaginator = docSeq.DocumentPaginator
                        Dim PageHeight, PageWidth As Double
                        For i As Int32 = 0 To docPages.PageCount - 1
                            ' Registed_OK is checked with the current count before each page. A
                            ' False result leaves the whole method at once, so no later pages or
                            ' files are loaded.
                            If Registed_OK(images.Count) = False Then
                                Return
                            End If
                            Dim dpag As DocumentPage = docPages.GetPage(i)
                            PageWidth = dpag.Size.Width
                            PageHeight = dpag.Size.Height
                            Dim rtb As RenderTargetBitmap = New RenderTargetBitmap(PageWidth, PageHeight, 96, 96, System.Windows.Media.PixelFormats.Pbgra32) 'Pbgra32中的P表示Pre-multiplied每个通道的颜色值需乘以alpha ,不然图片看着感觉色彩有问题---
                            rtb.Render(dpag.Visual)
                            Dim pngEnc As PngBitmapEncoder = New PngBitmapEncoder '使用PngBitmapEncoder时候color profiles is tagged for image…" 的错误是 - RenderTargetBitmap
                            pngEnc.Frames.Add(BitmapFrame.Create(rtb))
                            Dim page As ImageInfo = New ImageInfo("$xps$.png", nextID)
                            page.Bitmap = rtb
                            images.Add(page)
                            nextID += 1
                        Next

                        doc.Close()

                    Case "ppt", "pptx"
                        ' CutPPtToJpg returns picture file paths, which are added in list order
                        ' like ordinary images.
                        Dim picList As List(Of String) = ModuPPT.CutPPtToJpg(fns)
                        For i As Int32 = 0 To picList.Count - 1
                            Dim picFn As String = picList(i)
                            Dim bmpImage = New BitmapImage(New Uri(picFn, UriKind.RelativeOrAbsolute))
                            Dim page As ImageInfo = New ImageInfo(picFn, nextID)

                            images.Add(page)
                            nextID += 1
                        Next


                    Case "pdf"

                        ' Page files are gathered first and added to images only after every page
                        ' has been exported. If a failure happens partway, none of this PDF's
                        ' pages are added, while temp files already written stay on disk.
                        Dim jpgFns As List(Of String) = New List(Of String)

                        Try
                            Dim pdf As PDFWrapper = New PDFWrapper
                            pdf.LoadPDF(fns)
                            Dim pc As Int16 = pdf.PageCount
                            If ModuMain.RegNo = "" Then

                            End If

                            ' Pages count from 1. Each one goes to a new GUID-named JPEG in the
                            ' temp folder so runs never collide, and a busy exporter gets a single
                            ' 50 ms wait before the name is recorded.
                            For i As Int16 = 1 To pc
                                Dim fn0 As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Guid.NewGuid.ToString.Replace("-", "") & ".jpg"
                                pdf.ExportJpg(fn0, i, i, 150, 90)
                                If pdf.IsJpgBusy Then
                                    Thread.Sleep(50)
                                End If

                                jpgFns.Add(fn0)
                            Next
                            pdf.Dispose()

                            GC.Collect()

                            For Each jpgFn As String In jpgFns
                                Dim page As ImageInfo = New ImageInfo(jpgFn, nextID)

                                images.Add(page)
                                nextID += 1
                            Next

                        Catch ex2 As Exception

                            ' A PDF error is only reported; the outer loop goes on with the next
                            ' file.
                            MessageBox.Show("PDF:" & ex2.ToString)
                        End Try
                        Me.Cursor = Cursors.Arrow

                    Case Else

                        '其他文件不识别

                End Select

            Next

            ' Releasing the name list and dictionary and then collecting frees scan data and
            ' rendered intermediates before display.
            imgNames.Clear()
            imgNames = Nothing
            imgFiles.Clear()
            imgFiles = Nothing
            GC.Collect()

        Catch ex As Exception
            ' An error outside the PDF branch ends the whole scan, but entries already appended to
            ' images are kept.
            MessageBox.Show(ex.ToString, "打开文件出错")
        End Try

    End Sub

#End Region


#Region "自由画布模式"


    ''' <summary>
    ''' Uses images\back.jpg under the application folder as backInkCan0's background when that file
    ''' exists, and leaves the background unchanged otherwise. Pressure is ignored either way, so
    ''' strokes keep a uniform width.
    ''' </summary>
    Private Sub LoadBackImage()
        Dim p1 As String
        p1 = My.Application.Info.DirectoryPath

        Dim fns As String = p1 & "\images\back.jpg"
        If My.Computer.FileSystem.FileExists(fns) Then
            Dim ib As ImageBrush = New ImageBrush
            ib.ImageSource = New BitmapImage(New Uri(fns))
            backInkCan0.Background = ib
        End If
        backInkCan0.DefaultDrawingAttributes.IgnorePressure = True
    End Sub

#End Region
    ''' <summary>
    ''' Builds book mode from images. Each entry becomes its own WW by HH ScatterView holding one
    ''' fixed, non-rotating ScatterViewItem, and these are added to SPB in list order.
    ''' </summary>
    Private Sub LoadImagesAsBook(ByVal pth As String)

        ucTools.PenState = "hand"
        SetEditMode(ModuMain.myEditMode.Hand)
        tbNum.Visibility = Visibility.Visible
        RingBin.Visibility = Visibility.Collapsed
        imgTrash.Source = Me.Resources("imgsTrash")
        UcCar.Visibility = Visibility.Collapsed
        SSV.Visibility = Visibility.Collapsed
        svCenter.Visibility = Visibility.Collapsed
        Svi1.Visibility = Visibility.Collapsed
        can2.Visibility = Visibility.Visible
        ' Rebuilding from scratch keeps each page's SPB index equal to its Tag minus 1, which
        ' Svi_TouchLeave relies on to find neighbouring pages.
        SPB.Children.Clear()
        Dim ix As Int16 = 1
        For Each ii As ImageInfo In images
            Dim ic As UcInkCanvas = New UcInkCanvas
            ic.ID = ii.ID
            ic.EditingMode = SurfaceInkEditingMode.None
            ic.ImageFn = ii.Pafn
            If ii.Pafn = "$xps$.png" Then
                ic.ImgSrc = ii.Bitmap
            End If
            ic.img1.Stretch = Stretch.Uniform
            '如果是视频则暂停
            If ic.MedType = ModuMain.MediaType.Video Then
                ic.Pause()
                ic.butPlay.Visibility = Visibility.Collapsed
            End If

            Dim sv As ScatterViewItem = New ScatterViewItem

            sv.Background = System.Windows.Media.Brushes.Transparent
            sv.Center = New Point(WW / 2, HH / 2)
            sv.Content = ic
            ' Tag holds the 1-based page number; the swipe code compares it with the page count
            ' and uses it to index the next and previous pages.
            sv.Tag = ix
            ic.SviParent = sv
            If ic.MedType = ModuMain.MediaType.Video Then
                '必须刷新一下才能得到视频的宽高
                For i As Int16 = 1 To 2
                    Thread.Sleep(20)
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If

            sv.Width = WW
            sv.Height = HH
            '缩放

            If sv.Width > WW Then
                sv.Width = WW
                sv.Height = ic.ImgH / ic.ImgW * WW
            ElseIf sv.Height > HH Then
                sv.Height = HH
                sv.Width = ic.ImgW / ic.ImgH * HH

            End If

            ' tmpW and tmpH record the size the page starts with.
            ic.tmpW = sv.Width
            ic.tmpH = sv.Height

            sv.Orientation = 0 '无论图片是何方向,保持图片正放,不可旋转
            sv.CanRotate = False
            sv.CanMove = False
            ic.EditingMode = SurfaceInkEditingMode.None
            AddHandler sv.MouseWheel, AddressOf svi_MouseWheel
            AddHandler sv.PreviewTouchDown, AddressOf Svi_TouchDown
            AddHandler sv.TouchLeave, AddressOf Svi_TouchLeave '手脱离屏幕
            AddHandler sv.SizeChanged, AddressOf svi_SizeChanged
            AddHandler sv.PreviewMouseLeftButtonDown, AddressOf svi_MouseLeftButtonDown
            ' A separate ScatterView per page lets each page keep its own centre and size while
            ' SPB is slid as one strip.
            Dim sl As ScatterView = New ScatterView
            sl.AllowDrop = False
            With sl
                .Items.Add(sv)
                .Width = WW
                .Height = HH

            End With
            SPB.Children.Add(sl)

            ix += 1
        Next
        ' The counter starts at page 1 of the number of pages built.
        tbNum.Text = "1/" & SPB.Children.Count

    End Sub

    Private Sub svi_SizeChanged(
        ByVal sender As System.Object,
        ByVal e As System.Windows.SizeChangedEventArgs)
        ' Items can neither move nor rotate, so a size change during a touch only comes from a
        ' pinch, and it cancels the swipe at touch leave.
        bolChanged = True

    End Sub


#Region "ScatterView事件"
    ''' <summary>
    ''' Records where the touch started, relative to RootLayout, as the reference point for
    ''' measuring the swipe distance in Svi_TouchLeave.
    ''' </summary>
    Private Sub Svi_TouchDown(ByVal sender As Object, ByVal e As System.Windows.Input.TouchEventArgs)
        tp0 = e.GetTouchPoint(RootLayout)
        bolDown = True
        ' The initial layout also changes the size; only changes from now on count.
        bolChanged = False
    End Sub
    ''' <summary>
    ''' Decides when the finger lifts whether the touch was a page swipe. Horizontal travel of more
    ''' than 5 units from tp0 slides SPB by one page width, while a shorter touch only resets the
    ''' page size.
    ''' </summary>
    Private Sub Svi_TouchLeave(ByVal sender As Object, ByVal e As System.Windows.Input.TouchEventArgs)
        '拖动并脱离屏幕
        If bolChanged Then
            bolDown = False
            bolChanged = False
            Return
        End If
        ' In pen or erase mode the touch is meant for ink, so no paging happens.
        If cuEditMode = ModuMain.myEditMode.EraseStroke Or cuEditMode = ModuMain.myEditMode.Pen Then
            Return
        End If

        Dim sv As ScatterViewItem = sender
        Dim uc As UcInkCanvas = sv.Content
        If bolDown Then
            Dim tp As TouchPoint = e.GetTouchPoint(RootLayout)

            ' A finger moving left means next page. Example with 5 pages, on page 2: Tag 2 < 5 and
            ' idx 1, so SPB animates from -WW to -2*WW over 0.25, tbNum shows 3/5, and
            ' SPB.Children(2) is the third page because Tag is 1-based.
            If tp.Position.X - tp0.Position.X < -5 Then
                '向左边移动
                If sv.Tag < SPB.Children.Count Then
                    Dim idx As Int16 = SPB.Children.IndexOf(sv.Parent)

                    Dim tw As Double = -idx * WW
                    AnimateObjDB(SPB, "(Canvas.Left)", tw, tw - WW, 0.25, False, False)
                    tbNum.Text = (sv.Tag + 1) & "/" & SPB.Children.Count
                    cuIdx = sv.Tag + 1
                    Dim sl As ScatterView = SPB.Children(sv.Tag)
                    Dim sv1 As ScatterViewItem = CType(sl.Items.Item(0), ScatterViewItem)
                    '启动下一个媒体
                    Dim cvs As UcInkCanvas = CType(sv1.Content, UcInkCanvas)
                    If cvs.MedType = ModuMain.MediaType.Video Then
                        cvs.Play()
                    End If
                    ' The page being left is stopped after the new one starts, so only the visible
                    ' page plays.
                    uc.StopPlay()
                End If
            ElseIf tp.Position.X - tp0.Position.X > 5 Then '向右边移动
                ' A finger moving right means previous page, and SPB.Children(Tag - 2) is that
                ' page; for example, Tag 3 gives index 1, the second page. On page 1 there is no
                ' previous page, so SPB springs back to Left 0 over 0.15.
                If sv.Tag > 1 Then
                    Dim idx As Int16 = SPB.Children.IndexOf(sv.Parent)
                    Dim tw As Double = -idx * WW
                    AnimateObjDB(SPB, "(Canvas.Left)", tw, tw + WW, 0.25, False, False)
                    tbNum.Text = (sv.Tag - 1) & "/" & SPB.Children.Count
                    cuIdx = sv.Tag - 1
                    Dim sl As ScatterView = SPB.Children.Item(sv.Tag - 2)
                    Dim sv1 As ScatterViewItem = CType(sl.Items.Item(0), ScatterViewItem)
                    '启动下一个媒体
                    Dim cvs As UcInkCanvas = CType(sv1.Content, UcInkCanvas)
                    If cvs.MedType = ModuMain.MediaType.Video Then
                        cvs.Play()
                    End If
                    '停止前一个媒体
                    uc.StopPlay()
                ElseIf sv.Tag = 1 Then
                    '自动跳回到第一张
                    AnimateObjDB(SPB, "(Canvas.Left)", SPB.GetValue(Canvas.LeftProperty), 0, 0.15, False, False)
                End If
            End If
            ' After a tap or swipe the item is set back to the full page size.
            sv.Width = WW
            sv.Height = HH
            '缩放
            If sv.Width > WW Then
                sv.Width = WW
                sv.Height = uc.ImgH / uc.ImgW * WW
            ElseIf sv.Height > HH Then
                sv.Height = HH
                sv.Width = uc.ImgW / uc.ImgH * HH
            End If
            ' Clearing bolDown means a further touch leave without a new touch down changes
            ' nothing.
            bolDown = False
        End If

    End Sub


#End Region


End Class
End Namespace
