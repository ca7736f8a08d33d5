Partial Public Class BookViewer
    Inherits System.Windows.Window

End Class
