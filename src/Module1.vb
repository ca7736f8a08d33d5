' Holds program-wide settings and state; module members are reachable unqualified from any code in
' the project.
Imports System.Windows
Imports System.Windows.Ink
Imports Microsoft.Win32


Module Module1
    ''' <summary>
    ''' Built from the named image resource when the module is first initialized.
    ''' </summary>
    Public Splash1 As New SplashScreen("SplashScreen1.png")

    Public ForceEBAKOD As Boolean = True
    Public DisableEditor As Boolean = True
    Public UseOnlineXML As Boolean = True
    Public UseOnlineBook As Boolean = True
    Public StartInEditorMode As Boolean = False
    Public isBookAllowed As Boolean = False

    Public urlBookServer As String = "http://books.example/library/"
    Public urlSelectClass As String = "http://books.example/EBA_Kitap_Sinif_Sec/"
    ''' <summary>
    ''' Has no initializer, so this field and isLoginned start as False.
    ''' </summary>
    Public IgnoreErrors As Boolean
    Public isLoginned As Boolean

End Module
