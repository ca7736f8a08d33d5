Option Strict Off
Option Explicit On

Partial Public Class BookViewer
    Inherits System.Windows.Window
    
    Friend WithEvents imgPlay1 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay2 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay3 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay4 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay5 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay6 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay7 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay8 As System.Windows.Controls.Image
    
    Friend WithEvents cnvLibraryFront As System.Windows.Controls.Canvas
    
End Class
