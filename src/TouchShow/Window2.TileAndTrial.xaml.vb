' Shows the item whose ID equals cuIdx, finding it according to the current view style, and runs a
' trial-use counter check. In scatter mode a new UcInkCanvas is built from the matching ImageInfo
' and shown at Svi1.Center. Carousel, list, split and wheel modes pass the matching carousel item
' to ShowCarouseItemToScatterview. Center mode reuses the existing canvas in WpCenter and shows it
' at its on-screen position. checkTimes decrements a stored counter and ends the application when
' the trial is over, unless registration sets RegNo.
Imports System.Windows.Threading
Imports Microsoft.Surface
Imports Microsoft.Surface.Core
Imports Microsoft.Surface.Presentation
Imports Microsoft.Surface.Presentation.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Threading
Imports System.Windows.Media.Animation
Imports System.Security.Cryptography
Imports System.Windows.Threading.DispatcherPriority
Imports System.Windows.Threading.DispatcherOperationStatus
Imports System.Windows.Controls.Primitives
Imports System.Data.OleDb
Imports PDFLibNet
Imports System.Windows.Markup

Namespace TouchShow
Partial Public Class Window2
    Inherits Microsoft.Surface.Presentation.Controls.SurfaceWindow

#Region "播放指定图片"
    Private Sub FindAndShowTile()


        ' pp starts at the window centre but only the center-mode branch passes it on; scatter
        ' mode uses Svi1.Center instead.
        Dim pp As New Point(Me.WW / 2, Me.HH / 2)
        Select Case StyleMod
            Case ModuMain.ViewTypeMode.Scatterview '自由模式
                For Each item As ImageInfo In images
                    If item.ID = cuIdx Then
                        pp = New Point(ModuMain.ScrW / 2, ModuMain.ScrH / 2)
                        Dim myIc As New UcInkCanvas
                        myIc.ID = item.ID
                        AddHandler myIc.VideoOpend, AddressOf ic1_VideoOpend
                        myIc.ImageFn = item.Pafn
                        ' Items named "$xps$.png" take their picture from the in-memory Bitmap
                        ' rather than from a file path.
                        If myIc.ImageFn = "$xps$.png" Then
                            myIc.ImgSrc = item.Bitmap
                        End If
                        If myIc.MedType = ModuMain.MediaType.Video Then '播放小窗口视频，自启动/自暂停
                            ' Pumps pending Windows Forms messages twice, about 40 ms in all,
                            ' before the video is started.
                            For i As Int16 = 1 To 2
                                Threading.Thread.Sleep(20)
                                System.Windows.Forms.Application.DoEvents()
                            Next

                            ' The thumbnail is hidden and auto-pause disabled so the video shows
                            ' and keeps playing at once.
                            myIc.img1.Visibility = Windows.Visibility.Collapsed
                            myIc.bolAutoPause = False

                            myIc.Play()
                        End If
                        showTheImage_List(myIc, Svi1.Center)
                        Exit For
                    End If
                Next

            Case ModuMain.ViewTypeMode.CarouseView, ModuMain.ViewTypeMode.CenterListView, ModuMain.ViewTypeMode.ScreenSplitView, ModuMain.ViewTypeMode.SplitView, ModuMain.ViewTypeMode.WheelLeft, ModuMain.ViewTypeMode.WheelRight, ModuMain.ViewTypeMode.WheelBottom
                For Each item As UcCarouseItem In UcCar.CarouseItems
                    If item.ID = cuIdx Then '播放大窗口图片/视频
                        Dim pGt As GeneralTransform = item.TransformToAncestor(Me.RootLayout)
                        pp = pGt.Transform(New Point(0, 0))

                        ShowCarouseItemToScatterview(item)
                        Exit For
                    End If
                Next
            Case ModuMain.ViewTypeMode.CenterView '中心模式
                Dim myIc As UcInkCanvas = Nothing
                ' Every child of WpCenter must be a UcInkCanvas, or the loop cast throws.
                For Each item As UcInkCanvas In Me.WpCenter.Children
                    If item.ID = cuIdx Then
                        myIc = item
                        Dim pGt As GeneralTransform = item.TransformToAncestor(Me.RootLayout)
                        pp = pGt.Transform(New Point(0, 0))
                        Exit For
                    End If
                Next
                ' If no child matches cuIdx, myIc is still Nothing when passed here.
                showTheImage_List(myIc, pp)

        End Select

    End Sub

#End Region

    Private Sub checkTimes()
        ' Uses 1051 when the setting is absent; CInt throws on a non-numeric value.
        Dim mX As String = ModuFuns.GetSettingsC("ntype", "1051")

        Dim times As Integer = CInt(mX)

        ' Only stored values 1001 to 1051 count as trial: 1051 is saved as 1050 and reports 50
        ' left, while 1001 becomes 1000 and reports 0. Any other value, 1000 included, reaches the
        ' expired prompt.
        If times > 1000 And times <= 1051 Then
            times -= 1
            ModuFuns.SaveSettingsC("ntype", CStr(times))
            MessageBox.Show("您当前使用的是试用版，还剩" & CStr(times - 1000) & "次", "提示", MessageBoxButton.OK, MessageBoxImage.Information)
        Else
            Dim msgR As MessageBoxResult = MessageBox.Show("试用结束，现在注册?", "提示", MessageBoxButton.YesNo, MessageBoxImage.Question)
            If msgR = Windows.MessageBoxResult.Yes Then
                Dim win As New WinReg
                win.ShowDialog()
                ' An empty RegNo after the dialog closes means no registration took place, so the
                ' application exits.
                If ModuMain.RegNo = "" Then
                    Application.Current.Shutdown()
                End If
            Else
                Application.Current.Shutdown()
            End If

        End If

    End Sub

End Class
End Namespace
