Namespace TouchShow
''' <summary>The application: starts Window2 (StartupUri) and holds the shared picture imgsVideo.</summary>
Partial Public Class App
    Inherits System.Windows.Application
End Class
End Namespace
