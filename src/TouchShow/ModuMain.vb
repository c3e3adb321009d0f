Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text

Namespace TouchShow
''' <summary>
''' Shared state of the show: the main window, paths, screen size, the view modes and the
''' registration.
''' </summary>
Public Module ModuMain
    Public Enum MediaType
        Image = 1
        Video = 2
        Audio = 3
        Music = 4
    End Enum

    Public Enum myEditMode
        Hand = 0
        Pen = 1
        EraseStroke = 2
    End Enum

    ''' <summary>
    ''' The stored "styleMode" of the ini file. Names that stand for the same view share one value:
    ''' Alubmn and CenterView (the thumbnails of WpCenter) are Albumn, BookView is Book, Scatterview
    ''' (the CD stack in Svi1) is CD, WheelCenter (the list in SSV) is List.
    ''' </summary>
    Public Enum ViewTypeMode
        WheelLeft = 1
        WheelBottom = 2
        WheelRight = 4
        CD = 5
        Scatterview = 5
        List = 6
        WheelCenter = 6
        Albumn = 7
        Alubmn = 7
        CenterView = 7
        Book = 8
        BookView = 8
        BackLink = 9
        CarouseView = 10
        CenterListView = 11
        ScreenSplitView = 12
        SplitView = 13
    End Enum

    Public mainWIN As Window2
    Public appPath As String = My.Application.Info.DirectoryPath
    Public IniFile As String = Path.Combine(appPath, "TouchShow.ini")
    ''' <summary>The registration code in force ("" while unregistered).</summary>
    Public RegNo As String = ""
    ''' <summary>This machine's code, shown in WinReg.</summary>
    Public Cup As String = ""
    Public ScrW As Double = My.Computer.Screen.Bounds.Width
    Public ScrH As Double = My.Computer.Screen.Bounds.Height

    ''' <summary>Unregistered, at most this many pages are taken from documents.</summary>
    Private Const TrialPages As Integer = 10

    ''' <summary>
    ''' A picture that is a video's snapshot, named after the video ("clip.mp4.png").
    ''' </summary>
    Public Function IsVideoSnapImage(ByVal fn As String) As Boolean
        Select Case Path.GetExtension(Path.GetFileNameWithoutExtension(fn)).ToLower
            Case ".wmv", ".avi", ".asf", ".mp4", ".mpg", ".mpeg", ".dat"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>This machine's code: the 16-character MD5 of the processor id (or machine name).</summary>
    Public Function c啊u啊p啊() As String
        Dim id As String = ""
        Try
            For Each mo As ManagementObject In New ManagementClass("Win32_Processor").GetInstances()
                id = CStr(mo("ProcessorId"))
                Exit For
            Next
        Catch ex As Exception
        End Try
        If String.IsNullOrEmpty(id) Then id = Environment.MachineName
        Return Get_MD5(id)
    End Function

    ''' <summary>
    ''' The stored registration code when WinReg's check accepts it for this machine, else "".
    ''' </summary>
    Public Function get輚() As String
        Dim code As String = GetSettingsA("regcode", "")
        If code <> "" AndAlso WinReg.CodeFits(c啊u啊p啊(), code) Then Return code
        Return ""
    End Function

    ''' <summary>The middle 16 hex digits (upper case) of the MD5 of s.</summary>
    Public Function Get_MD5(ByVal s As String) As String
        Using md5 As MD5 = MD5.Create()
            Dim h As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(s))
            Return BitConverter.ToString(h, 4, 8).Replace("-", "")
        End Using
    End Function

    Public Sub SaveSettingsA(ByVal key As String, ByVal value As String)
        SaveSetting("TouchShow", "A", key, value)
    End Sub

    Public Function GetSettingsA(ByVal key As String, ByVal defaultValue As String) As String
        Return GetSetting("TouchShow", "A", key, defaultValue)
    End Function

    ''' <summary>Registered, any number of pages; unregistered, fewer than TrialPages.</summary>
    Public Function Registed_OK(ByVal count As Integer) As Boolean
        Return RegNo <> "" OrElse count < TrialPages
    End Function
End Module
End Namespace
