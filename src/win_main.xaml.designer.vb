Option Strict Off
Option Explicit On

Partial Public Class BookViewer
    Inherits System.Windows.Window
    
    Friend WithEvents textblockLoading As System.Windows.Controls.TextBlock
    
    Friend WithEvents cnvManipulation As System.Windows.Controls.Canvas
    
    Friend WithEvents GridBookControls As System.Windows.Controls.Grid
    
    Friend WithEvents imgCloseBook1 As System.Windows.Controls.Image
    
    Friend WithEvents imgCloseBook2 As System.Windows.Controls.Image
    
    Friend WithEvents borderBookNavigation As System.Windows.Controls.Border
    
    Friend WithEvents imgPreviousPage As System.Windows.Controls.Image
    
    Friend WithEvents imgNextPage As System.Windows.Controls.Image
    
    Friend WithEvents lblBookPageNumber As System.Windows.Controls.Label
    
    Friend WithEvents cnvBackgroundPaper As System.Windows.Controls.Canvas
    
    Friend WithEvents cnvCurtain As System.Windows.Controls.Canvas
    
    Friend WithEvents pathCurtain As System.Windows.Shapes.Path
    
    Friend WithEvents rectOpaque As System.Windows.Media.RectangleGeometry
    
    Friend WithEvents rectTransparent As System.Windows.Media.RectangleGeometry
    
    Friend WithEvents cnvLibraryBack As System.Windows.Controls.Canvas
    
    Friend WithEvents gridGesture As System.Windows.Controls.Grid
    
    Friend WithEvents cnvGesture As System.Windows.Controls.Canvas
    
    Friend WithEvents gridExpandingCircle As System.Windows.Controls.Grid
    
    Friend WithEvents pathExpandingCircleDown As System.Windows.Shapes.Path
    
    Friend WithEvents ellipseExpandingDown As System.Windows.Media.EllipseGeometry
    
    Friend WithEvents pathExpandingCircleRight As System.Windows.Shapes.Path
    
    Friend WithEvents ellipseExpandingRight As System.Windows.Media.EllipseGeometry
    
    Friend WithEvents pathExpandingCircleUp As System.Windows.Shapes.Path
    
    Friend WithEvents ellipseExpandingUp As System.Windows.Media.EllipseGeometry
    
    Friend WithEvents pathExpandingCircleLeft As System.Windows.Shapes.Path
    
    Friend WithEvents ellipseExpandingLeft As System.Windows.Media.EllipseGeometry
    
    Friend WithEvents imgGestureLeft As System.Windows.Controls.Image
    
    Friend WithEvents imgGestureUp As System.Windows.Controls.Image
    
    Friend WithEvents imgGestureRight As System.Windows.Controls.Image
    
    Friend WithEvents imgGestureDown As System.Windows.Controls.Image
    
    Friend WithEvents imgGestureAnimation As System.Windows.Controls.Image
    
    Friend WithEvents inkCanvas As System.Windows.Controls.InkCanvas
    
    Friend WithEvents cnvPlay As System.Windows.Controls.Canvas
    
    Friend WithEvents imgPlay1 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay2 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay3 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay4 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay5 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay6 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay7 As System.Windows.Controls.Image
    
    Friend WithEvents imgPlay8 As System.Windows.Controls.Image
    
    Friend WithEvents cnvLibraryFront As System.Windows.Controls.Canvas
    
    Friend WithEvents cnvLibrary As System.Windows.Controls.Canvas
    
    Friend WithEvents imgLibrary As System.Windows.Controls.Image
    
    Friend WithEvents rectLibrary As System.Windows.Shapes.Rectangle
    
    Friend WithEvents imgResize As System.Windows.Controls.Image
    
    Friend WithEvents imgRotate As System.Windows.Controls.Image
    
    Friend WithEvents cnvEditor As System.Windows.Controls.Canvas
    
    Friend WithEvents cnvPostItOfEditor As System.Windows.Controls.Canvas
    
    Friend WithEvents imgPostItOfEditor As System.Windows.Controls.Image
    
    Friend WithEvents imgPostItContentOfEditor As System.Windows.Controls.Image
End Class
