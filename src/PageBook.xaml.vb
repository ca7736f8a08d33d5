Imports System.Windows
Imports System.Windows.Controls

Partial Public Class BookViewer

    Inherits Window

    Friend WithEvents btn7 As Button
    Friend WithEvents btnOKOfKeyPad As Button
    Friend WithEvents btn0 As Button
    Friend WithEvents btn3 As Button
    Friend WithEvents btn2 As Button
    Friend WithEvents btn6 As Button
    Friend WithEvents btn5 As Button
    Friend WithEvents btn9 As Button
    Friend WithEvents btn8 As Button
    Friend WithEvents btn1 As Button
    Friend WithEvents btn4 As Button
    Friend WithEvents btnBackSpace As Button
    Friend WithEvents imgCloseKeyPad As Image
End Class
