Imports System.Windows
Imports System.Windows.Ink
Imports System.Xml.Serialization
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Threading
Imports System.Timers

Partial Public Class BookViewer
    Inherits Window

    Friend WithEvents imgQuatenoPen As Image

End Class
