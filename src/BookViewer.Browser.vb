Imports System.IO
Imports System.Net
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging

Partial Public Class BookViewer
    Inherits System.Windows.Window

#Region "Browser"
    ''' <summary>
    ''' Asks CheckInternetConnectivity and tells the user when there is no connection; the browser
    ''' window is opened only when this returns True.
    ''' </summary>
    Private Function CheckExplorer() As Boolean
        If IgnoreErrors Then On Error Resume Next
        If CheckInternetConnectivity() Then Return True
        MessageBox.Show("İnternet bağlantısı bulunamadı. Lütfen internet bağlantınızı kontrol ediniz.", "Bağlantı yok", MessageBoxButton.OK, MessageBoxImage.Warning)
        Return False
    End Function

    ''' <summary>
    ''' Opens the class selection page, where a book is picked; the browser window then hands the
    ''' book's EBA.xml address to ActivateOnlineBook.
    ''' </summary>
    Private Sub ShowBookSelectionWindow()
        If IgnoreErrors Then On Error Resume Next
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
        OpenBrowser(urlSelectClass)
    End Sub

    ''' <summary>
    ''' Shows the browser window over the whole window, without the editor, at Address. While not
    ''' logged in, an address under ders.eba.gov.tr opens the login page first; the browser goes on
    ''' to the address kept in its Tag once logged in.
    ''' </summary>
    Private Sub OpenBrowser(Address As String)
        If IgnoreErrors Then On Error Resume Next
        tutIsMinimized = isMinimized

        If winBrowser Is Nothing Then
            If CheckExplorer() = False Then Exit Sub
            winBrowser = New EbaBrowserWindow
        End If

        winBrowser.Width = Me.Width
        winBrowser.Height = Me.Height
        winBrowser.Left = 0
        winBrowser.Top = 0
        winBrowser.WebBrowser1.Width = winBrowser.Width
        winBrowser.WebBrowser1.Height = winBrowser.Height
        winBrowser.WebBrowser1.Margin = New Thickness(0, 0, 0, 0)

        isBookPaneVisibleBeforeWebBrowser = (cnvBookPane.Visibility = Visibility.Visible)

        If isLoginned = False And Address.Contains("http://ders.eba.gov.tr/") Then
            winBrowser.WebBrowser1.Source = New Uri("http://giris.eba.gov.tr/EBA_GIRIS/giris.jsp")
        Else
            winBrowser.WebBrowser1.Source = New Uri(Address)
        End If
        winBrowser.WebBrowser1.Tag = New Uri(Address)

        winBrowser.Visibility = Visibility.Visible
        borderKeyPad.Visibility = Visibility.Hidden
        inkCanvas.Visibility = Visibility.Hidden
        isBrowserVisible = True
        winBrowser.Opacity = 1
        Topmost = True

        If winBrowser.Tag = "ContentRendered" Then
            ShowBrowserControls()
        Else
            Mouse.SetCursor(Cursors.Wait)
        End If
    End Sub

    ''' <summary>
    ''' Fades the book out and shows the browser's close buttons in the window's top corners.
    ''' </summary>
    Private Sub ShowBrowserControls()
        If IgnoreErrors Then On Error Resume Next
        AnimationFadeOut(cnvPlay, 300, 1, 0)
        AnimationFadeOut(cnvBookPane, 300, 1, 0)
        imgCloseBrowser1.Margin = New Thickness(0, 0, 0, 0)
        imgCloseBrowser2.Margin = New Thickness(Me.Width - imgCloseBrowser2.Width, 0, 0, 0)
        AnimationFadeIn(borderBrowserControls, 300, 0, 0.7)
    End Sub

    ''' <summary>
    ''' Called once by the browser window when it first renders.
    ''' </summary>
    Public Sub winBrowsersRenderingCompleted()
        If IgnoreErrors Then On Error Resume Next
        ShowBrowserControls()
        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    Public Sub StartLoadingAnimation()
        If IgnoreErrors Then On Error Resume Next
        If RotateTransformOfLoading Is Nothing Then
            RotateTransformOfLoading = New RotateTransform
            imgLoading.RenderTransform = RotateTransformOfLoading
        End If
        imgLoading.Visibility = Visibility.Visible
        ' One turn a second until StopLoadingAnimation removes the animation.
        Dim Turn As New DoubleAnimation(0, 360, New Duration(TimeSpan.FromSeconds(1))) With {.RepeatBehavior = RepeatBehavior.Forever}
        RotateTransformOfLoading.BeginAnimation(RotateTransform.AngleProperty, Turn)
    End Sub

    Public Sub StopLoadingAnimation()
        If IgnoreErrors Then On Error Resume Next
        If RotateTransformOfLoading IsNot Nothing Then RotateTransformOfLoading.BeginAnimation(RotateTransform.AngleProperty, Nothing)
        imgLoading.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Closes the browser and brings back the book and the toolbar state of before it opened.
    ''' </summary>
    Private Sub imgCloseBrowser_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgCloseBrowser1.MouseUp, imgCloseBrowser2.MouseUp
        If IgnoreErrors Then On Error Resume Next
        If tmrEditor IsNot Nothing Then tmrEditor.IsEnabled = False

        isBrowserVisible = False
        If isBookPaneVisibleBeforeWebBrowser Then
            AnimationFadeIn(cnvBookPane, 300, 0, 1)
            AnimationFadeIn(cnvPlay, 300, 0, 1)
            If isBookControlPad Then GridBookMenu.Visibility = Visibility.Visible
        End If
        ' The toolbar toggle sets the ink canvas for the state it brings back.
        If isMinimized <> tutIsMinimized Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)

        ' The fade-out comes last: AnimationFadeOutEnded acts only on the object faded out last,
        ' and for borderBrowserControls it blanks and hides the browser window and the editor.
        AnimationFadeOut(borderBrowserControls, 300, 1, 0)
    End Sub
#End Region

#Region "Book pages"
    ''' <summary>
    ''' Downloads a page without blocking the window. While a download runs, a page change waits
    ''' for it: its completion loads the page that lblBookPageNumber shows by then.
    ''' </summary>
    Private Sub LoadPageFromInternet(FileNameOfBook As String, PageNo As Integer)
        If IgnoreErrors Then On Error Resume Next
        ' Every page load comes here, so the one client is made here, with its handlers attached
        ' once however often a book is opened.
        If webclient1 Is Nothing Then
            webclient1 = New WebClient
            AddHandler webclient1.DownloadProgressChanged, AddressOf webclient1_DownloadProgressChanged
            AddHandler webclient1.DownloadDataCompleted, AddressOf webclient1_DownloadDataCompleted
        End If
        If webclient1.IsBusy Then Exit Sub
        textblockLoading.Text = "Sayfa Yükleniyor"
        textblockLoading.Visibility = Visibility.Visible
        webclient1.DownloadDataAsync(New Uri(FileNameOfBook), PageNo)
    End Sub

    Private Sub webclient1_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        If IgnoreErrors Then On Error Resume Next
        textblockLoading.Text = "Sayfa Yükleniyor %" & e.ProgressPercentage
    End Sub

    Private Sub webclient1_DownloadDataCompleted(sender As Object, e As DownloadDataCompletedEventArgs)
        If IgnoreErrors Then On Error Resume Next
        ' The page changed while this one was downloading: the page shown now is loaded instead.
        If CInt(e.UserState) <> CInt(lblBookPageNumber.Content) Then
            LoadPageFromInternet(FileNameOfBook, CInt(lblBookPageNumber.Content))
            Exit Sub
        End If
        textblockLoading.Visibility = Visibility.Hidden
        If e.Cancelled Or e.Error IsNot Nothing Then Exit Sub

        Dim Page As New BitmapImage
        Page.BeginInit()
        Page.CacheOption = BitmapCacheOption.OnLoad
        Page.StreamSource = New MemoryStream(e.Result)
        Page.EndInit()
        imgBook.Source = Page
    End Sub
#End Region

End Class
