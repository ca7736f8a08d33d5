' Opens a book whose pages are numbered image files, lays out the stacked canvases that show it,
' and moves between its pages. ActivateOfflineBook lets the user pick a page file, reads the page
' size and page range from an XML file in a subfolder beside it, sizes cnvBook, cnvPlay,
' cnvManipulation and inkCanvas so that their margins line up, shows the page and calls
' LoadPostIts. In editing mode it also adds eight edit handles. ChangePage swaps the page image by
' rewriting the number in FileNameOfBook, clears the ink and reapplies the saved scale to every
' layer before loading that page's post-its. IsBookOutOfSight pushes the page back when it drifts
' too far off the window. These methods share PageNoMin, PageNoMax, ScaleRatioOfBook,
' FileNameOfBook, lblBookPageNumber and xmlBook, so ActivateOfflineBook must have run before the
' others.
Imports System
Imports System.Diagnostics
Imports System.IO.IsolatedStorage
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports System.Xml
Imports Microsoft.Win32

Partial Public Class BookViewer
    Inherits Window

#Region "Kitap sonunda durmak için gerekli değişkenler"
#End Region
#Region "Kitap üzerinde düzenleme yapmak için gereken değişkenler"
#End Region

    ''' <summary>
    ''' Every failure inside the outer Try shows a message and leaves the method, so the post-it
    ''' editing handles at the end are added only after a book has loaded completely.
    ''' </summary>
    Private Sub ActivateOfflineBook()
        Try
            ' Any open submenu is closed before the modal file dialog takes over the window.
            If ShownSubMenu IsNot Nothing Then
                CollapseSubMenus()
            End If
            Dim xbook As String
            Dim xbookFolder As String
            'Kitap seçimi için OpenFileDialog ayarlanıyor
            Dim dlg As New OpenFileDialog With {
              .DefaultExt = ".JFIF",
              .Filter = "Kitap Sayfası|*.JFIF",
              .Multiselect = False
            }
            ' The dialog starts in the books folder under the program folder when no path is
            ' remembered yet, or when the last path lies outside that folder. Otherwise
            ' InitialDirectory stays unset and the dialog picks its own start folder.
            If LastBrowsedPath = Nothing Then
                dlg.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & "Kitaplar"
            Else
                If LastBrowsedPath.Contains(AppDomain.CurrentDomain.BaseDirectory & "Kitaplar") = False Then
                    dlg.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & "Kitaplar"
                End If
            End If
            Mouse.SetCursor(Cursors.Arrow)
            ' If the user cancels the dialog, the method returns before any book state or layout
            ' has changed.
            Dim result? As Boolean = dlg.ShowDialog()

            ' Kullanıcı bir kitap seçmişse kitabın gösterimi hazırlanıyor
            If result <> True Then Exit Sub
            ScaleRatioOfBook = 1.0 'Kitap büyütülmemiş hali

            isBookPaneVisibleBeforeWebBrowser = True ' Kitap seçildiğinde WebView gözüksün
            LastBrowsedPath = dlg.FileName 'Seçilen kitap kütüphaneye hatırlanıyor
            xbook = dlg.SafeFileName
            ' This is the folder with its trailing backslash. For a path ending in \12.JFIF it
            ' keeps everything before 12.JFIF, so later concatenations such as & "EBA\EBA.xml"
            ' need no separator.
            xbookFolder = LastBrowsedPath.Substring(0, LastBrowsedPath.Length - (dlg.SafeFileName.Length))

            'Eğer kullanıcı "Yeni Kitap İndir" die eba internet sayfasından yeni kitap indirmek isteyebilir
            If xbook = "Yeni Kitap İndir.JFIF" Then
                ' Choosing this special file opens an external web page through the shell and then
                ' calls the hand/pen handler instead of loading a book.
                Process.Start("http://www.eba.gov.tr/ekitap/fatihkalem")
                imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
                Exit Sub
            End If

            'Open'daki değişken önbelleğe geçiriliyor
            FolderPathOfBook = LastBrowsedPath.Substring(0, LastBrowsedPath.Length - xbook.Length)

            Dim xmlKitap As New XmlDocument
            ' With no resolver, Load does not fetch external entities or DTDs that the book file
            ' might reference.
            xmlKitap.XmlResolver = Nothing
            Try
                ' If the info file is missing or malformed, the method stops here, before any
                ' canvas has been resized.
                xmlKitap.Load(xbookFolder & "EBA\EBA.xml")
            Catch ex As Exception
                MessageBox.Show("Kitap bilgilerini içeren dosya bulunamadı. Lütfen kitabı yeniden yükleyiniz.", "Kitap bilgilerine ulaşılamadı.", MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End Try
            Dim rootBook As XmlNode = xmlKitap.SelectSingleNode("/Kitap")
            ' If this attribute or any of the attributes read below is missing, GetNamedItem
            ' returns Nothing and the outer Catch reports the error.
            Dim BookName As String = rootBook.Attributes.GetNamedItem("Adi").Value.ToString 'Kitabın adı çekiliyor

            imgBook.Height = Me.Height - 80
            ' The page is as tall as the window minus 80 and keeps the ratio Genislik/Yukseklik.
            ' For example, a 1080 high window with 800 and 1000 gives a page 1000 high and 800
            ' wide. The slash makes this a floating-point division.
            imgBook.Width = imgBook.Height * ((CType(rootBook.Attributes.GetNamedItem("Genislik").Value.ToString, Integer) / CType(rootBook.Attributes.GetNamedItem("Yukseklik").Value, Integer)))

            'Kitabın kontrol edileceği sayfalar ayarlanıyor
            PageNoMin = rootBook.Attributes.GetNamedItem("BaslangicNO").Value.ToString
            PageNoMax = rootBook.Attributes.GetNamedItem("BitisNO").Value.ToString

            'Eğer kitap düzenleme modu kullanılabiliyorsa
            If DisableEditor = False Then
                'Eğer kitap düzenlemek amacıyla açıyorsa program
                If xbook.ToString.Contains("Kitabı Düzenle") Then
                    'Eğer kitap Program_Files klasörlerinde ise ve yönetici ayrıcalığı yoksa
                    If LastBrowsedPath.Contains(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)) Or LastBrowsedPath.Contains(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)) Then
                        If IsAdministrator() = False Then
                            MessageBox.Show("Kitabı düzenleyebilmek için programın yönetici olarak çalıştırılması gerekmektedir. Program şimdi kapatılacak ve sizden yönetici izni isteyip tekrar açılacaktır. Lütfen gelecek ekranda onay veriniz.", "İzin gerekli", MessageBoxButton.OK, MessageBoxImage.Warning)
                            ' If the restart as administrator succeeds, End stops this process.
                            ' Otherwise the method returns without opening the book.
                            If RestartProgramAsAdministrator() = True Then End
                            Exit Sub
                        End If
                    End If
                    ' The marker file is not a page, so the first page file, named after
                    ' PageNoMin, is loaded in its place.
                    xbook = PageNoMin.ToString + ".JFIF"
                    LastBrowsedPath = xbookFolder & xbook
                    isPostItEditingEnabled = True
                End If
            Else
                'Eğer kitap düzenleme modu kullanılmıyorsa ve açılan dosya sayfa numarası içermiyorsa
                If Text.RegularExpressions.Regex.IsMatch(xbook.Substring(0, xbook.Length - 5), "^\d+$") = False Then
                    MessageBox.Show("Kitap uygun formatta değil.")
                    Exit Sub
                End If
            End If
            ' ChangePage derives every later page path from FileNameOfBook.
            FileNameOfBook = LastBrowsedPath
            ClearCanvas()
            '------------KİTAP BOYUTU AYARLAMA-------------
#Region "Kitap boyutu ayarlanıyor"
            cnvBookPane.Width = Me.Width
            cnvBookPane.Height = Me.Height
            cnvBookPane.Visibility = Visibility.Visible
            ' cnvBook is three times the window in both directions and centred on it. A 1920x1080
            ' window gives 5760x3240 at margin (-1920,-1080), the same margin that ChangePage sets
            ' with -Me.Width and -Me.Height.
            cnvBook.Width = cnvBookPane.Width * 3
            cnvBook.Height = cnvBookPane.Height * 3
            cnvBook.Margin = New Thickness((Me.Width - cnvBook.Width) / 2, (Me.Height - cnvBook.Height) / 2, 0, 0)
            ScaleRatioOfBook = 1.0 'Kitap ilk yandığı büyüklükte
            ' A fresh transform drops any zoom or move left over from the previous book.
            cnvBook.RenderTransform = New MatrixTransform

            'Kitap üzerinde ek işlem yapılması gerekirse kolay olması için bir grid katmanı ekleniyor
            cnvPlay.Width = cnvBook.Width
            cnvPlay.Height = cnvBook.Height
            cnvPlay.Margin = cnvBook.Margin
            cnvPlay.RenderTransform = New MatrixTransform
            cnvPlay.Visibility = Visibility.Visible
#End Region
            '------------KİTAP KONTROL PANELİ AYARLAMALARI-------------
            If isBookControlPad = True Then
                If isMinimized = True Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
                GridBookMenu.Visibility = Visibility.Visible
                cnvManipulation.Visibility = Visibility.Collapsed
            Else
                If isMinimized = False Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
                GridBookControls.Visibility = Visibility.Visible
                ' Only when FirstStylusDeviceID is -2 is the drag layer shown. Any other value
                ' keeps it collapsed.
                If FirstStylusDeviceID <> -2 Then
                    cnvManipulation.Visibility = Visibility.Collapsed
                Else
                    cnvManipulation.Visibility = Visibility.Visible
                End If
            End If
#Region "Kitap kapama tuşunun yeri ayarlanıyor"
            imgCloseBook1.Margin = New Thickness(0, 0, 0, 0)
            imgCloseBook2.Margin = New Thickness(Me.Width - imgCloseBook2.Width, 0, 0, 0)
#End Region
#Region "Sayfa numarasını gösteren etiketin yeri ayarlanıyor"
            ' The page-number bar is centred horizontally and placed 10 pixels above the window's
            ' bottom edge.
            borderBookNavigation.Margin = New Thickness((Me.Width - borderBookNavigation.Width) / 2, Me.Height - borderBookNavigation.Height - 10, 0, 0)
#End Region

            '------------KİTAP ÇİZİM NOKTALARI AYARLAMALARI-------------
            cnvManipulation.Width = cnvBook.Width
            cnvManipulation.Height = cnvBook.Height
            cnvManipulation.Margin = cnvBook.Margin
            cnvManipulation.RenderTransform = New MatrixTransform
            inkCanvas.RenderTransform = New MatrixTransform
            'Çizimlerin üzerine taşınabilmesi için z harekelerinin rahat yapılabileceği kadar büyük yapılıyor ve ortası sabitleniyor.
            inkCanvas.Width = cnvBook.Width * 6
            inkCanvas.Height = cnvBook.Height * 6
            inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - ((inkCanvas.Width - cnvBook.Width) / 2), cnvBook.Margin.Top - ((inkCanvas.Height - cnvBook.Height) / 2), 0, 0)
            Dim MatrixTransform1 As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
            Dim Matrix1 As Matrix = If(MatrixTransform1 Is Nothing, Matrix.Identity, MatrixTransform1.Matrix)
            Matrix1.ScaleAt(1 / 6, 1 / 6, inkCanvas.Width / 2, inkCanvas.Height / 2)
            inkCanvas.RenderTransform = New MatrixTransform(Matrix1)
            ' ChangePage makes the same two calls after it resets the ink transform.
            ChangeInkSize(0)
            ChangeEraserSize()

            'Sayfa numarası ekrana yazılıyor
            Dim FileNameParts() As String = Text.RegularExpressions.Regex.Split(xbook, ".JFIF")
            lblBookPageNumber.Content = FileNameParts(0)
            lblBookPageNumber2.Content = FileNameParts(0)

            ' Opening a book switches an active eraser back to the pen.
            If DrawState = DrawStateEnum.Eraser Then
                ActivatePen()
            End If

            cnvCurtain.Visibility = Visibility.Collapsed
            cnvBackgroundPaper.Visibility = Visibility.Collapsed

            '------------KİTABI YERLEŞTİRME-------------
            ' Kitap ayarlamaları, görselin konumunu etkiliyor. Bu görselin konumunu sonra yapmak gerekiyor.
            'Kitap yerleştiriliyor
            imgBook.Source = New BitmapImage(New Uri(LastBrowsedPath))
            ' This margin centres the page inside cnvBook, so imgBook's size must already be set.
            imgBook.Margin = New Thickness((cnvBook.Width - imgBook.Width) / 2, (cnvBook.Height - imgBook.Height) / 2, 0, 0)

            '------------POSTIT AYARLAMALARI-------------
#Region "PostItler ayarlanıyor"
            xmlBook = New XmlDocument  'Kitaptaki PostIt'ler için parametreleri tutan xml dosyasını okur
            xmlBook.XmlResolver = Nothing
            ' Post-it data comes from the book server when UseOnlineXML is set and from the book's
            ' own folder otherwise. An online failure aborts with a warning.
            If UseOnlineXML = True Then
                Try
                    xmlBook.Load(urlBookServer & BookName & "/EBA/" & BookName & ".xml")
                Catch ex As Exception
                    MessageBox.Show("Kitap bilgilerini içeren dosya internetten indirilemedi. Lütfen internet bağlantınızı ve EBA sunucularına erişiminiz olduğunu kontrol ediniz.", "Kitap bilgileri indirilemedi.", MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End Try
            Else
                PathOfXmlBookForEditor = xbookFolder & "EBA/" & BookName & ".xml"
                ' A failure here leaves through the outer Catch, which tells the user, with the
                ' whole error in DebugMode.
                xmlBook.Load(PathOfXmlBookForEditor)
            End If
            ' LoadPostIts needs xmlBook and the page label, which are both set above.
            LoadPostIts()
#End Region

#Region "Kitap düzenleme açık ise yeni post-it'ler eklenebilir"
        Catch ex As Exception
            ' In DebugMode the user sees the full exception text instead of the general warning.
            If DebugMode = True Then MessageBox.Show(ex.ToString) Else MessageBox.Show("Kitap bilgileri okunamadı. Lütfen kitabı yeniden yükleyiniz.", "Kitap bilgilerine ulaşılamadı.", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End Try
        If isPostItEditingEnabled Then
            'Önceki post-it'ler saklanıyor
            For Each ChildItem As Object In cnvPlay.Children
                If TypeOf ChildItem Is Image Then
                    If ChildItem.Name.Contains("PostItSetting") Then ChildItem.Visibility = Visibility.Collapsed
                End If
            Next

            ' The array has indexes 0 to 8. Index 0 stays empty, so the handles are numbered 1 to
            ' 8 as in their names.
            Dim imgPostItSettings(8) As Image
            For FirstIndex = 1 To 8
                imgPostItSettings(FirstIndex) = New Image With {
                  .Source = imgEditPostIt.Source,
                  .VerticalAlignment = Windows.VerticalAlignment.Top,
                  .HorizontalAlignment = Windows.HorizontalAlignment.Left,
                  .Width = imgBook.Height * 0.05,
                  .Height = imgBook.Height * 0.05,
                  .Opacity = 0.3,
                  .Visibility = Visibility.Visible,
                  .Name = "PostItSetting" & FirstIndex.ToString
                }
                'Resim cnvPlay katmanına ekleniyor
                cnvPlay.Children.Add(imgPostItSettings(FirstIndex))
                RenderOptions.SetBitmapScalingMode(imgPostItSettings(FirstIndex), BitmapScalingMode.HighQuality)
                ' Each handle's size is 5% of the page height, and every handle uses the same
                ' MouseUp handler.
                AddHandler imgPostItSettings(FirstIndex).MouseUp, AddressOf imgEditPostIt_MouseUp
            Next
            ' Handles 1-4 sit on the page's left edge and handles 5-8 on its right edge, at 5%,
            ' 30%, 55% and 80% of its height, each centred on its point. With a page 1000 high, a
            ' handle is 50 wide and handle 2's top is the page top + 300 - 25.
            imgPostItSettings(1).Margin = New Thickness(CType(imgBook.Margin.Left - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.05) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(2).Margin = New Thickness(CType(imgBook.Margin.Left - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.3) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(3).Margin = New Thickness(CType(imgBook.Margin.Left - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.55) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(4).Margin = New Thickness(CType(imgBook.Margin.Left - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.8) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(5).Margin = New Thickness(CType(imgBook.Margin.Left + (imgBook.Width) - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.05) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(6).Margin = New Thickness(CType(imgBook.Margin.Left + (imgBook.Width) - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.3) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(7).Margin = New Thickness(CType(imgBook.Margin.Left + (imgBook.Width) - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.55) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)
            imgPostItSettings(8).Margin = New Thickness(CType(imgBook.Margin.Left + (imgBook.Width) - (imgPostItSettings(1).Width * 0.5), Integer), CType(imgBook.Margin.Top + (imgBook.Height * 0.8) - (imgPostItSettings(1).Height * 0.5), Integer), 0, 0)

            ' While editing, the window no longer stays above other windows.
            Me.Topmost = False
        End If
#End Region
    End Sub

#Region "Sayfa değiştirme güvenli sezgisel geçiş ile yapıldıkdan sonra kitaabı programda yazılmış boyuta geri döndürmek için gerekli olan iki prosedür"
    ''' <summary>
    ''' When IgnoreErrors is set, any error jumps to the Message label and the page change silently
    ''' stops partway. A page outside PageNoMin..PageNoMax is ignored; with PageNoMax 200, a request
    ''' for 201 changes nothing.
    ''' </summary>
    Private Sub ChangePage(PageNo As Integer)
        If IgnoreErrors Then On Error GoTo Message 'Bir sorun olduğunda atlamak için
        If PageNo > PageNoMax Or PageNo < PageNoMin Then Exit Sub 'Başlangıç sayfasından önce veya kitap son sayfasından sonrasına geçilmeye çalışılıyorsa iptal et.

        '-------------BİLGİSAYAR DEPOLAMALI YÖNTEM-------------
        Dim PathParts() As String = System.Text.RegularExpressions.Regex.Split(FileNameOfBook, lblBookPageNumber.Content & ".JFIF")
        FileNameOfBook = PathParts(0) & PageNo & ".JFIF"
        ' Online books load through LoadPageFromInternet, and local ones read the image file
        ' directly.
        If UseOnlineBook Then
            LoadPageFromInternet(FileNameOfBook, PageNo)
        Else
            imgBook.Source = New BitmapImage(New Uri(FileNameOfBook))
        End If

        lblBookPageNumber.Content = PageNo.ToString()
        lblBookPageNumber2.Content = PageNo.ToString()

        'Yazıları sil
        cnvBookPane.Tag = "LetClearingOfStrokes"
        ClearCanvas()
        cnvBookPane.Tag = ""
        cnvCurtain.Visibility = Visibility.Collapsed
        cnvBackgroundPaper.Visibility = Visibility.Collapsed


        '------------KİTABI YERLEŞTİRME-------------
        'Kitap boyutunu sayfa geçişi boyunca değiştirmiyorum
        cnvBook.RenderTransform = New MatrixTransform
        cnvPlay.RenderTransform = New MatrixTransform
        ' This margin is the same centring that ActivateOfflineBook gives the triple-size cnvBook.
        cnvBook.Margin = New Thickness(-Me.Width, -Me.Height, 0, 0)
        cnvPlay.Margin = cnvBook.Margin
        ' The zoom is kept across pages but capped at 3.
        If ScaleRatioOfBook > 3 Then ScaleRatioOfBook = 3 'Eğer kitap 3 kattan fazla büyütülmüş ise geri büyüklüğüne döndür
        Dim MatrixTransform1 As MatrixTransform = TryCast(cnvBook.RenderTransform, MatrixTransform)
        Dim Matrix1 As Matrix = If(MatrixTransform1 Is Nothing, Matrix.Identity, MatrixTransform1.Matrix)
        ' The scale point is cnvBook's horizontal centre at the height of the page's top, so a
        ' zoomed page grows sideways from its middle and downward from its top. With
        ' ScaleRatioOfBook 2, the page's top edge stays in place.
        Matrix1.ScaleAt(ScaleRatioOfBook, ScaleRatioOfBook, cnvBook.Width / 2, imgBook.Margin.Top)
        cnvBook.RenderTransform = New MatrixTransform(Matrix1)
        cnvPlay.RenderTransform = New MatrixTransform(Matrix1)
        ' The manipulation layer follows the book in both modes, so a switch from the control pad
        ' to dragging starts from the page's place.
        cnvManipulation.RenderTransform = New MatrixTransform(Matrix1)
        cnvManipulation.Width = cnvBook.Width
        cnvManipulation.Height = cnvBook.Height
        cnvManipulation.Margin = cnvBook.Margin

        '------------KİTAP ÇİZİM NOKTALARI AYARLAMALARI-------------
        'Kaleme göre büyüklüğü ayarla
        inkCanvas.RenderTransform = New MatrixTransform
        Dim MatrixTransform2 As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
        Dim Matrix2 As Matrix = If(MatrixTransform2 Is Nothing, Matrix.Identity, MatrixTransform2.Matrix)
        Matrix2.ScaleAt(1 / 6, 1 / 6, inkCanvas.Width / 2, inkCanvas.Height / 2)
        inkCanvas.RenderTransform = New MatrixTransform(Matrix2)

        Dim MatrixTransform3 As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
        Dim Matrix3 As Matrix = If(MatrixTransform3 Is Nothing, Matrix.Identity, MatrixTransform3.Matrix)
        ' inkCanvas coordinates are offset from cnvBook's by half the size difference, so that
        ' offset is added to the page top. The ink then scales about the same screen point as the
        ' book.
        Matrix3.ScaleAt(ScaleRatioOfBook, ScaleRatioOfBook, inkCanvas.Width / 2, imgBook.Margin.Top + ((inkCanvas.Height - cnvBook.Height) / 2))
        inkCanvas.RenderTransform = New MatrixTransform(Matrix3)

        ' The ink canvas is recentred on cnvBook with the same formula used when the book opened.
        inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - ((inkCanvas.Width - cnvBook.Width) / 2), cnvBook.Margin.Top - ((inkCanvas.Height - cnvBook.Height) / 2), 0, 0)
        ChangeInkSize(0)
        ChangeEraserSize()

        ' Post-its are loaded after the label shows the new page, because LoadPostIts picks its
        ' XML node from that label.
        LoadPostIts()
        Exit Sub
Message:
    End Sub
    ''' <summary>
    ''' Checks the page corners in screen coordinates. If the page's left or top edge is more than
    ''' 200 from the window's right or bottom, or its right or bottom edge lies within 200 of the
    ''' left or top, cnvBook's margin shifts by the excess. For example, a left edge at 1800 in a
    ''' 1920 wide window is 80 past 1720, so the margin moves 80 to the left. The result is True
    ''' when anything moved.
    ''' </summary>
    Private Function IsBookOutOfSight() As Boolean
        If IgnoreErrors Then On Error Resume Next
        Dim BookCorner As Point
        Dim IsBookMoved As Boolean = False
        BookCorner = imgBook.PointToScreen(New Point(0, 0))
        If BookCorner.X > Me.Width - 200 Then
            cnvBook.Margin = New Thickness(cnvBook.Margin.Left - (BookCorner.X - (Me.Width - 200)), cnvBook.Margin.Top, 0, 0)
            IsBookMoved = True
        End If
        BookCorner = imgBook.PointToScreen(New Point(0, 0))
        If BookCorner.Y > Me.Height - 200 Then
            cnvBook.Margin = New Thickness(cnvBook.Margin.Left, cnvBook.Margin.Top - (BookCorner.Y - (Me.Height - 200)), 0, 0)
            IsBookMoved = True
        End If
        BookCorner = imgBook.PointToScreen(New Point(imgBook.Width, 0))
        If BookCorner.X < 200 Then
            cnvBook.Margin = New Thickness(cnvBook.Margin.Left + (200 - BookCorner.X), cnvBook.Margin.Top, 0, 0)
            IsBookMoved = True
        End If
        BookCorner = imgBook.PointToScreen(New Point(0, imgBook.Height))
        If BookCorner.Y < 200 Then
            cnvBook.Margin = New Thickness(cnvBook.Margin.Left, cnvBook.Margin.Top + (200 - BookCorner.Y), 0, 0)
            IsBookMoved = True
        End If
        ' Only after a move are the ink, play and drag layers realigned, with the same margin
        ' formulas as at open.
        If IsBookMoved = True Then
            inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - ((inkCanvas.Width - cnvBook.Width) / 2), cnvBook.Margin.Top - ((inkCanvas.Height - cnvBook.Height) / 2), 0, 0)
            cnvPlay.Margin = cnvBook.Margin
            cnvManipulation.Margin = cnvBook.Margin
        End If
        Return IsBookMoved
    End Function
#End Region

    ''' <summary>
    ''' Hides what the last page placed: canvases in cnvBook, and images in cnvPlay except the edit
    ''' handles while editing is on. These are collapsed, not removed. Then each PostIt child of the
    ''' current page's node, such as /Kitap/Sayfa12 for page 12, goes to PlacePostIt with six
    ''' attributes. With no node for the page, nothing is placed. With IgnoreErrors, a PostIt
    ''' missing an attribute is skipped by Resume Next.
    ''' </summary>
    Private Sub LoadPostIts()
        Dim PostItNode As XmlNode
        If IgnoreErrors = True Then On Error Resume Next
        'Kitap sayfasındaki önceki canvaslar gizleniyor
        For Each ChildItem As Object In cnvBook.Children
            If TypeOf ChildItem Is Controls.Canvas Then
                ChildItem.Visibility = Visibility.Collapsed
            End If
        Next
        For Each ChildItem As Object In cnvPlay.Children
            If TypeOf ChildItem Is Image Then
                If isPostItEditingEnabled = False Then
                    ChildItem.Visibility = Visibility.Collapsed
                Else
                    If ChildItem.Name.Contains("PostItSetting") = False Then ChildItem.Visibility = Visibility.Collapsed
                End If
            End If
        Next

        PostItNode = xmlBook.SelectSingleNode("/Kitap/Sayfa" + lblBookPageNumber.Content)
#Region "Önceki yerleştirilmiş postitler siliniyor, post-it'lerin herşeyi burada düzleniyle yerleştiriliyor."
        If PostItNode IsNot Nothing Then
            Dim PostItNodes As XmlNodeList = PostItNode.SelectNodes("PostIt")
            For Each SinglePostItNode As XmlNode In PostItNodes
                PlacePostIt(SinglePostItNode.Attributes.GetNamedItem("Tipi").Value, SinglePostItNode.Attributes.GetNamedItem("YerlesimYeri").Value, SinglePostItNode.Attributes.GetNamedItem("Basligi").Value, SinglePostItNode.Attributes.GetNamedItem("Resmi").Value, SinglePostItNode.Attributes.GetNamedItem("Metni").Value, SinglePostItNode.Attributes.GetNamedItem("Adresi").Value)
            Next
        End If
#End Region
    End Sub

End Class
