Partial Public Class BookViewer
    Inherits System.Windows.Window

#Region "Properties"
#End Region

End Class
