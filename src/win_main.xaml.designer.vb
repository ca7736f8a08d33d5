Option Strict Off
Option Explicit On

Partial Public Class BookViewer
    Inherits System.Windows.Window
    
    Friend WithEvents cnvLibraryFront As System.Windows.Controls.Canvas
    
End Class
