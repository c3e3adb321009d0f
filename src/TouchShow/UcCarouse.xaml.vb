' Fills a carousel panel, CarC, with UcCarouseItem tiles built from ImageInfo records and passes
' the panel's selection and drag notifications on as this control's own events. LoadImageList
' clears the panel and calls LoadImageInf for each entry in the main window's images list.
' LoadImageInf picks each tile's picture from the file extension. Setting Location_ sizes and
' aligns the panel for a left, bottom or right placement, and compares with the stored previous
' location to decide whether ReInitialize must run.
Imports System.Windows
Namespace TouchShow
Partial Public Class UcCarouse
    Event CarouseItemSelected(ByVal UccItem As UcCarouseItem)
    Event CarouseItemDraged(ByVal UccItem As UcCarouseItem)

    Private mLocation_ As String = ""
    ''' <summary>
    ''' Builds a new list on every read by casting each panel child to UcCarouseItem, so adding to
    ''' or removing from the result leaves the panel unchanged.
    ''' </summary>
    Friend ReadOnly Property CarouseItems() As List(Of UcCarouseItem)
        Get
            Dim lst As New List(Of UcCarouseItem)
            Dim oCarT As UcCarouseItem
            For Each oCarT In CarC.Children
                lst.Add(oCarT)
            Next
            Return lst
        End Get
    End Property

    Public Property Location_ As Object
        Get
            Return mLocation_
        End Get
        Set(value As Object)
            ' The value is late-bound, and lowering it makes the match case-insensitive, so "Left"
            ' selects the left layout.
            Dim obj = value.ToLower
            If obj = "left" Then
                Me.CarC.Height = 768
                Me.CarC.Width = 0
                Me.CarC.HorizontalAlignment = HorizontalAlignment.Left
                Me.CarC.VerticalAlignment = VerticalAlignment.Center
                Me.CarC.LookDownOffset = 40
                Me.CarC.SetElementPositions()
                ' ReInitialize runs only when coming from bottom or from the unset empty value;
                ' moving between left and right skips it because both use the same 768-high,
                ' zero-width panel.
                If mLocation_ = "bottom" Or mLocation_ = "" Then
                    Me.CarC.ReInitialize()
                End If
            ElseIf obj = "bottom" Then
                Me.CarC.Width = 800
                Me.CarC.Height = 0
                Me.CarC.HorizontalAlignment = HorizontalAlignment.Center
                Me.CarC.VerticalAlignment = VerticalAlignment.Bottom
                Me.CarC.LookDownOffset = -40
                Me.CarC.SetElementPositions()
                ' Entering bottom from any other stored value, including the initial empty one,
                ' re-initializes the panel.
                If mLocation_ <> "bottom" Then
                    Me.CarC.ReInitialize()
                End If
            ElseIf obj = "right" Then
                Me.CarC.Height = 768
                Me.CarC.Width = 0
                Me.CarC.HorizontalAlignment = HorizontalAlignment.Right
                Me.CarC.VerticalAlignment = VerticalAlignment.Center
                Me.CarC.LookDownOffset = -40
                Me.CarC.SetElementPositions()
                If mLocation_ = "bottom" Or mLocation_ = "" Then
                    Me.CarC.ReInitialize()
                End If
            End If
            ' Unrecognised values are still stored, in lower case, with no layout change.
            mLocation_ = obj
        End Set
    End Property

    ''' <summary>
    ''' Creates one 120x80 tile for the record and appends it to the panel.
    ''' </summary>
    Public Sub LoadImageInf(ByVal imgInf As ImageInfo)

        Dim oImage As New UcCarouseItem
        oImage.Width = 120
        oImage.Height = 80
        Dim imgFn = imgInf.Pafn
        oImage.ID = imgInf.ID

        oImage.ImgFn = imgFn
        Dim imgExt As String
        ' This exact file name means the picture is already held in imgInf.Bitmap, so no file is
        ' read.
        If imgFn = "$xps$.png" Then
            oImage.Imgsource = imgInf.Bitmap
        Else
            ' The extension is the text after the last dot. With no dot, LastIndexOf returns -1
            ' and the whole name is used. Unlisted extensions leave Imgsource and MedType unset.
            imgExt = imgFn.Substring(imgFn.LastIndexOf(".") + 1).ToLower

            Dim imgFnNail As String
            Select Case imgExt
                Case "jpg", "jpeg", _
                    "png", "bmp", "gif"
                    oImage.Imgsource = ModuFuns.getImgSource(imgFn)
                    oImage.MedType = ModuMain.MediaType.Image
                Case "wmv", "mp4", "asf", "dat", "mpg", "mpeg", "avi"
                    oImage.MedType = ModuMain.MediaType.Video
                    imgFnNail = imgFn & ".png"
                    If Not My.Computer.FileSystem.FileExists(imgFnNail) Then
                        imgFnNail = imgFn & ".jpg"
                        If Not My.Computer.FileSystem.FileExists(imgFnNail) Then
                            oImage.Imgsource = Application.Current.Resources!imgsVideo
                            Exit Select
                        End If
                    End If

                    oImage.Imgsource = ModuFuns.getImgSource(imgFnNail)
            End Select
        End If
        CarC.AddItem(oImage)
    End Sub

    Public Sub LoadImageList()
        ' Clearing first stops a reload from adding duplicate tiles.
        CarC.Children.Clear()
        For Each img In ModuMain.mainWIN.images
            LoadImageInf(img)
        Next
    End Sub

    Private Sub UcCarouse_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub

    Private Sub CarC_OnElementSelected(sender As Object) Handles CarC.OnElementSelected
        ' A selection whose runtime type name is Image is not reported.
        If CarC.CurrentlySelected.GetType.Name = "Image" Then
            Return
        End If
        RaiseEvent CarouseItemSelected(CarC.CurrentlySelected)
    End Sub

    Private Sub CarC_OnElementDraged(sender As Object) Handles CarC.OnElementDraged
        ' The sender of the panel's drag event is passed on as the dragged item.
        RaiseEvent CarouseItemDraged(sender)
    End Sub

End Class
End Namespace
