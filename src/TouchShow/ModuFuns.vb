Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace TouchShow
''' <summary>
''' Settings (the ini file and the per-user store) and small conversions.
''' </summary>
Public Module ModuFuns
    ''' <summary>The value of key in [section] of the ini file, or defaultValue.</summary>
    Public Function GetUini(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal iniFile As String) As String
        If Not File.Exists(iniFile) Then Return defaultValue
        Dim inSection As Boolean = False
        For Each ln As String In File.ReadAllLines(iniFile, Encoding.UTF8)
            Dim t As String = ln.Trim
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                inSection = String.Equals(t.Substring(1, t.Length - 2).Trim, section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso t.Contains("=") Then
                Dim k As String = t.Substring(0, t.IndexOf("=")).Trim
                If String.Equals(k, key, StringComparison.OrdinalIgnoreCase) Then Return t.Substring(t.IndexOf("=") + 1).Trim
            End If
        Next
        Return defaultValue
    End Function

    ''' <summary>Writes key=value into [section] of the ini file, keeping the other lines.</summary>
    Public Sub SaveUini(ByVal section As String, ByVal key As String, ByVal value As String, ByVal iniFile As String)
        Dim lines As New List(Of String)
        If File.Exists(iniFile) Then lines.AddRange(File.ReadAllLines(iniFile, Encoding.UTF8))
        Dim secAt As Integer = -1, endAt As Integer = lines.Count
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                If secAt >= 0 Then endAt = i : Exit For
                If String.Equals(t.Substring(1, t.Length - 2).Trim, section, StringComparison.OrdinalIgnoreCase) Then secAt = i
            ElseIf secAt >= 0 AndAlso t.Contains("=") AndAlso String.Equals(t.Substring(0, t.IndexOf("=")).Trim, key, StringComparison.OrdinalIgnoreCase) Then
                lines(i) = key & "=" & value
                File.WriteAllLines(iniFile, lines, Encoding.UTF8)
                Return
            End If
        Next
        If secAt < 0 Then
            lines.Add("[" & section & "]")
            endAt = lines.Count
        End If
        lines.Insert(endAt, key & "=" & value)
        File.WriteAllLines(iniFile, lines, Encoding.UTF8)
    End Sub

    ''' <summary>"x,y" as a point; a missing part is 0.</summary>
    Public Function Str2Pnt(ByVal s As String) As Point
        Dim a As String() = s.Split(","c)
        Return New Point(Val(a(0)), If(a.Length > 1, Val(a(1)), 0))
    End Function

    ''' <summary>The picture of a file, read at once so that the file stays free.</summary>
    Public Function getImgSource(ByVal fn As String) As ImageSource
        Dim bi As New BitmapImage
        bi.BeginInit()
        bi.CacheOption = BitmapCacheOption.OnLoad
        bi.UriSource = New Uri(fn, UriKind.RelativeOrAbsolute)
        bi.EndInit()
        Return bi
    End Function

    ''' <summary>A value of this user's store of the program (the trial count "ntype").</summary>
    Public Function GetSettingsC(ByVal key As String, ByVal defaultValue As String) As String
        Return GetSetting("TouchShow", "C", key, defaultValue)
    End Function

    Public Sub SaveSettingsC(ByVal key As String, ByVal value As String)
        SaveSetting("TouchShow", "C", key, value)
    End Sub
End Module
End Namespace
