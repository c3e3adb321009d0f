' Image button that shows a previous or next picture chosen by butNm. It tints its background
' while pressed, then restores it and raises Click when the button is released over the image.
Imports System.Windows.Media

Namespace TouchShow
Public Class UcPNbut
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Private mButNm As String
    Public Property butNm() As String
        Get
            Return mButNm
        End Get
        Set(ByVal value As String)
            mButNm = value
            ' Any other name is stored, but the image is left as it was.
            Select Case value
                Case "prev"
                    Img.Source = CType(Me.Resources("imgsPrev"), ImageSource)
                Case "next"
                    Img.Source = CType(Me.Resources("imgsNext"), ImageSource)
            End Select

        End Set
    End Property

    Public Event Click(ByVal sender As Object)

    Private Sub Img_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Img.MouseLeftButtonDown
        LayoutRoot.Background = New SolidColorBrush(Color.FromArgb(100, 100, 100, 200))
    End Sub
    Private Sub Img_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Img.MouseLeftButtonUp
        ' Click fires on release over Img, so a press that began elsewhere still counts.
        LayoutRoot.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#10222222"), Color))
        RaiseEvent Click(Me)
    End Sub
End Class
End Namespace
