Imports TouchShow.Utility

Namespace TouchShow
Partial Public Class Window2
    Inherits Microsoft.Surface.Presentation.Controls.SurfaceWindow

End Class
End Namespace
