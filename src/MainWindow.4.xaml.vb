Imports System.Windows.Media.Animation
Imports System.Windows.Ink
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Threading

Partial Public Class BookViewer

    Inherits Window

End Class
