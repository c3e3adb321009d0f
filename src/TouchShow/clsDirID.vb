Imports System.IO
Imports PDFLibNet

Namespace TouchShow
''' <summary>
''' Dir : dirID
''' </summary>
Public Class clsDirID
    ''' <summary>
    ''' 路径
    ''' </summary>
    Public Property dirPath As DirectoryInfo
    ''' <summary>
    ''' 目录ID
    ''' </summary>
    Public Property dirID As Short
End Class


End Namespace
