Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation

Public Class EbaBrowserWindow
    Private winMain As canvas.BookViewer
    ''' <summary>
    ''' Gets the WPF WebBrowser's private "_axIWebBrowser2" field by reflection and sets the Silent
    ''' property on the object it holds through a late-bound call. If the field is missing, or has
    ''' no value yet, the method returns without doing anything.
    ''' </summary>
    Public Sub HideScriptErrors(wb As WebBrowser, hide As Boolean)

        If IgnoreErrors = True Then On Error Resume Next

        Dim fi = GetType(WebBrowser).GetField("_axIWebBrowser2", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        If fi Is Nothing Then Return
        Dim o = fi.GetValue(wb)
        If o Is Nothing Then Return
        o.GetType().InvokeMember("Silent", System.Reflection.BindingFlags.SetProperty, Nothing, o,
             New Object() {hide})
    End Sub

    ''' <summary>
    ''' Silent is set again on each navigation, as well as on Loaded. If the underlying object did
    ''' not exist on an earlier call, that call had no effect, so repeating it here covers that
    ''' case.
    ''' </summary>
    Private Sub WebBrowser1_Navigated(sender As Object, e As NavigationEventArgs) Handles WebBrowser1.Navigated
        If IgnoreErrors = True Then On Error Resume Next
        HideScriptErrors(WebBrowser1, True)
        ' This animation is stopped in LoadCompleted once a page with a Source finishes loading.
        winMain.StartLoadingAnimation()
    End Sub

    Private Sub WebBrowser1_Loaded(sender As Object, e As RoutedEventArgs) Handles WebBrowser1.Loaded
        If IgnoreErrors = True Then On Error Resume Next
        HideScriptErrors(WebBrowser1, True)
    End Sub

    Private Sub WebBrowser1_LoadCompleted(sender As Object, e As NavigationEventArgs) Handles WebBrowser1.LoadCompleted

        If IgnoreErrors = True Then On Error Resume Next
        If WebBrowser1.Source Is Nothing Then Exit Sub
        winMain.StopLoadingAnimation()
        If DisableEditor = False Then
            ' tbAddress.Tag keeps the URI string of the last completed page, but only while the
            ' editor is enabled.
            winMain.tbAddress.Tag = e.Uri.ToString
        End If

        ' Until isLoginned is set, each completed page drives the login sequence. The portal root
        ' redirects to the Meb page. A proxy URL marks the login as done and sends the browser to
        ' the address stored in WebBrowser1.Tag.
        If isLoginned = False Then
            If WebBrowser1.Source.ToString = "http://www.eba.gov.tr/" Then
                WebBrowser1.Source = New Uri("http://ders.eba.gov.tr/Meb")
            ElseIf WebBrowser1.Source.ToString.Contains("http://ders.eba.gov.tr/proxy/") Then
                isLoginned = True
                WebBrowser1.Source = New Uri(WebBrowser1.Tag.ToString)
            End If
        End If

    End Sub

    Private Sub BrowserWindow_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        If IgnoreErrors = True Then On Error Resume Next
        ' The window's Tag acts as a one-shot flag, so winBrowsersRenderingCompleted runs only on
        ' the first ContentRendered.
        If Not Tag = "ContentRendered" Then
            winMain.winBrowsersRenderingCompleted()
            Tag = "ContentRendered"
        End If
    End Sub

    Private Sub WebBrowser1_Navigating(sender As Object, e As NavigatingCancelEventArgs) Handles WebBrowser1.Navigating
        If IgnoreErrors = True Then On Error Resume Next
        If e.Uri Is Nothing Then Exit Sub
        ' With ForceEBAKOD on, navigation to any of the three listed login actions is cancelled
        ' and MessageWindow is shown modally. The EBA.xml check below still runs.
        If ForceEBAKOD = True Then
            If e.Uri = New Uri("http://giris.eba.gov.tr/EBA_GIRIS/GirisAction?actionName=teacherLoginAction") Or
               e.Uri = New Uri("http://giris.eba.gov.tr/EBA_GIRIS/GirisAction?actionName=eokulLoginAction") Or
                   e.Uri = New Uri("http://giris.eba.gov.tr/EBA_GIRIS/GirisAction?actionName=aolLoginAction") Then

                e.Cancel = True
                Dim winMsg As New MessageWindow()
                winMsg.ShowDialog()

            End If
        End If
        Dim loc As String
        loc = e.Uri.ToString
        ' A URI ending in "EBA.xml" is handed to ActivateOnlineBook instead of being loaded. The
        ' browser's Tag is then set to "EBA.xml".
        If (loc.Substring(loc.Length - 7, 7) = "EBA.xml" And WebBrowser1.Tag IsNot "EBA.xml") Then
            winMain.ActivateOnlineBook(loc)
            WebBrowser1.Tag = "EBA.xml"
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Keeps the open window named "MainWindow" as winMain for the handlers above. If no such
    ''' window exists, winMain stays Nothing.
    ''' </summary>
    Private Sub BrowserWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        For Each win As Window In Application.Current.Windows
            If win.Name = "MainWindow" Then
                winMain = win
                Exit For
            End If
        Next

    End Sub


End Class
