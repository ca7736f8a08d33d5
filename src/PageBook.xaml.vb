Imports System.Windows
Imports System.Windows.Controls

Partial Public Class BookViewer

    Inherits Window

    ''' <summary>
    ''' WithEvents lets methods of this class attach through Handles clauses. Assigning a new
    ''' object to one of these fields detaches those handlers from the old object and attaches
    ''' them to the new one.
    ''' </summary>
    Friend WithEvents textBlockPostItOfEditor As TextBlock
    Friend WithEvents lblPostItOfEditor As Label
    Friend WithEvents cbType As ComboBox
    Friend WithEvents cbCaption As ComboBox
    Friend WithEvents tbCaption As TextBox
    Friend WithEvents cbImage As ComboBox
    Friend WithEvents tbImage As TextBox
    Friend WithEvents tbText As TextBox
    Friend WithEvents tbAddress As TextBox
    Friend WithEvents btnSaveXMLNodes As Button
    Friend WithEvents btnDeleteXMLNodes As Button
    Friend WithEvents btnExitEditingMode As Button
    Friend WithEvents imgHelpOfImg As Image
    Friend WithEvents imgHelpOfAdress As Image
    Friend WithEvents btnUseCurrentAddress As Button
    Friend WithEvents btnGo As Button
    Friend WithEvents btnGoBack As Button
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
    Friend WithEvents rectFrame As Shapes.Rectangle
    ''' <summary>
    ''' Qualified because VB names are case-insensitive, so a bare Canvas here would resolve to
    ''' the enclosing canvas namespace instead of the WPF control type.
    ''' </summary>
    Friend WithEvents cnvMainMenu As Controls.Canvas
    Friend WithEvents borderMainMenu As Border
    Friend WithEvents gridMainMenu As Grid
    Friend WithEvents imgTitleBar As Image
    Friend WithEvents imgHandAndPen As Image
    Friend WithEvents imgPen As Image
    Friend WithEvents imgTickOfPen As Image
    Friend WithEvents imgEraser As Image
    Friend WithEvents imgTickOfEraser As Image
    Friend WithEvents imgShape As Image
    Friend WithEvents imgTickOfShape As Image
    Friend WithEvents imgClose As Image
    Friend WithEvents imgSettings As Image
    Friend WithEvents GridBookMenu As Grid
End Class
