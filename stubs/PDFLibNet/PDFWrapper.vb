' Stand-in for PDFLibNet's PDFWrapper (a PDF renderer, which no registry serves). It counts the
' pages of the PDF file and exports each asked-for page as a blank white JPEG of the page size at
' the given resolution; it draws no page content.
Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions

Namespace PDFLibNet
    Public Class PDFWrapper
        Implements IDisposable

        Public ReadOnly Property PageCount As Integer
        Public ReadOnly Property IsJpgBusy As Boolean = False

        Public Function LoadPDF(ByVal fileName As String) As Boolean
            Dim text As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(fileName))
            _PageCount = Regex.Matches(text, "/Type\s*/Page(?!s)").Count
            Return _PageCount > 0
        End Function

        ''' <summary>Writes pages fromPage..toPage (1-based, A4 size) to fileName as JPEG.</summary>
        Public Sub ExportJpg(ByVal fileName As String, ByVal fromPage As Integer, ByVal toPage As Integer, ByVal dpi As Double, ByVal quality As Integer)
            For p As Integer = fromPage To Math.Min(toPage, PageCount)
                Using bmp As New Bitmap(CInt(8.27 * dpi), CInt(11.69 * dpi))
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                    End Using
                    bmp.Save(fileName, Imaging.ImageFormat.Jpeg)
                End Using
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
