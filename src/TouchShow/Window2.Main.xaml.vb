' Sets up a Surface touch window that reads a saved view mode from an ini file on load and
' arranges one of several presentation layouts: CD stack, list, album, book, a wheel on the left,
' right or bottom, or a back-link view. Each layout method records the active mode in StyleMod,
' resets editing to the hand tool and shows or hides the shared panels (SSV, Svi1, UcCar, can2,
' CanPos, svCenter) so that only that layout's container stays visible. Touch-down on the menu
' buttons is routed through one handler that reads each button's Tag and calls the matching click
' handler, so touch and click take the same path. The loaded handler wires these touch handlers
' before it builds the layout, and it sizes the buttons and sets the ink defaults last.
Imports Microsoft.Surface
Imports System.ComponentModel
Imports Microsoft.Surface.Presentation.Controls
Imports Microsoft.Surface.Presentation.Input
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports System.Collections.Generic
Imports System.Windows.Media

Imports PDFLibNet
Namespace TouchShow
Partial Public Class Window2
    Inherits SurfaceWindow

    ''' <summary>
    ''' Friend access lets other code in the assembly reach this collection, and as an
    ''' ObservableCollection it notifies bound views when items are added or removed.
    ''' </summary>
    Friend ReadOnly images As New ObservableCollection(Of ImageInfo)

    ''' <summary>
    ''' Screen width and height are read once, when the window object is created, so a later change
    ''' of resolution is not picked up.
    ''' </summary>
    Dim WW As Double = My.Computer.Screen.Bounds.Width
    Dim HH As Double = My.Computer.Screen.Bounds.Height

    Dim bolRubishLeft As Boolean = False
    Dim PenTag As Short = 0
    Dim miPen As ElementMenuItem

    Private rando As New Random()

    ''' <summary>
    ''' WheelRight applies only until the loaded handler replaces it with the ini value, and after
    ''' that each layout method overwrites it with the mode it sets up.
    ''' </summary>
    Private StyleMod As ViewTypeMode = ViewTypeMode.WheelRight

    Private dropCount As Short = 0


#Region "主Touch事件"
    Private cuEditMode As myEditMode
    Private bolViewShow As Boolean = True '底部按钮栏5是否显示
    Private p0 As Point
    Private bolDowning As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs the whole start-up sequence once the window is loaded: it hides the menu controls,
    ''' wires touch, does the registration check, reads the saved mode, builds that layout, then
    ''' sizes the buttons and sets the ink defaults.
    ''' </summary>
    Private Sub Window2_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        ' Stores this window in mainWIN before any setup call below runs.
        mainWIN = Me
        ' If any step throws, the full exception text is shown in a message box and the remaining
        ' steps are skipped, which leaves the window only partly configured.
        Try
            spMenu.Visibility = Windows.Visibility.Hidden
            ImgToolHand.Visibility = Windows.Visibility.Hidden
            RingBin.Visibility = Windows.Visibility.Hidden
            butPrev.Visibility = Windows.Visibility.Hidden
            butNext.Visibility = Windows.Visibility.Hidden

            addbutTouchEvent()

            Cup = c啊u啊p啊()

            ' When RegNo has a value the advert image is hidden; otherwise the advert is shown and
            ' checkTimes runs.
            RegNo = get輚()
            If RegNo <> "" Then
                imgAdShow.Visibility = Windows.Visibility.Hidden
            Else
                imgAdShow.Visibility = Windows.Visibility.Visible
                checkTimes()

            End If

            ' Reads key styleMode from section parm of IniFile, falling back to 4 when it is
            ' absent, and the result is stored as a ViewTypeMode.
            StyleMod = GetUini("parm", "styleMode", 4, IniFile)

            ' The background and initial folder are loaded for every mode, before the
            ' mode-specific layout below.
            LoadBackImage()
            LoadInitFolder()
            ' Each case builds its layout and hides the menu button for the mode already in use.
            ' For example, CD hides tbView5, which is the button whose "cd" tag calls
            ' tbView5_Click. The List case hides no button.
            Select Case StyleMod
                Case ViewTypeMode.CD

                    Me.SetCDMode()
                    Me.HideView(tbView5)
                Case ViewTypeMode.List
                    Me.SetListMode()
                Case ViewTypeMode.Albumn
                    Me.SetAlbumnMode()
                    Me.HideView(tbView2)
                Case ViewTypeMode.Book
                    Me.HideView(tbView6)
                    LoadImagesAsBook("")
                Case ViewTypeMode.WheelLeft, ViewTypeMode.WheelRight, ViewTypeMode.WheelBottom
                    ' The wheel's image list is filled before SetWheelView makes UcCar visible and
                    ' positions it.
                    UcCar.LoadImageList()
                    SetWheelView(StyleMod)
                    ' Picks the button to hide by wheel side, following the same tag mapping as
                    ' MenuButton_TouchDown: "leftwheel" calls tbView1, "bottomwheel" calls tbView4
                    ' and "rightwheel" calls tbView3.
                    Select Case StyleMod
                        Case ViewTypeMode.WheelLeft
                            Me.HideView(tbView1)
                        Case ViewTypeMode.WheelBottom
                            Me.HideView(tbView4)
                        Case ViewTypeMode.WheelRight
                            Me.HideView(tbView3)
                    End Select
                Case ViewTypeMode.BackLink
                    Me.SetBackLink()
                    Me.HideView(tbbackLink)
            End Select
            spTools.Visibility = Windows.Visibility.Hidden
            ShowSpMenu("")

            ' Gives every menu button the same 100 by 41 grid, so the menu lines up whichever
            ' button is hidden.
            tbView1.SetGridWH(100, 41)
            tbView2.SetGridWH(100, 41)
            tbView3.SetGridWH(100, 41)
            tbView4.SetGridWH(100, 41)
            tbView5.SetGridWH(100, 41)
            tbbackLink.SetGridWH(100, 41)
            tbEditLink.SetGridWH(100, 41)
            tbClose.SetGridWH(100, 41)

            tbView1.SetGridWH(100, 41)
            tbLoadImg.SetGridWH(100, 41)
            tbReg.SetGridWH(100, 41)
            tbView6.SetGridWH(100, 41)
            ' Starts in hand mode with a red pen 5 units wide and high. With UsesTouchShape off,
            ' stroke size follows these drawing attributes rather than the size of the finger
            ' contact.
            ucTools.PenState = "hand"
            backInkCan0.DefaultDrawingAttributes.Color = Colors.Red
            backInkCan0.DefaultDrawingAttributes.Width = 5
            backInkCan0.DefaultDrawingAttributes.Height = 5
            backInkCan0.UsesTouchShape = False
            SetPenColor(Colors.Red)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Eleven buttons share one TouchDown handler, which tells them apart by Tag, so adding a
    ''' button here also needs a matching Tag branch there.
    ''' </summary>
    Private Sub addbutTouchEvent()
        AddHandler Me.tbView1.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbView2.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbView3.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbView4.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbView5.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbView6.TouchDown, AddressOf MenuButton_TouchDown

        AddHandler Me.tbbackLink.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbEditLink.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbReg.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbLoadImg.TouchDown, AddressOf MenuButton_TouchDown
        AddHandler Me.tbClose.TouchDown, AddressOf MenuButton_TouchDown
    End Sub

    ''' <summary>
    ''' Casts the sender to TButton and converts its Tag to a string. A missing Tag or a sender of
    ''' another type throws, and the error is caught and shown. The click handlers get Nothing as
    ''' their event args, so they must not read e. Tags are compared exactly and case-sensitively,
    ''' and an unknown tag does nothing.
    ''' </summary>
    Private Sub MenuButton_TouchDown(sender As Object, e As TouchEventArgs)
        Try
            Dim stag As String = CType(sender, TButton).Tag.ToString
            If stag = "albunm" Then
                Me.tbView2_Click(sender, Nothing)
            ElseIf stag = "leftwheel" Then
                Me.tbView1_Click(sender, Nothing)
            ElseIf stag = "rightwheel" Then
                Me.tbView3_Click(sender, Nothing)
            ElseIf stag = "bottomwheel" Then
                Me.tbView4_Click(sender, Nothing)
            ElseIf stag = "cd" Then
                Me.tbView5_Click(sender, Nothing)
            ElseIf stag = "book" Then
                Me.tbView6_Click(sender, Nothing)
            ElseIf stag = "backlink" Then
                Me.tbbackLink_Click(sender, Nothing)
            ElseIf stag = "editlink" Then
                Me.tbEditLink_Click(sender, Nothing)
            ElseIf stag = "loadimg" Then
                Me.tbLoadImg_Click(sender, Nothing)
            ElseIf stag = "reg" Then
                Me.tbReg_Click(sender, Nothing)
            ElseIf stag = "close" Then
                Me.tbClose_Click(sender, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "完成右键鼠标菜单+编辑时删除动态加载的image+动态加载link样式"
#Region "基本方法"

    ''' <summary>
    ''' Sets up the CD layout: a single stack item Svi1 centred at (125, 125) with the imgcd
    ''' background, filled by SetupLibraryContainerImages, with the other layout containers hidden.
    ''' </summary>
    Private Sub SetCDMode()
        ucTools.PenState = "hand"
        SetEditMode(myEditMode.Hand)
        tbNum.Visibility = Windows.Visibility.Hidden
        StyleMod = ViewTypeMode.CD
        SetupLibraryContainerImages()
        scatterView.Background = Brushes.Transparent

        ' Clears the ink on backInkCan0, so drawings from the previous mode are lost when
        ' switching to CD.
        Me.backInkCan0.Strokes.Clear()

        Me.Svi1.Center = New Point(125, 125)
        Me.Svi1.Style = Me.FindResource("StackScatterViewItemStyle")
        Me.libraryContainer1.Background = CType(Resources("imgcd"), Brush)
        Me.Svi1.Visibility = Windows.Visibility.Visible

        Me.SSV.Visibility = Windows.Visibility.Hidden
        Me.SSV.Visibility = Windows.Visibility.Hidden
        Me.svCenter.Visibility = Windows.Visibility.Hidden

        ' Places the tools bottom-right, the menu top-left, the image viewer bottom-left and the
        ' bin on the right, keeping them clear of each other.
        Me.ucTools.HorizontalAlignment = Windows.HorizontalAlignment.Right
        Me.ucTools.VerticalAlignment = Windows.VerticalAlignment.Bottom
        ucTools.Loc = "rightbottom"
        Me.SetMenuLoc("lefttop")

        Me.imgView.HorizontalAlignment = Windows.HorizontalAlignment.Left
        Me.imgView.VerticalAlignment = Windows.VerticalAlignment.Bottom
        Me.SetElliRubish("right")
        Me.CanPos.Visibility = Windows.Visibility.Hidden

        Me.UcCar.Visibility = Windows.Visibility.Hidden
        Me.svCenter.Visibility = Windows.Visibility.Hidden
        Me.RingBin.Visibility = Windows.Visibility.Hidden
        Me.can2.Visibility = Windows.Visibility.Hidden
        Me.CanPos.Visibility = Windows.Visibility.Hidden
        Me.SetElliRubish("right")

    End Sub
    ''' <summary>
    ''' Sets up the list layout: SSV is shown and filled through LoadImagesToListBox, and the CD
    ''' stack and wheel are hidden.
    ''' </summary>
    Private Sub SetListMode()

        ucTools.PenState = "hand"
        SetEditMode(myEditMode.Hand)
        tbNum.Visibility = Windows.Visibility.Hidden
        Me.svCenter.Visibility = Windows.Visibility.Hidden
        ' A Nothing background, unlike the Transparent one used in CD mode, makes the empty parts
        ' of scatterView ignore hit testing in WPF.
        scatterView.Background = Nothing
        StyleMod = ViewTypeMode.List
        Me.SSV.Visibility = Windows.Visibility.Visible

        Me.can2.Visibility = Windows.Visibility.Hidden
        Me.Svi1.Visibility = Windows.Visibility.Hidden

        LoadImagesToListBox()
        Me.UcCar.Visibility = Windows.Visibility.Hidden
        Me.CanPos.Visibility = Windows.Visibility.Hidden
        Me.SetElliRubish("right")

    End Sub

    ''' <summary>
    ''' Shows the UcCar wheel for one of the three wheel modes and hides the other layouts. Any
    ''' other value still sets StyleMod but skips all positioning.
    ''' </summary>
    Private Sub SetWheelView(ByVal viwMod As ViewTypeMode)

        ucTools.PenState = "hand"
        SetEditMode(myEditMode.Hand)
        tbNum.Visibility = Windows.Visibility.Hidden

        Me.SSV.Visibility = Windows.Visibility.Hidden
        Me.svCenter.Visibility = Windows.Visibility.Hidden
        Me.CanPos.Visibility = Windows.Visibility.Hidden
        scatterView.Background = Nothing
        Me.can2.Visibility = Windows.Visibility.Hidden
        Me.Svi1.Visibility = Windows.Visibility.Hidden
        Me.UcCar.Visibility = Windows.Visibility.Visible

        StyleMod = viwMod
        ' The wheel is 200 by 700 when on a side and 700 by 200 when at the bottom, and the bin
        ' and tools go on the side away from it. For example, WheelRight puts the wheel on the
        ' right, the bin on the left, the tools at leftbottom and the menu at righttop.
        Select Case viwMod
            Case ViewTypeMode.WheelLeft
                Me.UcCar.Width = 200
                Me.UcCar.Height = 700
                Me.UcCar.Location_ = "left"

                Me.UcCar.HorizontalAlignment = Windows.HorizontalAlignment.Left
                Me.UcCar.VerticalAlignment = Windows.VerticalAlignment.Center
                Me.SetElliRubish("right")
                Me.SetMenuLoc("lefttop")
                Me.ucTools.HorizontalAlignment = Windows.HorizontalAlignment.Right
                Me.ucTools.VerticalAlignment = Windows.VerticalAlignment.Bottom
                ucTools.Loc = "rightbottom"
                Me.imgView.HorizontalAlignment = Windows.HorizontalAlignment.Left
                Me.imgView.VerticalAlignment = Windows.VerticalAlignment.Bottom
                Me.CanPos.Visibility = Windows.Visibility.Hidden
            Case ViewTypeMode.WheelRight
                Me.UcCar.Width = 200
                Me.UcCar.Height = 700
                Me.UcCar.Location_ = "right"
                Me.UcCar.HorizontalAlignment = Windows.HorizontalAlignment.Right
                Me.UcCar.VerticalAlignment = Windows.VerticalAlignment.Center
                Me.SetElliRubish("left")
                Me.SSV.Visibility = Windows.Visibility.Hidden
                Me.svCenter.Visibility = Windows.Visibility.Hidden
                Me.ucTools.HorizontalAlignment = Windows.HorizontalAlignment.Left
                Me.ucTools.VerticalAlignment = Windows.VerticalAlignment.Bottom
                ucTools.Loc = "leftbottom"
                Me.SetMenuLoc("righttop")
                Me.imgView.HorizontalAlignment = Windows.HorizontalAlignment.Right
                Me.imgView.VerticalAlignment = Windows.VerticalAlignment.Bottom
                Me.CanPos.Visibility = Windows.Visibility.Hidden
            ' With the wheel centred along the bottom edge, the menu moves to rightbottom and the
            ' tools to righttop so they stay out of the wheel's area.
            Case ViewTypeMode.WheelBottom
                Me.UcCar.Width = 700
                Me.UcCar.Height = 200
                Me.UcCar.Location_ = "bottom"

                Me.UcCar.HorizontalAlignment = Windows.HorizontalAlignment.Center
                Me.UcCar.VerticalAlignment = Windows.VerticalAlignment.Bottom
                Me.SetElliRubish("left")
                Me.SetMenuLoc("rightbottom")
                Me.SSV.Visibility = Windows.Visibility.Hidden
                Me.svCenter.Visibility = Windows.Visibility.Hidden
                Me.ucTools.HorizontalAlignment = Windows.HorizontalAlignment.Right
                Me.ucTools.VerticalAlignment = Windows.VerticalAlignment.Top
                ucTools.Loc = "righttop"
                Me.imgView.HorizontalAlignment = Windows.HorizontalAlignment.Left
                Me.imgView.VerticalAlignment = Windows.VerticalAlignment.Bottom
                Me.CanPos.Visibility = Windows.Visibility.Hidden
        End Select
    End Sub

#End Region

#Region "TouchButton"


#End Region


#End Region


#Region "第一视察"
    Private bolChanged As Boolean = False
    Private icount As Integer
    Private dctAdd As New Dictionary(Of String, ScatterViewItem)
    Private tp0 As System.Windows.Input.TouchPoint
    Private bolDown As Boolean = False
    Private bolLeave1 As Boolean = False
    Private icount1 As Integer
    Private dctRemove As New Dictionary(Of String, ScatterViewItem)
    Private bolLinkEditing As Boolean = False
    Private cuIdx As Short

#End Region

#Region " XAML "

    ''' <summary>
    ''' These controls are declared WithEvents so that handlers in the class can attach to them with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents tbfree As System.Windows.Controls.TextBlock
    Friend WithEvents tbfree1 As System.Windows.Controls.TextBlock
    Friend WithEvents sbLoad As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbHand As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbPen As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents spLinew As System.Windows.Controls.StackPanel
    Friend WithEvents sbLinew1 As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbLinew3 As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbLinew5 As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sblinew7 As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sblinew9 As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sblinew10 As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbLineW As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents LineInkW As System.Windows.Shapes.Line
    Friend WithEvents spColor As System.Windows.Controls.StackPanel
    Friend WithEvents sbRed As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbWhite As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbBlack As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbYellow As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbBlue As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbGreen As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbColor As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents elliColor As System.Windows.Shapes.Ellipse
    Friend WithEvents sbRubber As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents spSys As System.Windows.Controls.StackPanel
    Friend WithEvents sbExit As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbReg As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbCdMode As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents sbListMode As Microsoft.Surface.Presentation.Controls.SurfaceButton
    Friend WithEvents spMenuType As System.Windows.Controls.StackPanel
#End Region

End Class
End Namespace
