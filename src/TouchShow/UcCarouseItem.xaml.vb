' Holds one carousel tile's media type, ID and file path. Imgsource reads and writes the Img1
' element's Source directly.
Imports System.Windows.Media
Namespace TouchShow
Partial Public Class UcCarouseItem
    Friend Property MedType As ModuMain.MediaType
    Friend Property ID As Short
    Friend Property ImgFn As String
    
    Public Property Imgsource As ImageSource
        Get
            Return Img1.Source
        End Get
        Set(value As ImageSource)
            Img1.Source = value
        End Set
    End Property
End Class
End Namespace
