' Hosts an ink layer over a background that is either a still image or a media clip, and shows
' transport controls for video. Assigning ImageFn picks the media type from the file extension and
' loads the content. For video and music, MediaOpened reads the clip's size and length, may pause
' playback and starts a 100 ms timer that moves the slider. Slider changes seek the player only
' while bolAllowEvent is True, so the timer and the buttons clear that flag around their own
' slider writes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace TouchShow
Partial Public Class UcInkCanvas
    Inherits UserControl
    Dim mImageFn As String
    Dim mInkColor As Color
    Dim mInkW As Double
    ''' <summary>
    ''' When True, the next MediaOpened pauses the clip, so media opens without playing until Play
    ''' clears this flag.
    ''' </summary>
    Friend bolAutoPause As Boolean = True
    Public Property ExtType As String
    Public Property bolPlaying As Boolean = False
    Friend Property MedType As ModuMain.MediaType
    ''' <summary>
    ''' Fallback video size until MediaOpened replaces it with the clip's natural size.
    ''' </summary>
    Dim vW As Double = 640
    Dim vH As Double = 480
    Public Event VideoOpend(sender As Object, wh As Point)
    Public isFullScr As Boolean = False

    Public Property SviParent As Microsoft.Surface.Presentation.Controls.ScatterViewItem
    Public Property oldPos As Point
    Public Property ID As Short
    Public Property tmpW As Double
    Public Property tmpH As Double

    Private WithEvents timMede As New System.Windows.Threading.DispatcherTimer()
    ''' <summary>
    ''' Gates SldMed_ValueChanged so that slider updates made from code do not seek the player back.
    ''' </summary>
    Dim bolAllowEvent As Boolean = False

    '属性定义
    Public Property InkColor(ByVal colr As Color)
        Get
            Return mInkColor
        End Get
        Set(ByVal value)
            mInkColor = value
            InkCan.DefaultDrawingAttributes.Color = value
        End Set
    End Property
    Public Sub SetColor(colr As Color)
        mInkColor = colr
        InkCan.DefaultDrawingAttributes.Color = mInkColor

    End Sub

    ''' <summary>
    ''' Width and height are set to the same value, so the pen tip keeps equal sides.
    ''' </summary>
    Public Sub SetInkW(inkw As Double)
        InkCan.DefaultDrawingAttributes.Width = inkw
        InkCan.DefaultDrawingAttributes.Height = inkw
    End Sub

    '背景图片的实际宽度
    Public ReadOnly Property ImgW() As Double
        Get
            ' Video reports vW, which stays 640 until MediaOpened has run, and any other type
            ' reports 1, so callers always get a nonzero size.
            Select Case MedType
                Case ModuMain.MediaType.Image
                    Return img1.Source.Width
                Case ModuMain.MediaType.Video
                    Return vW
                Case Else
                    Return 1
            End Select
        End Get
    End Property
    '背景图片的实际高度
    Public ReadOnly Property ImgH() As Double
        Get
            Select Case MedType
                Case ModuMain.MediaType.Image
                    Return img1.Source.Height
                Case ModuMain.MediaType.Video
                    Return vH
                Case Else
                    Return 1
            End Select
        End Get
    End Property

    Public Property EditingMode As Microsoft.Surface.Presentation.Controls.SurfaceInkEditingMode
        Set(value As Microsoft.Surface.Presentation.Controls.SurfaceInkEditingMode)
            InkCan.EditingMode = value
        End Set
        Get
            Return InkCan.EditingMode
        End Get
    End Property

    Public Property ImgSrc As ImageSource
        Set(value As ImageSource)
            img1.Source = value
        End Set
        Get
            Return img1.Source
        End Get
    End Property

    Public Property ImageFn As String
        Set(value As String)
            mImageFn = value

            ' The extension is the text after the last dot, in lower case, so "clip.MP4" gives
            ' "mp4". A name with no dot yields the whole name and falls through to Else.
            ExtType = mImageFn.Substring(mImageFn.LastIndexOf(".") + 1).ToLower()
            Select Case ExtType
                Case "jpg", "jpeg", "png", "bmp", "gif"
                    MedType = ModuMain.MediaType.Image
                    ' This exact name switches to image mode but leaves the current source in
                    ' place.
                    If mImageFn = "$xps$.png" Then
                        '不加载任何图片
                    Else
                        img1.Source = New BitmapImage(New Uri(ImageFn, UriKind.RelativeOrAbsolute))
                        img1.Stretch = Stretch.UniformToFill
                    End If
                    DockTools.Visibility = Visibility.Hidden
                    RootLayout.Background = Brushes.Transparent
                    img1.Visibility = Visibility.Visible

                Case "wmv", "avi", "asf", "mp4", "mpeg", "mpg", "dat"
                    MedType = ModuMain.MediaType.Video
                    ' A placeholder image from the resources is set but then hidden. Play is
                    ' called with bolAutoPause set, so the clip opens and MediaOpened pauses it.
                    img1.Source = Me.Resources("imgsVideo")
                    img1.Stretch = Stretch.UniformToFill
                    mede.Source = New Uri(mImageFn)
                    bolAutoPause = True
                    mede.Play()
                    DockTools.Visibility = Visibility.Visible
                    RootLayout.Background = Brushes.Transparent
                    img1.Visibility = Visibility.Hidden
                ' Music loads the source without calling Play and shows the file name in tb.
                Case "mid", "mp3", "wav", "wma"
                    MedType = ModuMain.MediaType.Music
                    mede.Source = New Uri(mImageFn)
                    bolAutoPause = True
                    tb.Text = Microsoft.VisualBasic.FileIO.FileSystem.GetName(mImageFn)
                    bolPlaying = False
                Case Else
                    MedType = 0
            End Select
        End Set
        Get
            Return mImageFn
        End Get
    End Property

    '事件和方法
    Public Sub New()
        Dim cc As Color
        InitializeComponent()
        ' The default pen is red with alpha 200 out of 255, so strokes are slightly see-through.
        cc = Colors.Red
        cc.A = 200
        InkCan.DefaultDrawingAttributes.Color = cc
        InkCan.UsesTouchShape = False
        InkCan.DefaultDrawingAttributes.Width = 2.6
        InkCan.DefaultDrawingAttributes.Height = 2.6

        DockTools.Visibility = Visibility.Hidden

    End Sub
    Public Sub Play()
        ' Clearing the flag stops a later MediaOpened from pausing playback that was started here.
        bolAutoPause = False
        mede.Play()
        bolPlaying = True
        If MedType = ModuMain.MediaType.Music Then
            ' For music, the title turns red while playing and white when paused or stopped.
            tb.Foreground = New SolidColorBrush(Colors.Red)
        End If
    End Sub

    Public Sub Pause()
        mede.Pause()
        bolPlaying = False

        If MedType = ModuMain.MediaType.Music Then
            tb.Foreground = New SolidColorBrush(Colors.White)
        End If
    End Sub

    Public Sub StopPlay()
        mede.Stop()
        bolPlaying = False
        If MedType = ModuMain.MediaType.Music Then
            tb.Foreground = New SolidColorBrush(Colors.White)
        End If
    End Sub
    '复制一个控件(应对一个TOUCH和多个TOUCH触摸同一个控件，为简易本层对多触的支持)
    Public Function clone() As UcInkCanvas
        Dim tmp As New UcInkCanvas
        ' An image copy shares the source and skips reloading. Video and music go through the
        ' ImageFn setter, which reopens the media and pauses it on open. Strokes are not copied,
        ' only the editing mode.
        Select Case MedType
            Case ModuMain.MediaType.Image
                tmp.img1.Source = img1.Source
                tmp.mImageFn = mImageFn
                tmp.MedType = ModuMain.MediaType.Image

            Case ModuMain.MediaType.Video, ModuMain.MediaType.Music
                tmp.ImageFn = ImageFn
                tmp.MedType = MedType
        End Select
        tmp.EditingMode = EditingMode
        Return tmp

    End Function

    Public Sub Clear()
        InkCan.Strokes.Clear()
    End Sub

    Private Sub SldMed_ValueChanged(sender As Object, oldValue As Double) Handles SldMed.ValueChanged
        ' Seeks only after a user press on the slider or after a timer tick or button click has
        ' set the flag again.
        If bolAllowEvent = False Then Exit Sub
        mede.Position = TimeSpan.FromSeconds(SldMed.Value)
    End Sub

    Private Sub timMede_tick(ByVal sender As Object, ByVal e As EventArgs) Handles timMede.Tick
        Dim currentSecond As Integer '当前进度秒数

        If mede.NaturalDuration.HasTimeSpan = True Then
            ' Assigning a Double to Integer rounds to the nearest second, so a position of 3.6 s
            ' shows as 4.
            currentSecond = mede.Position.TotalSeconds
            ' The flag is cleared during the write so ValueChanged does not seek. It is left True
            ' afterwards, so later drags do seek.
            bolAllowEvent = False
            SldMed.Value = currentSecond
            bolAllowEvent = True
        End If
    End Sub

    ' A running DispatcherTimer keeps ticking and keeps the control alive, so it runs only while
    ' the control is in a window. Before the media opens, MediaOpened starts it.
    Private Sub UcInkCanvas_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If mede.NaturalDuration.HasTimeSpan Then timMede.Start()
    End Sub

    Private Sub UcInkCanvas_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        timMede.Stop()
    End Sub

    ''' <summary>
    ''' Resets the button to the paused state ("0", as butPlay_Click reads it) and rewinds, so the
    ''' next click plays from the start.
    ''' </summary>
    Private Sub mede_MediaEnded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles mede.MediaEnded
        bolPlaying = False
        butPlay.Tag = "0"
        butPlay.Content = "4"
        mede.Position = New TimeSpan(0)
    End Sub

    Private Sub mede_MediaFailed(ByVal sender As System.Object, ByVal e As System.Windows.ExceptionRoutedEventArgs) Handles mede.MediaFailed
        bolPlaying = False
    End Sub

    Private Sub mede_MediaOpened(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles mede.MediaOpened
        Dim totalSecond As Integer '总秒数
        ' Set by the ImageFn setter. Play clears it, so clips opened from a user Play keep
        ' running.
        If bolAutoPause Then
            If mede.CanPause Then mede.Pause()
            bolPlaying = False
            If MedType = ModuMain.MediaType.Music Then
                tb.Foreground = New SolidColorBrush(Colors.White)
            End If
        End If

        vW = mede.NaturalVideoWidth
        vH = mede.NaturalVideoHeight
        RaiseEvent VideoOpend(Me, New Point(vW, vH))

        timMede.Interval = TimeSpan.FromMilliseconds(100)
        timMede.Start()

        ' The slider range is the whole clip length in rounded seconds. Timer ticks and slider
        ' positions use the same unit.
        totalSecond = mede.NaturalDuration.TimeSpan.TotalSeconds
        SldMed.Maximum = totalSecond
        SldMed.Value = 0


    End Sub

    Private Sub SldMed_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles SldMed.MouseLeftButtonDown
        bolAllowEvent = True

    End Sub

    Private Sub butPlay_Click(sender As Object, e As RoutedEventArgs)
        ' A Tag of "1" marks the playing state. Starting playback also wipes any ink drawn on the
        ' paused frame.
        If butPlay.Tag = "1" Then
            Pause()
            butPlay.Tag = "0"

            butPlay.Content = "4"
        Else
            InkCan.Strokes.Clear()
            Play()
            butPlay.Tag = "1"
            butPlay.Content = ";"
        End If

    End Sub

    ''' <summary>
    ''' Steps back 2 s from the rounded position and stops at 0. For example, at 1.2 s: 1 − 2 = −1,
    ''' which clamps to 0.
    ''' </summary>
    Private Sub butPrev_Click(sender As Object, e As RoutedEventArgs)
        Dim tot As TimeSpan = mede.NaturalDuration.TimeSpan
        Dim currentSecond As Integer '当前进度秒数
        Dim nTime As Integer
        currentSecond = mede.Position.TotalSeconds
        nTime = currentSecond - 2
        If nTime < 0 Then nTime = 0
        ' The slider is written with seeking disabled, then the player is seeked directly, so the
        ' seek happens only once.
        bolAllowEvent = False
        SldMed.Value = nTime
        mede.Position = TimeSpan.FromSeconds(nTime)
        bolAllowEvent = True

    End Sub

    ''' <summary>
    ''' Steps forward 2 s and stops at the clip length. With a length of 10.4 s at 9.6 s: 10 + 2 =
    ''' 12, which clamps to 10.4 and is stored as 10.
    ''' </summary>
    Private Sub butNext_Click(sender As Object, e As RoutedEventArgs)
        Dim tot As TimeSpan = mede.NaturalDuration.TimeSpan
        Dim currentSecond As Integer '当前进度秒数
        Dim nTime As Integer
        currentSecond = mede.Position.TotalSeconds
        nTime = currentSecond + 2
        If nTime > tot.TotalSeconds Then nTime = tot.TotalSeconds
        bolAllowEvent = False
        SldMed.Value = nTime
        mede.Position = TimeSpan.FromSeconds(nTime)
        bolAllowEvent = True

    End Sub


End Class
End Namespace
