' Part of the BookViewer window: one method maps toolbar tags to icon images, and another opens an
' online book from an XML description. ActivateOnlineBook reads the page range and image
' proportions from the XML. It then resets the canvases and lays out a stack of canvases around
' the window, loads the first page, and loads a second XML document from the book server before
' post-its are loaded. Both methods read and write window-level state shared with the rest of the
' partial class, such as FrameNo, iRedo, the page range and the book paths.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Text.RegularExpressions

Partial Public Class BookViewer
    Inherits Window


    ''' <summary>
    ''' Returns the favourites icon for a toolbar tag; any tag not listed returns Nothing. Undo and
    ''' Redo are the only state-dependent cases: they return the grayed icon while FrameNo or iRedo
    ''' is 0.
    ''' </summary>
    Private Function SelectFavImg(txtTag As String) As Image
        If IgnoreErrors Then On Error Resume Next
        Select Case txtTag
            Case "Undo" : Return If(FrameNo = 0, imgFavGrayedUndo, imgFavUndo)
            Case "Redo" : Return If(iRedo = 0, imgFavGrayedRedo, imgFavRedo)

            Case "MarkerRed" : Return imgFavMarkerRed
            Case "StylographRed" : Return imgFavStylographRed
            Case "HighlighterRed" : Return imgFavHighlighterRed

            Case "MarkerBlue" : Return imgFavMarkerBlue
            Case "StylographBlue" : Return imgFavStylographBlue
            Case "HighlighterBlue" : Return imgFavHighlighterBlue

            Case "MarkerGreen" : Return imgFavMarkerGreen
            Case "StylographGreen" : Return imgFavStylographGreen
            Case "HighlighterGreen" : Return imgFavHighlighterGreen

            Case "MarkerOrange" : Return imgFavMarkerOrange
            Case "StylographOrange" : Return imgFavStylographOrange
            Case "HighlighterYellow" : Return imgFavHighlighterYellow

            Case "MarkerBlack" : Return imgFavMarkerBlack
            Case "StylographBlack" : Return imgFavStylographBlack
            Case "HighlighterBlack" : Return imgFavHighlighterBlack

            Case "MarkerWhite" : Return imgFavMarkerWhite
            Case "StylographWhite" : Return imgFavStylographWhite
            Case "HighlighterWhite" : Return imgFavHighlighterWhite

            Case "MarkerColorFul" : Return imgFavMarkerColorFul
            Case "StylographColorFul" : Return imgFavStylographColorful
            Case "HighlighterColorFul" : Return imgFavHighlighterColorful

            Case "MarkerNoPen" : Return imgFavMarkerNoPen
            Case "StylographNoPen" : Return imgFavStylographNoPen
            Case "HighlighterNoPen" : Return imgFavHighlighterNoPen

            Case "Size1" : Return imgFavSize1
            Case "Size2" : Return imgFavSize2
            Case "Size3" : Return imgFavSize3
            Case "Size4" : Return imgFavSize4
            Case "Size5" : Return imgFavSize5
            Case "Size6" : Return imgFavSize6

            Case "Curtain" : Return imgFavCurtain

            Case "Eraser1" : Return imgFavEraser1
            Case "Eraser2" : Return imgFavEraser2
            Case "Eraser3" : Return imgFavEraser3
            Case "Eraser4" : Return imgFavEraser4

            Case "Line" : Return imgFavLine
            Case "DashLine" : Return imgFavDashLine
            Case "Arrow" : Return imgFavArrow
            Case "Rectangle" : Return imgFavRectangle
            Case "Ellipse" : Return imgFavEllipse
            Case "Triangle" : Return imgFavTriangle

            Case "Book" : Return imgFavBook
            Case "Library" : Return imgFavLibrary
            Case "Background" : Return imgFavBackground
            Case Else : Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Any exception in any step jumps to the Catch. Layout changes already made before the failure
    ''' stay applied.
    ''' </summary>
    Public Sub ActivateOnlineBook(url As String)

        Try

            ' These flags are set before imgCloseBrowser_MouseUp runs, so that handler sees them
            ' when it closes the browser. It is called directly with Nothing for both arguments.
            isBookPaneVisibleBeforeWebBrowser = True
            tutIsMinimized = True

            imgCloseBrowser_MouseUp(Nothing, Nothing)
            If ShownSubMenu IsNot Nothing Then CollapseSubMenus()

            Dim xmlDoc As New Xml.XmlDocument
            ' With no resolver, external resources such as DTDs referenced by the document are not
            ' fetched during Load.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(url)

            Dim rootBook As Xml.XmlNode = xmlDoc.SelectSingleNode("/Kitap")

            Dim BookName = rootBook.Attributes.GetNamedItem("Adi").Value.ToString

            imgBook.Height = Me.Height - 80
            ' The image height is 80 less than the window height, and its width keeps the ratio of
            ' the two attributes. For example, a window 880 high gives a height of 800; attribute
            ' values 600 and 800 then give 800 * 0.75 = 600 wide.
            imgBook.Width = imgBook.Height * (CInt(rootBook.Attributes.GetNamedItem("Genislik").Value.ToString) / CInt(rootBook.Attributes.GetNamedItem("Yukseklik").Value))
            PageNoMin = CInt(rootBook.Attributes.GetNamedItem("BaslangicNO").Value.ToString)
            PageNoMax = CInt(rootBook.Attributes.GetNamedItem("BitisNO").Value.ToString)

            Dim pageName As String = PageNoMin & ".JFIF"
            Dim path As String
            ' Drops the last 11 characters of the URL, so the URL must end in an 11-character file
            ' name for this to be its folder. A URL shorter than 11 characters throws and lands in
            ' the Catch.
            path = url.Substring(0, url.Length - 11)
            LastBrowsedPath = path + pageName
            FolderPathOfBook = path
            FileNameOfBook = LastBrowsedPath

            ClearCanvas()

            cnvBookPane.Width = Me.Width
            cnvBookPane.Height = Me.Height
            cnvBookPane.Visibility = Visibility.Visible

            ' cnvBook is three times the pane in each direction. The negative margin puts the
            ' visible pane over its middle third. For a 1000-wide window, the canvas is 3000 wide
            ' and starts at -1000.
            cnvBook.Width = cnvBookPane.Width * 3
            cnvBook.Height = cnvBookPane.Height * 3
            cnvBook.Margin = New Thickness(-Me.Width, -Me.Height, 0, 0)

            ScaleRatioOfBook = 1
            cnvBook.RenderTransform = New MatrixTransform

            cnvPlay.Width = cnvBook.Width
            cnvPlay.Height = cnvBook.Height
            cnvPlay.Margin = cnvBook.Margin
            cnvPlay.RenderTransform = New MatrixTransform
            cnvPlay.Visibility = Visibility.Visible

            ' The control-pad mode shows the book menu and hides the manipulation canvas. The
            ' other mode shows the book controls and shows the manipulation canvas only when
            ' FirstStylusDeviceID is -2. The handler call toggles the minimized state only when it
            ' is not already the state each mode needs.
            If isBookControlPad Then
                If isMinimized Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
                Me.GridBookMenu.Visibility = Visibility.Visible
                cnvManipulation.Visibility = Visibility.Hidden
            Else
                If Not isMinimized Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
                Me.GridBookControls.Visibility = Visibility.Visible
                If FirstStylusDeviceID <> -2 Then
                    cnvManipulation.Visibility = Visibility.Hidden
                Else
                    cnvManipulation.Visibility = Visibility.Visible
                End If
            End If

            imgCloseBook1.Margin = New Thickness(0, 0, 0, 0)
            ' The close image's right edge meets the window's right edge.
            imgCloseBook2.Margin = New Thickness(Me.Width - imgCloseBook2.Width, 0, 0, 0)
            ' Centres the navigation border horizontally and leaves 10 pixels between its bottom
            ' and the window's bottom.
            borderBookNavigation.Margin = New Thickness((Me.Width - borderBookNavigation.Width) / 2, Me.Height - borderBookNavigation.Height - 10, 0, 0)

            cnvManipulation.Width = cnvBook.Width
            cnvManipulation.Height = cnvBook.Height
            cnvManipulation.Margin = cnvBook.Margin
            cnvManipulation.RenderTransform = New MatrixTransform

            inkCanvas.RenderTransform = New MatrixTransform
            ' The ink canvas is six times cnvBook and centred on it, then scaled by 1/6 about its
            ' own centre, so it draws at cnvBook's size. For a 3000-wide cnvBook, it is 18000 wide
            ' with left -8500, and after scaling about x 9000 it spans -1000 to 2000 like cnvBook.
            inkCanvas.Width = cnvBook.Width * 6
            inkCanvas.Height = cnvBook.Height * 6
            inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - (inkCanvas.Width - cnvBook.Width) / 2, cnvBook.Margin.Top - (inkCanvas.Height - cnvBook.Height) / 2, 0, 0)

            Dim mat As Matrix
            Dim inkTransform As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
            mat = If(inkTransform Is Nothing, Matrix.Identity, inkTransform.Matrix)
            mat.ScaleAt(1 / 6, 1 / 6, inkCanvas.Width / 2, inkCanvas.Height / 2)
            inkCanvas.RenderTransform = New MatrixTransform(mat)

            ' Called only after the ink canvas transform and size have been replaced.
            ChangeInkSize(0)
            ChangeEraserSize()

            ' Regex.Split treats the pattern's dot as any character. For "5.JFIF" it yields "5"
            ' and "", so element 0 is the page number.
            Dim PageNoString() As String = Regex.Split(pageName, ".JFIF")
            lblBookPageNumber.Content = PageNoString(0)
            lblBookPageNumber2.Content = PageNoString(0)
            ' An active eraser is switched back to the pen for the new book.
            If DrawState = DrawStateEnum.Eraser Then ActivatePen()

            cnvCurtain.Visibility = Visibility.Hidden
            cnvBackgroundPaper.Visibility = Visibility.Hidden

            LoadPageFromInternet(FileNameOfBook, PageNoMin)

            ' imgBook is centred in cnvBook after the page is requested. The loading text sits 150
            ' pixels below the image's top.
            imgBook.Margin = New Thickness((cnvBook.Width - imgBook.Width) / 2, (cnvBook.Height - imgBook.Height) / 2, 0, 0)

            textblockLoading.Margin = New Thickness((cnvBook.Width - textblockLoading.Width) / 2, imgBook.Margin.Top + 150, 0, 0)

            xmlBook = New Xml.XmlDocument()
            xmlBook.XmlResolver = Nothing
            ' The second document is built from urlBookServer and the book's attribute value. It
            ' is assigned to xmlBook before LoadPostIts runs.
            xmlBook.Load(urlBookServer & BookName & "/EBA/" & BookName & ".xml")

            LoadPostIts()

            ' Centres the keypad in the window, clears its page label and fades it in over 200 ms.
            borderKeyPad.Margin = New Thickness((Me.Width - borderKeyPad.Width) / 2, (Me.Height - borderKeyPad.Height) / 2, 0, 0)
            lblPageNoOfKeypad.Content = ""
            AnimationFadeIn(borderKeyPad, 200, 0, 1)
        Catch ex As Exception
            ' DebugMode shows the full exception text; otherwise a fixed warning box asks the user
            ' to check the connection to the server.
            If DebugMode Then MessageBox.Show(ex.ToString) Else MessageBox.Show("Kitap bilgileri okunamadı. Lütfen internet bağlantınızı ve EBA sunucularına erişiminiz olduğunu kontrol ediniz.", "Kitap bilgileri indirilemedi.", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

End Class
