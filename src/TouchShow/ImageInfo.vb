Imports System.Windows.Media

Namespace TouchShow
''' <summary>One media item of the show: its file (or "$xps$.png" with Bitmap) and its 1-based ID.</summary>
Public Class ImageInfo
    Public Property Pafn As String
    Public Property ID As Short
    Public Property Bitmap As ImageSource

    Public Sub New(ByVal pafn As String, ByVal id As Short)
        Me.Pafn = pafn
        Me.ID = id
    End Sub
End Class
End Namespace
