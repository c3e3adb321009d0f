Imports System.IO

Namespace TouchShow
Public Module ModuPPT
    ''' <summary>
    ''' Exports each slide of a PowerPoint file as a JPEG (through PowerPoint's automation object, late bound) into a
    ''' new temp folder and returns the files in slide order.
    ''' </summary>
    Public Function CutPPtToJpg(ByVal fn As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim app As Object = CreateObject("PowerPoint.Application")
        Try
            ' ReadOnly, no title, no window (msoTrue = -1, msoFalse = 0)
            Dim pres As Object = app.Presentations.Open(fn, -1, 0, 0)
            For i As Integer = 1 To pres.Slides.Count
                Dim jpg As String = Path.Combine(dir, i & ".jpg")
                pres.Slides(i).Export(jpg, "JPG")
                lst.Add(jpg)
            Next
            pres.Close()
        Finally
            app.Quit()
        End Try
        Return lst
    End Function
End Module
End Namespace
