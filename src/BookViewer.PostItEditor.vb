' Runs the note editor that sits beside an embedded browser window. Clicking a note slot opens the
' editor pane, loads that slot's stored note from the book XML into the text boxes, and points the
' browser at the note's address. Edits to the caption, text and image boxes update a preview note
' laid out by LayOutPostIt, while a two-second timer pulls newly copied clipboard text into the
' image box and rechecks the image file. Save and delete write the page's PostIt elements to disk,
' then close the browser and redraw the page through ChangePage; the slot number kept in
' cnvPostItOfEditor.Tag links the opening, saving and deleting steps.
Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Threading
Imports System.Windows.Ink
Imports System.Windows.Media.Imaging
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.IO
Imports System.Xml
Imports System.Windows.Controls.Primitives
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Diagnostics
Imports System.Windows.Media.Effects
Imports System.Windows.Threading.DispatcherPriority
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Media.Color
Imports System.Runtime.InteropServices.Marshal
Partial Public Class BookViewer
    Inherits System.Windows.Window

#Region "PostIt"
    Private Sub imgEditPostIt_MouseUp(sender As Object, e As MouseButtonEventArgs)
        Try
            ' The current minimized state is copied into tutIsMinimized before the browser takes
            ' over the screen.
            tutIsMinimized = isMinimized

            If winBrowser Is Nothing Then
                ' If CheckExplorer returns False, the handler leaves before any browser window is
                ' created, and the editor stays closed.
                If CheckExplorer() = False Then Exit Sub
                winBrowser = New EbaBrowserWindow
                ' Source and Tag both start on a blank page, and Tag keeps the Uri most recently
                ' asked for.
                winBrowser.WebBrowser1.Source = New Uri("about:blank")
                winBrowser.WebBrowser1.Tag = New Uri("about:blank")
            End If

            ' The browser fills the part of the window to the left of the editor pane: a window
            ' 1600 wide with a 500-wide editor gives a browser 1100 wide at the top-left corner.
            winBrowser.Width = Me.Width - cnvEditor.Width
            winBrowser.Height = Me.Height
            winBrowser.Left = 0
            winBrowser.Top = 0

            winBrowser.WebBrowser1.Width = winBrowser.Width
            winBrowser.WebBrowser1.Height = winBrowser.Height
            winBrowser.WebBrowser1.Margin = New Thickness(0, 0, 0, 0)

            Topmost = True
            ' Records whether the book pane was showing before the browser covered it.
            If cnvBookPane.Visibility = Visibility.Visible Then
                isBookPaneVisibleBeforeWebBrowser = True
            Else
                isBookPaneVisibleBeforeWebBrowser = False
            End If
            winBrowser.Visibility = Windows.Visibility.Visible
            borderKeyPad.Visibility = Windows.Visibility.Hidden
            inkCanvas.Visibility = Windows.Visibility.Hidden
            isBrowserVisible = True

            winBrowser.Opacity = 1
            Topmost = True

            AnimationFadeIn(cnvEditor, 100, 0, 1)

            ' The play and book panes fade out and the browser controls fade in only when the
            ' browser window's Tag reads "ContentRendered"; until then the user sees a wait
            ' cursor.
            If winBrowser.Tag = "ContentRendered" Then
                AnimationFadeOut(cnvPlay, 300, 1, 0)
                AnimationFadeOut(cnvBookPane, 300, 1, 0)
                imgCloseBrowser1.Margin = New Thickness(0, 0, 0, 0)
                ' The second close button's right edge meets the window's right edge.
                imgCloseBrowser2.Margin = New Thickness(Me.Width - imgCloseBrowser2.Width, 0, 0, 0)
                AnimationFadeIn(borderBrowserControls, 300, 0, 0.7)
            Else
                Mouse.SetCursor(Cursors.Wait)
            End If


            ' The canvas is cleared before the editor is filled for the chosen slot.
            ClearCanvas()
            Dim nameOfPostIt As String
            nameOfPostIt = sender.Name.ToString

            ' The slot number is the last character of the clicked element's name, converted to
            ' Integer by the implicit conversion that Option Strict Off allows; a name ending in 4
            ' gives slot 4, so only the digits 0 to 9 can tell slots apart.
            Dim positionOfPostIt As Integer = nameOfPostIt.Substring(nameOfPostIt.Length - 1, 1)

            ' Save and delete read the slot from this Tag, which makes this handler the step that
            ' must come before them.
            cnvPostItOfEditor.Tag = positionOfPostIt

            ' Every field is reset first, so a slot with no stored note opens empty and keeps
            ' nothing from the note opened before it.
            tbCaption.Text = ""
            tbImage.Text = ""
            tbText.Text = ""
            tbAddress.Text = ""
            ' An empty slot opens on a blank page, not on the address of the note opened before.
            tbAddress.Tag = "about:blank"
            ' Seeding the image box's Tag with the current clipboard text means tmrEditor_Tick
            ' copies only text placed on the clipboard after the editor opens.
            If Clipboard.GetText IsNot Nothing Then
                tbImage.Tag = Clipboard.GetText
            End If

            Dim size As Double
            ' The note is sized to 18% of the book image height, for example 1000 gives 180. This
            ' comes before the type is picked: cbType_SelectionChanged lays the note out from it.
            size = imgBook.Height * 0.18
            cnvPostItOfEditor.Width = size
            cnvPostItOfEditor.Height = size

            ' The "Yeşil" type is the default; setting SelectedValue raises
            ' cbType_SelectionChanged, which lays out the preview at the size set just above.
            For Each cbt1 As ComboBoxItem In cbType.Items
                If cbt1.Content = "Yeşil" Then cbType.SelectedValue = cbt1
            Next

            ' Each page is stored as an element named Sayfa followed by the page number, directly
            ' under the Kitap root; a page with no notes may have no element at all.
            Dim oldNode As XmlNode = xmlBook.SelectSingleNode("/Kitap/Sayfa" + lblBookPageNumber.Content)

            If oldNode IsNot Nothing Then
                Dim childnodes As XmlNodeList = oldNode.SelectNodes("PostIt")

                For Each ch As XmlNode In childnodes
                    ' Notes are matched to the clicked slot by their YerlesimYeri attribute; if
                    ' several match, the last one wins, because each match overwrites the fields.
                    If ch.Attributes.GetNamedItem("YerlesimYeri").Value = positionOfPostIt Then
                        tbCaption.Text = ch.Attributes.GetNamedItem("Basligi").Value.ToString
                        tbImage.Text = ch.Attributes.GetNamedItem("Resmi").Value.ToString
                        tbText.Text = ch.Attributes.GetNamedItem("Metni").Value.ToString
                        ' Addresses are stored with "&" written as "*", and it is turned back
                        ' here; btnSaveXMLNodes_Click encodes it the other way.
                        tbAddress.Text = ch.Attributes.GetNamedItem("Adresi").Value.ToString.Replace("*", "&")
                        tbAddress.Tag = tbAddress.Text

                        For Each cbt1 As ComboBoxItem In cbType.Items
                            ' The stored Tipi value selects the matching combo item, which lays
                            ' the preview out again in that type.
                            If cbt1.Content = ch.Attributes.GetNamedItem("Tipi").Value.ToString Then cbType.SelectedValue = cbt1
                        Next

                    End If
                Next
            End If



            ' If isLoginned is False and the address contains the host string checked here, the
            ' browser loads the login page first, and its Tag keeps the note's address as the
            ' target.
            If isLoginned = False And tbAddress.Tag.ToString.Contains("http://ders.eba.gov.tr/") Then
                winBrowser.WebBrowser1.Source = New Uri("http://giris.eba.gov.tr/EBA_GIRIS/giris.jsp")
                winBrowser.WebBrowser1.Tag = New Uri(tbAddress.Tag)
            Else
                Try
                    ' Stepping back is attempted on every open, and its exception is ignored when
                    ' the browser has no history.
                    winBrowser.WebBrowser1.GoBack()
                Catch ex As Exception

                End Try
                ' The blank marker set above means an empty slot leaves the browser where it is
                ' instead of navigating.
                If tbAddress.Tag <> "about:blank" Then
                    winBrowser.WebBrowser1.Source = New Uri(tbAddress.Tag)
                    winBrowser.WebBrowser1.Tag = New Uri(tbAddress.Tag)
                End If
            End If

            winBrowser.Visibility = Windows.Visibility.Visible
            borderKeyPad.Visibility = Windows.Visibility.Hidden
            inkCanvas.Visibility = Windows.Visibility.Hidden
            isBrowserVisible = True

            winBrowser.Opacity = 1
            Topmost = True

            ' The note is drawn at twice its size by the ScaleTransform below, so the margin
            ' centers the doubled width: an editor 500 wide and a note 180 wide give (500 - 360) /
            ' 2 = 70.
            cnvPostItOfEditor.Margin = New Thickness(((cnvEditor.Width - (cnvPostItOfEditor.Width * 2)) / 2) _
                                     , cnvPostItOfEditor.Margin.Top, 0, 0)


            cnvPostItOfEditor.RenderTransform = New ScaleTransform(2, 2)

            ' The editor pane takes the full window height and is pinned so its right edge meets
            ' the window's right edge.
            cnvEditor.Height = Me.Height

            cnvEditor.Margin = New Thickness(Me.Width - cnvEditor.Width, 0, 0, 0)
            ' Save and delete sit 20 units below the doubled note and the exit button 55 below it:
            ' with a top margin of 10 and a note height of 180 these are 390 and 425.
            btnSaveXMLNodes.Margin = New Thickness(btnSaveXMLNodes.Margin.Left _
                                                   , cnvPostItOfEditor.Margin.Top + cnvPostItOfEditor.Height * 2 + 20, 0, 0)

            btnDeleteXMLNodes.Margin = New Thickness(btnDeleteXMLNodes.Margin.Left _
                                           , cnvPostItOfEditor.Margin.Top + cnvPostItOfEditor.Height * 2 + 20, 0, 0)
            btnExitEditingMode.Margin = New Thickness(btnExitEditingMode.Margin.Left _
                                         , cnvPostItOfEditor.Margin.Top + cnvPostItOfEditor.Height * 2 + 55, 0, 0)

            ' The timer and its Tick handler are created only once; later opens just re-enable it,
            ' so reopening the editor never attaches a second handler.
            If tmrEditor Is Nothing Then
                tmrEditor = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 2, 0), .IsEnabled = True}
                AddHandler tmrEditor.Tick, AddressOf tmrEditor_Tick
            Else
                tmrEditor.IsEnabled = True
            End If
        Catch ex As Exception
            ' Errors are shown in a message box only in DebugMode; otherwise the handler just
            ' stops.
            If DebugMode Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cbType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cbType.SelectionChanged
        If IgnoreErrors Then On Error Resume Next
        Dim size As Double
        ' The preview image is kept square and takes its side from the editor note's width, which
        ' imgEditPostIt_MouseUp sets before choosing a type.
        size = cnvPostItOfEditor.Width
        imgPostItOfEditor.Width = size
        imgPostItOfEditor.Height = size

        ' The selected item's text is passed as the type name that LayOutPostIt switches on.
        LayOutPostIt(cbType.SelectedItem.Content.ToString, size, imgPostItOfEditor, lblPostItOfEditor, imgPostItContentOfEditor, textBlockPostItOfEditor)
    End Sub

    ''' <summary>
    ''' Lays out a note of the given type and size: the editor's note and the notes placed on a page.
    ''' </summary>
    Private Sub LayOutPostIt(Tipi As String, size As Double, imgPostIt As Image, lblPostIt As Label, imgPostItContent As Image, textBlockPostIt As TextBlock)
        If IgnoreErrors Then On Error Resume Next
        ' Every position and size below is a percentage of the note's side, so one layout serves
        ' any size. A type name that matches no case leaves the elements as they were.
        Select Case Tipi

            Case "Yeşil"

                ' "Yeşil" takes its background from imgPostItGreen.
                imgPostIt.Source = imgPostItGreen.Source

                ' One RotateTransform instance is shared by the caption, the picture and the text,
                ' so all three tilt together by -6 degrees to follow the drawn note.
                Dim rt As New RotateTransform
                rt.Angle = -6

                lblPostIt.RenderTransform = rt
                imgPostItContent.RenderTransform = rt
                textBlockPostIt.RenderTransform = rt

                ' With a side of 180, the caption is 145.8 wide and starts 5.4 from the left and
                ' 32.4 from the top.
                lblPostIt.Width = size * 81 / 100
                lblPostIt.Margin = New Thickness(size * 3 / 100, size * 18 / 100, 0, 0)

                ' With a side of 180, the picture area is 122.4 by 73.8 and starts at 19.8, 54.
                imgPostItContent.Width = size * 68 / 100
                imgPostItContent.Height = size * 41 / 100
                imgPostItContent.Margin = New Thickness(size * 11 / 100, size * 30 / 100, 0, 0)

                ' The body text takes the lower quarter of the note: with a side of 180 it starts
                ' 131.4 from the top and is 45 high.
                textBlockPostIt.Width = size * 79 / 100
                textBlockPostIt.Height = size * 25 / 100
                textBlockPostIt.Margin = New Thickness(size * 10 / 100, size * 73 / 100, 0, 0)

            Case "Sarı"

                ' "Sarı" takes its background from imgPostItYellow and tilts by -3 degrees, and
                ' its elements sit a little higher and further right.
                imgPostIt.Source = imgPostItYellow.Source

                Dim rt As New RotateTransform
                rt.Angle = -3

                lblPostIt.RenderTransform = rt
                imgPostItContent.RenderTransform = rt
                textBlockPostIt.RenderTransform = rt


                lblPostIt.Width = size * 81 / 100
                lblPostIt.Margin = New Thickness(size * 7 / 100, size * 13 / 100, 0, 0)

                imgPostItContent.Width = size * 68 / 100
                imgPostItContent.Height = size * 41 / 100
                imgPostItContent.Margin = New Thickness(size * 13 / 100, size * 26 / 100, 0, 0)

                textBlockPostIt.Width = size * 80 / 100
                textBlockPostIt.Height = size * 25 / 100
                textBlockPostIt.Margin = New Thickness(size * 10 / 100, size * 69 / 100, 0, 0)

            Case "Mavi"

                ' "Mavi" takes its background from imgPostItBlue and has no tilt, so the rotation
                ' is set to zero degrees, which also clears any tilt left from an earlier type.
                imgPostIt.Source = imgPostItBlue.Source

                Dim rt As New RotateTransform
                rt.Angle = 0

                lblPostIt.RenderTransform = rt
                imgPostItContent.RenderTransform = rt
                textBlockPostIt.RenderTransform = rt

                lblPostIt.Width = size * 83 / 100
                lblPostIt.Margin = New Thickness(size * 9 / 100, size * 12 / 100, 0, 0)

                imgPostItContent.Width = size * 68 / 100
                imgPostItContent.Height = size * 41 / 100
                imgPostItContent.Margin = New Thickness(size * 16 / 100, size * 26 / 100, 0, 0)

                textBlockPostIt.Width = size * 85 / 100
                textBlockPostIt.Height = size * 25 / 100
                textBlockPostIt.Margin = New Thickness(size * 7 / 100, size * 69 / 100, 0, 0)

        End Select
    End Sub

    Private Sub tbCaption_TextChanged(sender As Object, e As TextChangedEventArgs) Handles tbCaption.TextChanged
        If IgnoreErrors Then On Error Resume Next
        ' The preview caption follows each keystroke.
        lblPostItOfEditor.Content = tbCaption.Text
    End Sub

    Private Sub tbText_TextChanged(sender As Object, e As TextChangedEventArgs) Handles tbText.TextChanged
        If IgnoreErrors Then On Error Resume Next
        ' The preview body text follows each keystroke.
        textBlockPostItOfEditor.Text = tbText.Text
    End Sub

    Private Sub tbImage_TextChanged(sender As Object, e As TextChangedEventArgs) Handles tbImage.TextChanged
        If IgnoreErrors Then On Error Resume Next

        ' Image names are resolved inside the EBA folder under the book's folder: first as typed,
        ' then with ".jpg", then with ".jpeg". If none of these exists, the preview shows no
        ' picture, and saving is refused.
        If File.Exists(FolderPathOfBook & "EBA/" & tbImage.Text) Then
            imgPostItContentOfEditor.Source = New BitmapImage(New Uri(FolderPathOfBook & "EBA/" & tbImage.Text))
        Else
            If File.Exists(FolderPathOfBook & "EBA/" & tbImage.Text & ".jpg") Then
                imgPostItContentOfEditor.Source = New BitmapImage(New Uri(FolderPathOfBook & "EBA/" & tbImage.Text & ".jpg"))
                ' The extension that was found is added to the text and selected, so the user sees
                ' the completion and can type over it. Changing the text raises this handler
                ' again, which then finds the file under the exact name.
                tbImage.Text = tbImage.Text & ".jpg"
                tbImage.SelectionStart = tbImage.Text.Length - 4
                tbImage.SelectionLength = 4
            Else
                If File.Exists(FolderPathOfBook & "EBA/" & tbImage.Text & ".jpeg") Then
                    imgPostItContentOfEditor.Source = New BitmapImage(New Uri(FolderPathOfBook & "EBA/" & tbImage.Text & ".jpeg"))
                    tbImage.Text = tbImage.Text & ".jpeg"
                    tbImage.SelectionStart = tbImage.Text.Length - 5
                    tbImage.SelectionLength = 5
                Else
                    imgPostItContentOfEditor.Source = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub tmrEditor_Tick()
        If IgnoreErrors Then On Error Resume Next
        ' Runs every two seconds while the editor is enabled. Clipboard text replaces the image
        ' name only when it differs from the last text seen, which is kept in the image box's Tag,
        ' so a name the user typed is not overwritten by old clipboard content.
        If Clipboard.GetText IsNot Nothing Then
            If tbImage.Tag <> Clipboard.GetText Then
                tbImage.Text = Clipboard.GetText
                tbImage.Tag = Clipboard.GetText
            End If
        End If
        ' The file check runs on every tick even when the name has not changed, so an image saved
        ' into the folder after the name was entered appears in the preview.
        tbImage_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub btnSaveXMLNodes_Click(sender As Object, e As RoutedEventArgs) Handles btnSaveXMLNodes.Click
        If IgnoreErrors Then On Error Resume Next
        ' Saving goes ahead only when caption, text and address are all filled, each is at least 4
        ' characters long, and the image name resolved to an existing file.
        If tbCaption.Text = "" Or tbText.Text = "" Or tbAddress.Text = "" Then
            MessageBox.Show("Lütfen tüm alanları doldurunuz", "Eksik Bilgi", _
                   MessageBoxButton.OK, MessageBoxImage.Stop)
        Else

            If tbCaption.Text.Length < 4 Or tbText.Text.Length < 4 Or tbAddress.Text.Length < 4 Then
                MessageBox.Show("Lütfen enaz 4 harf yazınız", "Eksik Bilgi", _
            MessageBoxButton.OK, MessageBoxImage.Stop)
            Else
                If imgPostItContentOfEditor.Source Is Nothing Then
                    MessageBox.Show("Resmi " & FolderPathOfBook & "EBA" & " klasörüne kaydediniz ve resim adını ilgili bölüme giriniz. EBA klasörü normalde gizlidir. Eğer göremiyorsanız klasör seçeneklerinden Gizli Dosyaları Göster seçeneğini işaretleyiniz. Daha fazla yardım için ilgili soru işaretine tıklayınız.", "Eksik Bilgi", _
            MessageBoxButton.OK, MessageBoxImage.Stop)
                Else

                    Dim isUpdated As Boolean = False

                    ' The existing note for the slot is updated in place if the page element has
                    ' one; otherwise the page element is created when missing, and a new PostIt is
                    ' added after it.
                    Dim PageNode As XmlNode = xmlBook.SelectSingleNode("/Kitap/Sayfa" & lblBookPageNumber.Content)
                    If PageNode IsNot Nothing Then
                        Dim childnodes As XmlNodeList = PageNode.SelectNodes("PostIt")

                        For Each ch As XmlNode In childnodes
                            If ch.Attributes.GetNamedItem("YerlesimYeri").Value = cnvPostItOfEditor.Tag.ToString Then

                                ' Attributes are written by position, which relies on the order
                                ' Tipi, YerlesimYeri, Basligi, Resmi, Metni, Adresi that the
                                ' creation code below uses.
                                ch.Attributes.Item(0).Value = cbType.SelectedItem.Content.ToString
                                ch.Attributes.Item(1).Value = cnvPostItOfEditor.Tag.ToString
                                ch.Attributes.Item(2).Value = tbCaption.Text
                                ch.Attributes.Item(3).Value = tbImage.Text
                                ch.Attributes.Item(4).Value = tbText.Text
                                If tbAddress.Text.Substring(0, 4).ToLower = "http" Or tbAddress.Text.Substring(0, 4).ToLower = "file" Then
                                Else
                                    tbAddress.Text = "http://" & tbAddress.Text
                                End If
                                ch.Attributes.Item(5).Value = tbAddress.Text.Replace("&", "*")
                                isUpdated = True
                            End If
                        Next
                    Else
                        ' The new page element is named Sayfa plus the page number and is appended
                        ' to the root element.
                        PageNode = xmlBook.CreateNode(XmlNodeType.Element, "Sayfa" & lblBookPageNumber.Content, "")
                        xmlBook.DocumentElement.AppendChild(PageNode)
                    End If
                    If Not isUpdated Then
                        ' Create Child
                        Dim pageChild As XmlNode = xmlBook.CreateNode(XmlNodeType.Element, "PostIt", "")
                        PageNode.AppendChild(pageChild)

                        ' Create Attributes
                        Dim attrib As XmlAttribute = xmlBook.CreateAttribute("", "Tipi", "")
                        attrib.Value = cbType.SelectedItem.Content.ToString
                        pageChild.Attributes.Append(attrib)

                        attrib = xmlBook.CreateAttribute("", "YerlesimYeri", "")
                        attrib.Value = cnvPostItOfEditor.Tag.ToString
                        pageChild.Attributes.Append(attrib)

                        attrib = xmlBook.CreateAttribute("", "Basligi", "")
                        attrib.Value = tbCaption.Text
                        pageChild.Attributes.Append(attrib)

                        attrib = xmlBook.CreateAttribute("", "Resmi", "")
                        attrib.Value = tbImage.Text
                        pageChild.Attributes.Append(attrib)

                        attrib = xmlBook.CreateAttribute("", "Metni", "")
                        attrib.Value = tbText.Text
                        pageChild.Attributes.Append(attrib)

                        attrib = xmlBook.CreateAttribute("", "Adresi", "")
                        If tbAddress.Text.Substring(0, 4).ToLower = "http" Or tbAddress.Text.Substring(0, 4).ToLower = "file" Then
                        Else
                            tbAddress.Text = "http://" & tbAddress.Text
                        End If
                        attrib.Value = tbAddress.Text.Replace("&", "*")
                        pageChild.Attributes.Append(attrib)

                    End If

                    ' The whole book document is written to PathOfXmlBookForEditor on every save.
                    xmlBook.Save(PathOfXmlBookForEditor)

                    ' Closing the browser and reloading the current page redraws the page's notes
                    ' from the updated XML.
                    imgCloseBrowser_MouseUp(Nothing, Nothing)
                    ChangePage(lblBookPageNumber.Content)
                End If
            End If
        End If
    End Sub

    Private Sub btnExitEditingMode_Click(sender As Object, e As RoutedEventArgs) Handles btnExitEditingMode.Click
        If IgnoreErrors Then On Error Resume Next
        ' Clearing isPostItEditingEnabled before the page is reloaded lets ChangePage redraw the
        ' page with editing turned off.
        isPostItEditingEnabled = False
        imgCloseBrowser_MouseUp(Nothing, Nothing)
        ChangePage(lblBookPageNumber.Content)
    End Sub

    Private Sub btnDeleteXMLNodes_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteXMLNodes.Click
        If IgnoreErrors Then On Error Resume Next
        Dim PageNode As XmlNode
        PageNode = xmlBook.SelectSingleNode("/Kitap/Sayfa" & lblBookPageNumber.Content)

        ' A page with no stored notes has no element, and there is nothing to remove.
        If PageNode IsNot Nothing Then
            Dim childnodes As XmlNodeList = PageNode.SelectNodes("PostIt")

            For Each ch As XmlNode In childnodes
                ' Every PostIt whose YerlesimYeri matches the editor's slot is removed.
                If ch.Attributes.GetNamedItem("YerlesimYeri").Value = cnvPostItOfEditor.Tag.ToString Then
                    PageNode.RemoveChild(ch)
                End If
            Next

            ' A page element left with no children is removed, so pages without notes have no
            ' element, the same state in which imgEditPostIt_MouseUp finds no stored note.
            If PageNode.ChildNodes.Count = 0 Then
                xmlBook.DocumentElement.RemoveChild(PageNode)
            End If
        End If

        ' The document is saved, and the browser closed and the page redrawn, even when nothing
        ' was removed.
        xmlBook.Save(PathOfXmlBookForEditor)
        imgCloseBrowser_MouseUp(Nothing, Nothing)
        ChangePage(lblBookPageNumber.Content)
    End Sub

    Public Function RestartProgramAsAdministrator() As Boolean
        Try
            ' The same executable is started again through the shell with the "runas" verb, which
            ' asks Windows for elevation, and with the "/Restart" argument; the path is built from
            ' the application base directory and the domain's friendly name.
            Dim myProcess As New ProcessStartInfo
            myProcess.UseShellExecute = True
            myProcess.WorkingDirectory = System.Environment.CurrentDirectory
            myProcess.FileName = System.AppDomain.CurrentDomain.BaseDirectory & System.AppDomain.CurrentDomain.FriendlyName
            myProcess.Arguments = "/Restart"
            myProcess.Verb = "runas"
            Try
                ' A refused elevation prompt or a failed start raises an exception here, and the
                ' function then returns False; True means only that the new process was started.
                System.Diagnostics.Process.Start(myProcess)
            Catch ex2 As Exception
                If DebugMode Then MessageBox.Show(ex2.ToString)
                Return False
            End Try

            Return True
        Catch Ex As Exception
            If DebugMode Then MessageBox.Show(Ex.ToString)
            Return False
        End Try
    End Function

    Public Function IsAdministrator() As Boolean
        If IgnoreErrors Then On Error Resume Next
        ' True when the current Windows user is in the built-in Administrators role.
        Dim WinIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim WinPrincipal As New WindowsPrincipal(WinIdentity)
        Return WinPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    Private Sub imgHelpOfImg_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgHelpOfImg.MouseUp
        If IgnoreErrors Then On Error Resume Next
        ' Help for adding an image opens in the same embedded browser the editor uses.
        winBrowser.WebBrowser1.Source = New Uri("http://help.example/eba_kitap/eba_kitaba_nasil_resim_eklenir.html")
    End Sub

    Private Sub imgHelpOfAdress_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgHelpOfAdress.MouseUp
        If IgnoreErrors Then On Error Resume Next
        ' Help for adding an address opens in the same embedded browser.
        winBrowser.WebBrowser1.Source = New Uri("http://help.example/eba_kitap/eba_kitaba_nasil_adres_eklenir.html")
    End Sub

    Private Sub cbCaption_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cbCaption.SelectionChanged
        If IgnoreErrors Then On Error Resume Next
        ' Picking a caption from the list copies it into the caption box, which in turn updates
        ' the preview.
        tbCaption.Text = cbCaption.SelectedItem.Content.ToString
    End Sub

    Private Sub cbImage_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cbImage.SelectionChanged
        If IgnoreErrors Then On Error Resume Next
        ' Picking an image name from the list copies it into the image box, which starts the file
        ' lookup.
        tbImage.Text = cbImage.SelectedItem.Content.ToString
    End Sub

    Private Sub btnUseCurrentAddress_Click(sender As Object, e As RoutedEventArgs) Handles btnUseCurrentAddress.Click
        If IgnoreErrors Then On Error Resume Next
        ' Fills the address box from its Tag, which imgEditPostIt_MouseUp sets to the stored
        ' note's address or to "about:blank".
        tbAddress.Text = tbAddress.Tag.ToString
    End Sub

    Private Sub btnGo_Click(sender As Object, e As RoutedEventArgs) Handles btnGo.Click
        If IgnoreErrors Then On Error Resume Next
        If tbAddress.Text = "" Then Exit Sub
        If tbAddress.Text.Substring(0, 4).ToLower = "http" Or tbAddress.Text.Substring(0, 4).ToLower = "file" Then
        Else
            tbAddress.Text = "http://" & tbAddress.Text
        End If
        winBrowser.WebBrowser1.Source = New Uri(tbAddress.Text)
        ' The browser's Tag keeps the Uri last asked for, the same way imgEditPostIt_MouseUp
        ' records it.
        winBrowser.WebBrowser1.Tag = New Uri(tbAddress.Text)
    End Sub

    Private Sub btnGoBack_Click(sender As Object, e As RoutedEventArgs) Handles btnGoBack.Click
        If IgnoreErrors Then On Error Resume Next
        winBrowser.WebBrowser1.GoBack()
    End Sub

    Private Sub tbAddress_KeyDown(sender As Object, e As KeyEventArgs) Handles tbAddress.KeyDown
        If IgnoreErrors Then On Error Resume Next
        If e.Key = Windows.Input.Key.Enter Then
            ' Pressing Enter in the address box does the same as the Go button.
            btnGo_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub tbAddress_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles tbAddress.PreviewMouseUp
        If IgnoreErrors Then On Error Resume Next
        ' Clicking the address box selects all of its text, so typing replaces the whole address.
        tbAddress.SelectAll()
    End Sub

    Private Sub tmrDebug_Tick(sender As Object, e As EventArgs)
        On Error Resume Next
    End Sub


#End Region

End Class
