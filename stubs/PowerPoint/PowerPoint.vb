' Stand-in for PowerPoint's automation object "PowerPoint.Application" (a host program that can't
' be had here), which ModuPPT.CutPPtToJpg makes with CreateObject. It counts the slides of a .pptx
' (the ppt/slides/slideN.xml parts; any other file counts as one slide) and exports each slide as a
' blank white 960x540 JPEG; it draws no slide content.
Imports System.Drawing
Imports System.IO
Imports System.IO.Compression
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace PowerPoint
    <System.Runtime.InteropServices.ProgId("PowerPoint.Application")>
    Public Class Application
        Public ReadOnly Property Presentations As New Presentations

        Public Sub Quit()
        End Sub
    End Class

    Public Class Presentations
        Public Function Open(ByVal fileName As String, Optional ByVal readOnlyFlag As Integer = 0, Optional ByVal untitled As Integer = 0, Optional ByVal withWindow As Integer = -1) As Presentation
            Dim count As Integer = 1
            If fileName.EndsWith(".pptx", StringComparison.OrdinalIgnoreCase) Then
                Using zip = ZipFile.OpenRead(fileName)
                    count = zip.Entries.Where(Function(en) Regex.IsMatch(en.FullName, "^ppt/slides/slide\d+\.xml$")).Count()
                End Using
            End If
            Return New Presentation(count)
        End Function
    End Class

    Public Class Presentation
        Public ReadOnly Property Slides As Slides

        Public Sub New(ByVal count As Integer)
            Slides = New Slides(count)
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Slides
        Public ReadOnly Property Count As Integer

        Public Sub New(ByVal count As Integer)
            Me.Count = count
        End Sub

        ''' <summary>Slide index, 1-based.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Slide
            Get
                If index < 1 OrElse index > Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return New Slide
            End Get
        End Property
    End Class

    Public Class Slide
        Public Sub Export(ByVal fileName As String, ByVal filterName As String)
            Using bmp As New Bitmap(960, 540)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                End Using
                bmp.Save(fileName, Imaging.ImageFormat.Jpeg)
            End Using
        End Sub
    End Class
End Namespace
