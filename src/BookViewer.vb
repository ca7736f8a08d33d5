' Turns pointer and stylus input on the BookViewer window's floating menu into drawing-tool
' changes, and routes a second stylus over the ink canvas to the gesture routines. The hand/pen
' button switches between an expanded drawing mode and a minimized mode. The pen, eraser, shape
' and close buttons each open a submenu, and clicking the same button again closes it. Clicks
' inside a submenu or the color grid are decoded by fixed coordinate bands into actions. The
' handlers share ShownSubMenu, isLeftSubMenu, ActiveTab, PenStyle, DrawStateBeforeEraserMenu and
' isMinimized. Before a new menu opens, each tool button cancels any half-drawn triangle and
' collapses the open submenu.
Imports System.IO.IsolatedStorage
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation.Provider
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Microsoft.Win32

Partial Public Class BookViewer
    Inherits Window

    ''' <summary>
    ''' Starts and feeds a gesture only for a stylus other than the one recorded in
    ''' FirstStylusDeviceID, or for any stylus once that ID has become the gesture ID. A gesture
    ''' begins only while more than one touch is over the canvas. After that, only moves from the
    ''' captured gesture device reach GestureMove.
    ''' </summary>
    Private Sub inkCanvas_PreviewStylusMove(sender As Object,
                                e As StylusEventArgs) _
        Handles inkCanvas.PreviewStylusMove

        ' While a manipulation gesture is in progress, stylus moves are left to it entirely.
        If isManipulatedGesture = True Then Exit Sub

        If e.StylusDevice.Id <> FirstStylusDeviceID Or FirstStylusDeviceID = GesturesStylusDeviceID Then
            If isGestureVisible = False Then
                'Gestures has started
                If inkCanvas.TouchesOver.Count > 1 Then
                    ' Capturing the device ID here makes the later move and up events match only
                    ' this stylus.
                    GesturesStylusDeviceID = e.StylusDevice.Id
                    GestureDown(e.GetPosition(Me))
                End If
            End If
            If e.StylusDevice.Id = GesturesStylusDeviceID Then GestureMove(e.GetPosition(Me))
        End If
    End Sub
    ''' <summary>
    ''' Ends a visible gesture when the captured gesture device lifts, using the same device filter
    ''' as the move handler so the drawing stylus cannot end it.
    ''' </summary>
    Private Sub inkCanvas_PreviewStylusUp(sender As Object,
                                 e As StylusEventArgs) _
         Handles inkCanvas.PreviewStylusUp

        If isManipulatedGesture = True Then Exit Sub

        If isGestureVisible = True Then
            If e.StylusDevice.Id <> FirstStylusDeviceID Or FirstStylusDeviceID = GesturesStylusDeviceID Then
                If e.StylusDevice.Id = GesturesStylusDeviceID Then GestureUp()
            End If
        End If
    End Sub

#Region "imgHand/imgPen"

    ''' <summary>
    ''' Toggles the menu between expanded and minimized. When isMinimized is True, the menu is
    ''' restored and the handler returns. Otherwise it falls through to the minimize path, which
    ''' runs on every click made while the menu is expanded.
    ''' </summary>
    Private Sub imgHandAndPen_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgHandAndPen.PreviewMouseLeftButtonUp
        ' When IgnoreErrors is set, any runtime error in this handler moves on to the next
        ' statement instead of stopping it.
        If IgnoreErrors Then On Error Resume Next


        ' Only the True case is listed, so a False value skips the block and reaches the minimize
        ' code below.
        Select Case isMinimized

            Case True
                SetWindowSize()
                ' Each favorite adds 42 to a base height of 223. For example, iFav = 3 gives 223 +
                ' 126 = 349.
                borderMainMenu.Height = 223 + iFav * 42

                ' Keeps the expanded menu inside the window with a 10-unit gap at the bottom. For
                ' example, with Height 768, a menu height of 349 and a Top of 500, the sum 859
                ' exceeds 768, so Top becomes 768 - 349 - 10 = 409.
                If cnvMainMenu.Margin.Top + borderMainMenu.Height + 10 > Me.Height Then cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left, Me.Height - borderMainMenu.Height - 10, 0, 0)
                ' This undoes the minimize path below, which shows GridBookControls while the book
                ' pane is open.
                If cnvBookPane.Visibility = Windows.Visibility.Visible Then GridBookControls.Visibility = Visibility.Collapsed

                inkCanvas.IsHitTestVisible = True

                If DrawState <> DrawStateEnum.NoPen Then
                    ActivatePen()
                Else
                    ' An alpha of 1 out of 255 gives the canvas a painted background that is
                    ' practically invisible.
                    inkCanvas.Background = New SolidColorBrush(Color.FromArgb(1, 0, 0, 0))
                    inkCanvas.IsEnabled = True
                    inkCanvas.Visibility = Windows.Visibility.Visible
                    'Activate the active tab
                    ChangeTickOfMode()
                End If
                ' The editing mode is reset to Ink after either branch above, whatever mode was
                ' left from before.
                inkCanvas.EditingMode = InkCanvasEditingMode.Ink

                imgHandAndPen.Source = imgHandRes.Source

                imgPen.Visibility = Windows.Visibility.Visible
                imgEraser.Visibility = Windows.Visibility.Visible
                imgShape.Visibility = Windows.Visibility.Visible
                imgSettings.Visibility = Windows.Visibility.Visible
                imgClose.Visibility = Windows.Visibility.Visible

                'Activate favorites
                For FirstIndex = 1 To iFav
                    imgFav(FirstIndex).Visibility = Windows.Visibility.Visible
                Next

                ' Topmost is set in both the restore and the minimize paths, except in DebugMode.
                If Not DebugMode Then Topmost = True
                ' The frame fade-in is skipped on the first run. The minimize path likewise skips
                ' ClearCanvas while isFirstRun is True.
                If isFirstRun = False Then
                    AnimationFadeIn(rectFrame, 200, 0, 1)
                End If

                isMinimized = False


                ' Leaving here keeps the minimize path below from undoing the restore in the same
                ' click.
                Return
        End Select


        ' Transient UI is closed first, so nothing from the expanded mode stays on screen after
        ' the canvas is hidden.
        If isTrianglesSecondStep Then CancelDrawingOfTriangle()
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
        If borderSettings.Visibility = Windows.Visibility.Visible Then borderSettings.Visibility = Visibility.Collapsed
        If isGestureVisible = True Then cnvGesture.Visibility = Windows.Visibility.Collapsed

        AnimationFadeOut(rectFrame, 100, 1, 0)
        ' Ink is cleared on every minimize except during the first run.
        If isFirstRun = False Then ClearCanvas()

        inkCanvas.Background = Brushes.Transparent
        inkCanvas.IsEnabled = False
        inkCanvas.Visibility = Windows.Visibility.Collapsed
        'Disable hitcircle for Triangle to Circle change
        rectTransparent.Rect = New Rect(0, 0, 0, 0)

        ' 76 is the collapsed menu height, which shows only the hand/pen button.
        borderMainMenu.Height = 76
        imgHandAndPen.Source = imgPenDrawing.Source
        imgPen.Visibility = Windows.Visibility.Collapsed
        imgEraser.Visibility = Windows.Visibility.Collapsed
        imgShape.Visibility = Windows.Visibility.Collapsed
        imgSettings.Visibility = Windows.Visibility.Collapsed


        imgClose.Visibility = Windows.Visibility.Collapsed
        imgTickOfPen.Visibility = Windows.Visibility.Collapsed
        imgTickOfEraser.Visibility = Windows.Visibility.Collapsed
        imgTickOfShape.Visibility = Windows.Visibility.Collapsed

        For FirstIndex = 1 To iFav
            imgFav(FirstIndex).Visibility = Windows.Visibility.Collapsed
        Next

        If Not DebugMode Then Topmost = True

        'For BookPane
        If cnvBookPane.Visibility = Windows.Visibility.Visible Then
            ' The book-pane handling applies only while the browser is not shown. With
            ' isBookControlPad set, the book pane is closed and the ink canvas goes back to
            ' full-window, unscaled drawing. Without it, the canvas stays visible but ignores
            ' input, and the book controls are shown.
            If Not isBrowserVisible Then
                If isBookControlPad Then
                    cnvBookPane.Visibility = Windows.Visibility.Collapsed
                    GridBookMenu.Visibility = Windows.Visibility.Collapsed
                    cnvPlay.Visibility = Windows.Visibility.Collapsed
                    borderKeyPad.Visibility = Windows.Visibility.Collapsed

                    ' An identity transform and the window size undo any book scaling, so the ink
                    ' lines up with the screen again.
                    inkCanvas.RenderTransform = New MatrixTransform()
                    inkCanvas.Width = Me.Width
                    inkCanvas.Height = Me.Height
                    inkCanvas.Margin = New Thickness(0, 0, 0, 0)

                    ' Undo and redo history is dropped because it referred to the book layout.
                    ResetRedo()
                    ResetUndo()

                    ' ScaleRatioOfBook has to be 1 before the ink and eraser sizes are recomputed.
                    ScaleRatioOfBook = 1
                    ChangeInkSize(0)
                    ChangeEraserSize()
                Else
                    inkCanvas.Visibility = Windows.Visibility.Visible
                    inkCanvas.IsHitTestVisible = False
                    GridBookControls.Visibility = Windows.Visibility.Visible
                End If
            End If
        End If

        isMinimized = True

    End Sub
    ''' <summary>
    ''' Records which stylus pressed the hand/pen button. The inkCanvas stylus handlers then treat
    ''' that device as the drawing stylus and any other device as a gesture.
    ''' </summary>
    Private Sub imgHandAndPen_PreviewStylusDown(sender As Object, e As StylusDownEventArgs) Handles imgHandAndPen.PreviewStylusDown
        If IgnoreErrors Then On Error Resume Next
        FirstStylusDeviceID = e.StylusDevice.Id
        inkCanvas.UseCustomCursor = False
    End Sub

#End Region


#Region "imgClose"


    ''' <summary>
    ''' With close confirmation enabled, this toggles a confirmation submenu on the side that has
    ''' room. Without it, the window closes at once through CloseMe.
    ''' </summary>
    Private Sub imgClose_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgClose.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next

        If My.Settings.isCLoseConfirmationEnabled Then

            If isTrianglesSecondStep Then CancelDrawingOfTriangle()
            ' If the close submenu is already open, this click only closes it. Any other open
            ' submenu is collapsed before the close submenu opens.
            If ShownSubMenu IsNot Nothing Then
                If ShownSubMenu.Name = GridSubMenuCloseRight.Name Or ShownSubMenu.Name = GridSubMenuCloseLeft.Name Then
                    CollapseSubMenus()
                    Exit Sub
                Else
                    CollapseSubMenus()
                End If
            End If

            ' The submenu opens on the left when 470 units to the right of the menu would pass the
            ' window edge. For example, with Width 1366 and Left 1000, the sum 1470 is greater
            ' than 1366, so the left variant is used.
            If cnvMainMenu.Margin.Left + 470 > Me.Width Then
                ShownSubMenu = GridSubMenuCloseLeft
                isLeftSubMenu = True
            Else
                ShownSubMenu = GridSubMenuCloseRight
                isLeftSubMenu = False
            End If

            ' Aligns the submenu top 30 units above the close icon, keeping its horizontal margin.
            ShownSubMenu.Margin = New Thickness(ShownSubMenu.Margin.Left, imgClose.Margin.Top - 30, 0, 0)
            AnimationFadeIn(ShownSubMenu, 200, 0, 1)
        Else
            CloseMe(Nothing, Nothing)
        End If
    End Sub

#End Region

#Region "imgPen"
    ''' <summary>
    ''' Opens or toggles the pen submenu. Its header image and ActiveTab are synced to the current
    ''' PenStyle, so the tab shown is the style in use.
    ''' </summary>
    Private Sub imgPen_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgPen.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next

        If isTrianglesSecondStep Then CancelDrawingOfTriangle()
        If ShownSubMenu IsNot Nothing Then
            If ShownSubMenu.Name = GridSubMenuPenRight.Name Or ShownSubMenu.Name = GridSubMenuPenLeft.Name Then
                CollapseSubMenus()
                Exit Sub
            Else
                CollapseSubMenus()
            End If
        End If

        ' When the pen tick is hidden but the pen is still the selected tool, ActivatePen is
        ' called again before the submenu opens.
        If imgTickOfPen.Visibility = Visibility.Collapsed Then
            If imgPen.Tag = DrawStateEnum.Pen Then ActivatePen()
        End If

        If cnvMainMenu.Margin.Left + 470 > Me.Width Then
            ShownSubMenu = GridSubMenuPenLeft
            isLeftSubMenu = True

            ' Only the three listed styles set ActiveTab. Any other PenStyle leaves both ActiveTab
            ' and the image unchanged.
            Select Case PenStyle
                Case PenStyleEnum.Marker
                    imgSubMenuPenLeft.Source = imgSubMenuMarkerLeft.Source
                    ActiveTab = PenStyleEnum.Marker

                Case PenStyleEnum.Stylograph
                    imgSubMenuPenLeft.Source = imgSubMenuStylographLeft.Source
                    ActiveTab = PenStyleEnum.Stylograph

                Case PenStyleEnum.Highlighter
                    imgSubMenuPenLeft.Source = imgSubMenuHighlighterLeft.Source
                    ActiveTab = PenStyleEnum.Highlighter
            End Select
        Else

            ShownSubMenu = GridSubMenuPenRight
            isLeftSubMenu = False

            Select Case PenStyle
                Case PenStyleEnum.Marker
                    imgSubMenuPenRight.Source = imgSubMenuMarkerRight.Source
                    ActiveTab = PenStyleEnum.Marker

                Case PenStyleEnum.Stylograph
                    imgSubMenuPenRight.Source = imgSubMenuStylographRight.Source
                    ActiveTab = PenStyleEnum.Stylograph

                Case PenStyleEnum.Highlighter
                    imgSubMenuPenRight.Source = imgSubMenuHighlighterRight.Source
                    ActiveTab = PenStyleEnum.Highlighter
            End Select
        End If

        AnimationFadeIn(ShownSubMenu, 200, 0, 1)

    End Sub

#End Region

#Region "imgEraser"

    ''' <summary>
    ''' Opens or toggles the eraser submenu, greys out undo and redo when there is nothing to step
    ''' through, and switches to the eraser at once.
    ''' </summary>
    Private Sub imgEraser_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgEraser.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next

        If isTrianglesSecondStep Then CancelDrawingOfTriangle()

        If ShownSubMenu IsNot Nothing Then
            If ShownSubMenu.Name = GridSubMenuEraserRight.Name Or ShownSubMenu.Name = GridSubMenuEraserLeft.Name Then
                CollapseSubMenus()
                Exit Sub
            Else
                CollapseSubMenus()
            End If
        End If

        If cnvMainMenu.Margin.Left + 470 > Me.Width Then
            ShownSubMenu = GridSubMenuEraserLeft
            isLeftSubMenu = True

            ' The redo icon is greyed when iRedo is 0. The undo icon is greyed when FrameNo is 0.
            If iRedo = 0 Then
                imgGrayedRedoLeft.Visibility = Visibility.Visible
            Else
                imgGrayedRedoLeft.Visibility = Visibility.Collapsed

            End If

            If FrameNo = 0 Then
                imgGrayedUndoLeft.Visibility = Visibility.Visible
            Else
                imgGrayedUndoLeft.Visibility = Visibility.Collapsed
            End If

        Else
            ShownSubMenu = GridSubMenuEraserRight
            isLeftSubMenu = False

            If iRedo = 0 Then
                imgGrayedRedoRight.Visibility = Visibility.Visible
            Else
                imgGrayedRedoRight.Visibility = Visibility.Collapsed
            End If

            If FrameNo = 0 Then
                imgGrayedUndoRight.Visibility = Visibility.Visible
            Else
                imgGrayedUndoRight.Visibility = Visibility.Collapsed
            End If
        End If
        ' The prior tool is saved before ActivateEraser changes DrawState, so the submenu's undo,
        ' redo and curtain actions can restore it.
        DrawStateBeforeEraserMenu = DrawState
        ' The argument here is 0, unlike the 1 to 4 that the submenu's size row passes.
        ActivateEraser(0)

        AnimationFadeIn(ShownSubMenu, 200, 0, 1)

    End Sub

#End Region

#Region "imgShape"

    ''' <summary>
    ''' Opens or toggles the shape submenu on the side chosen by the same 470-unit rule as the other
    ''' menus.
    ''' </summary>
    Private Sub imgShape_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgShape.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next

        If isTrianglesSecondStep Then CancelDrawingOfTriangle()
        If ShownSubMenu IsNot Nothing Then
            If ShownSubMenu.Name = GridSubMenuShapeRight.Name Or ShownSubMenu.Name = GridSubMenuShapeLeft.Name Then
                CollapseSubMenus()
                Exit Sub
            Else
                CollapseSubMenus()
            End If
        End If


        If cnvMainMenu.Margin.Left + 470 > Me.Width Then
            ShownSubMenu = GridSubMenuShapeLeft
            isLeftSubMenu = True

        Else
            ShownSubMenu = GridSubMenuShapeRight
            isLeftSubMenu = False
        End If

        AnimationFadeIn(ShownSubMenu, 200, 0, 1)

    End Sub

#End Region


#Region "imgSettings"

    ''' <summary>
    ''' Closes any submenu, then centers the settings panel in the window and fades it in.
    ''' </summary>
    Private Sub imgSettings_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgSettings.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next

        If isTrianglesSecondStep Then CancelDrawingOfTriangle()
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()


        'Centralize
        Dim x As Integer = (Me.Width - borderSettings.Width) / 2
        ' VB's / gives a Double, which is rounded when stored in an Integer. For example, with
        ' Width 1366 and a panel width of 600, x becomes 383.
        Dim y As Integer = (Me.Height - borderSettings.Height) / 2
        borderSettings.Margin = New Thickness(x, y, 0, 0)

        ' When books are not allowed, the book-control label is hidden and lblAbout moves up to
        ' 204 to fill the gap.
        If isBookAllowed = False Then
            lblSettingsBookControl.Visibility = Visibility.Collapsed
            lblAbout.Margin = New Thickness(lblAbout.Margin.Left, 204, 0, 0)
        End If


        ResetSettingsWindow()

        GridLogo.Visibility = Windows.Visibility.Visible
        AnimationFadeIn(borderSettings, 200, 0, 1)

    End Sub

#End Region

#Region "imgColorSelector"

    ''' <summary>
    ''' Maps a click on the color grid to an RGB value. Rows are Y bands above 16 and columns are X
    ''' bands above 23, mostly 30 units each, with a last row that runs from 171 to 205. For
    ''' example, a click at (60, 70) falls in the band up to 81 and the column up to 83, which
    ''' selects (204, 221, 30). Clicks above 16, left of 23, right of 143 or below 205 match no
    ''' color and change nothing.
    ''' </summary>
    Private Sub imgColorSelector_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgColorSelector.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next
        Dim pPoint As Windows.Point
        pPoint = e.GetPosition(sender)

        ' The Case Is <= tests are checked in order, so each band starts where the previous one
        ' ended.
        Select Case pPoint.Y

            Case Is <= 16
                Exit Sub

            Case Is <= 51
                Select Case pPoint.X

                    Case Is <= 23
                        Exit Sub
                    Case Is <= 53
                        ' R = 94, G =  124, B = 139 P =23, 34
                        SelectColorFromCartela(94, 124, 139)

                    Case Is <= 83
                        ' R = 136, G =  196, B = 64 P = 53, 34
                        SelectColorFromCartela(136, 196, 64)

                    Case Is <= 113
                        ' R = 28, G =  230, B = 0 P = 83, 34
                        SelectColorFromCartela(28, 230, 0)

                    Case Is <= 143
                        ' R = 246, G =  64, B = 44 P = 113, 34
                        SelectColorFromCartela(246, 64, 44)

                End Select

            Case Is <= 81
                Select Case pPoint.X

                    Case Is <= 23
                        Exit Sub
                    Case Is <= 53
                        ' R = 157, G =  157, B = 157 P =23, 64
                        SelectColorFromCartela(157, 157, 157)

                    Case Is <= 83
                        ' R = 204, G =  221, B = 30 P = 53, 64
                        SelectColorFromCartela(204, 221, 30)

                    Case Is <= 113
                        ' R = 70, G =  175, B = 74 P = 83, 64
                        SelectColorFromCartela(70, 175, 74)

                    Case Is <= 143
                        ' R = 235, G =  20, B = 96 P = 113, 64
                        SelectColorFromCartela(235, 20, 96)
                End Select

            Case Is <= 111
                Select Case pPoint.X

                    Case Is <= 23
                        Exit Sub
                    Case Is <= 53
                        ' R = 88, G =  89, B = 91 P =23, 94
                        SelectColorFromCartela(88, 89, 91)

                    Case Is <= 83
                        ' R = 255, G =  236, B = 22 P = 53, 94
                        SelectColorFromCartela(255, 236, 22)

                    Case Is <= 113
                        ' R = 0, G =  150, B = 135 P = 83, 94
                        SelectColorFromCartela(0, 150, 135)

                    Case Is <= 143
                        ' R = 156, G =  26, B = 177 P = 113, 94
                        SelectColorFromCartela(156, 26, 177)

                        ' Row 4
                End Select

            Case Is <= 141

                Select Case pPoint.X

                    Case Is <= 23
                        Exit Sub
                    Case Is <= 53
                        ' R = 122, G =  85, B = 71 P =23, 124
                        SelectColorFromCartela(122, 85, 71)

                    Case Is <= 83
                        ' R = 255, G =  193, B = 0 P = 53, 124
                        SelectColorFromCartela(255, 193, 0)

                    Case Is <= 113
                        ' R = 0, G =  187, B = 213 P = 83, 124
                        SelectColorFromCartela(0, 187, 213)

                    Case Is <= 143
                        ' R = 96, G =  0, B = 128 P = 113, 124
                        SelectColorFromCartela(96, 0, 128)

                        ' Row 5
                End Select
            Case Is <= 171
                Select Case pPoint.X

                    Case Is <= 23
                        Exit Sub
                    Case Is <= 53
                        ' R = 142, G =  86, B = 46 P =23, 154
                        SelectColorFromCartela(142, 86, 46)

                    Case Is <= 83
                        ' R = 255, G =  152, B = 0 P = 53, 154
                        SelectColorFromCartela(255, 152, 0)

                    Case Is <= 113
                        ' R = 16, G =  147, B = 245 P = 83, 154
                        SelectColorFromCartela(16, 147, 245)

                    Case Is <= 143
                        ' R = 102, G =  51, B = 185 P = 113, 154
                        SelectColorFromCartela(102, 51, 185)

                        ' Row 6
                End Select
            Case Is <= 205
                Select Case pPoint.X

                    Case Is <= 23
                        Exit Sub
                    Case Is <= 53
                        ' R = 255, G =  85, B = 5 P =23, 184
                        SelectColorFromCartela(255, 85, 5)

                    Case Is <= 83
                        ' R = 230, G =  27, B = 27 P = 53, 184
                        SelectColorFromCartela(230, 27, 27)

                    Case Is <= 113
                        ' R = 0, G =  77, B = 230 P = 83, 184
                        SelectColorFromCartela(0, 77, 230)

                    Case Is <= 143
                        ' R = 61, G =  77, B = 183 P = 113, 184
                        SelectColorFromCartela(61, 77, 183)
                End Select

        End Select
    End Sub

#End Region

#Region "ShownSubMenus"

    ''' <summary>
    ''' Decodes a click on either eraser submenu variant. The top row holds undo, redo and
    ''' ShowCurtainSelection, and the second row holds eraser sizes 1 to 4. pFav lets a caller
    ''' supply a fixed point instead of the mouse position.
    ''' </summary>
    Private Sub SubMenuEraser_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs, Optional pFav As Point = Nothing) Handles GridSubMenuEraserLeft.MouseLeftButtonUp,
                                                                                   GridSubMenuEraserRight.MouseLeftButtonUp

        If IgnoreErrors Then On Error Resume Next
        Dim pPoint As Windows.Point

        ' Point is a structure, so Nothing here means (0, 0). A pFav of (0, 0) cannot be told
        ' apart from an omitted one, and the mouse position is used instead.
        If pFav = Nothing Then
            pPoint = e.GetPosition(sender)
        Else
            pPoint = pFav
        End If

        Select Case pPoint.Y

            ' Y up to 12 is the top edge. The next band, from 12 to 48, holds the action icons.
            Case Is <= 12
                Exit Sub

            Case Is <= 48
                Select Case pPoint.X
                    Case Is <= 16
                        Exit Sub

                    Case Is <= 65
                        ' If the eraser was opened from another tool, that tool is restored before
                        ' the action runs. Shape states go back through ActivateShape and anything
                        ' else through ActivatePen.
                        If DrawStateBeforeEraserMenu <> DrawStateEnum.Eraser Then
                            ' ShownSubMenu is cleared during the activation and put back
                            ' afterward, so the activation call sees no open submenu while this
                            ' menu stays referenced.
                            Dim m As Grid = ShownSubMenu
                            ShownSubMenu = Nothing

                            If DrawStateBeforeEraserMenu = DrawStateEnum.Arrow Or DrawStateBeforeEraserMenu = DrawStateEnum.DashLine Or DrawStateBeforeEraserMenu = DrawStateEnum.Ellipse Or DrawStateBeforeEraserMenu = DrawStateEnum.Line Or DrawStateBeforeEraserMenu = DrawStateEnum.Rectangle Or DrawStateBeforeEraserMenu = DrawStateEnum.Triangle Then
                                ActivateShape(DrawStateBeforeEraserMenu)
                            Else
                                ActivatePen()
                            End If

                            ShownSubMenu = m
                            ' Setting the saved state to Eraser makes the restore run only once
                            ' per opening of the menu.
                            DrawStateBeforeEraserMenu = DrawStateEnum.Eraser
                        End If
                        UndoIt()

                    Case Is <= 110
                        If DrawStateBeforeEraserMenu <> DrawStateEnum.Eraser Then
                            Dim m As Grid = ShownSubMenu
                            ShownSubMenu = Nothing

                            If DrawStateBeforeEraserMenu = DrawStateEnum.Arrow Or DrawStateBeforeEraserMenu = DrawStateEnum.DashLine Or DrawStateBeforeEraserMenu = DrawStateEnum.Ellipse Or DrawStateBeforeEraserMenu = DrawStateEnum.Line Or DrawStateBeforeEraserMenu = DrawStateEnum.Rectangle Or DrawStateBeforeEraserMenu = DrawStateEnum.Triangle Then
                                ActivateShape(DrawStateBeforeEraserMenu)
                            Else
                                ActivatePen()
                            End If

                            ShownSubMenu = m
                            DrawStateBeforeEraserMenu = DrawStateEnum.Eraser
                        End If
                        RedoIt()

                    Case Is <= 153
                        If DrawStateBeforeEraserMenu <> DrawStateEnum.Eraser Then
                            Dim m As Grid = ShownSubMenu
                            ShownSubMenu = Nothing

                            If DrawStateBeforeEraserMenu = DrawStateEnum.Arrow Or DrawStateBeforeEraserMenu = DrawStateEnum.DashLine Or DrawStateBeforeEraserMenu = DrawStateEnum.Ellipse Or DrawStateBeforeEraserMenu = DrawStateEnum.Line Or DrawStateBeforeEraserMenu = DrawStateEnum.Rectangle Or DrawStateBeforeEraserMenu = DrawStateEnum.Triangle Then
                                ActivateShape(DrawStateBeforeEraserMenu)
                            Else
                                ActivatePen()
                            End If

                            ShownSubMenu = m
                            DrawStateBeforeEraserMenu = DrawStateEnum.Eraser
                        End If
                        ShowCurtainSelection()

                End Select

            ' The band from 48 to 86 holds the size buttons. Each one closes the menu and
            ' activates the eraser at sizes 1 to 4, left to right.
            Case Is <= 86

                Select Case pPoint.X

                    Case Is <= 16
                        Exit Sub
                    Case Is <= 47
                        CollapseSubMenus()
                        ActivateEraser(1)

                    Case Is <= 76
                        CollapseSubMenus()
                        ActivateEraser(2)

                    Case Is <= 111
                        CollapseSubMenus()
                        ActivateEraser(3)

                    Case Is <= 153
                        CollapseSubMenus()
                        ActivateEraser(4)
                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Decodes a click on either pen submenu variant. The rows are style tabs, colors 1 to 4,
    ''' colors 5 and 6 with the color grid and no-pen, ink sizes 1 to 6, and ink sizes 7 to 11. pFav
    ''' works as in the eraser handler.
    ''' </summary>
    Private Sub SubMenuPen_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs, Optional pFav As Point = Nothing) Handles GridSubMenuPenLeft.MouseLeftButtonUp,
                                                                               GridSubMenuPenRight.MouseLeftButtonUp

        If IgnoreErrors Then On Error Resume Next
        Dim pPoint As Windows.Point
        If pFav = Nothing Then
            pPoint = e.GetPosition(sender)
        Else
            pPoint = pFav
        End If

        Select Case pPoint.Y

            Case Is <= 10
                Exit Sub

            ' The tab row updates the header image for the side in use. A new tab is applied
            ' straight away only when the pen is the active tool. Otherwise only ActiveTab
            ' changes, and PenStyle waits until a color is chosen.
            Case Is <= 32
                Select Case pPoint.X
                    Case Is <= 16
                        Exit Sub

                    Case Is <= 65
                        If isLeftSubMenu = False Then
                            imgSubMenuPenRight.Source = imgSubMenuMarkerRight.Source
                        Else
                            imgSubMenuPenLeft.Source = imgSubMenuMarkerLeft.Source
                        End If
                        If ActiveTab <> PenStyleEnum.Marker Then
                            ActiveTab = PenStyleEnum.Marker
                            If imgPen.Tag = DrawStateEnum.Pen Then
                                PenStyle = ActiveTab
                                ' ChangeColor(ColorNo) reapplies the current color, so switching
                                ' style keeps the color choice.
                                ChangeColor(ColorNo)
                                ActivatePen()
                            End If
                        End If
                    Case Is <= 106
                        If isLeftSubMenu = False Then
                            imgSubMenuPenRight.Source = imgSubMenuStylographRight.Source
                        Else
                            imgSubMenuPenLeft.Source = imgSubMenuStylographLeft.Source
                        End If
                        If ActiveTab <> PenStyleEnum.Stylograph Then
                            ActiveTab = PenStyleEnum.Stylograph
                            If imgPen.Tag = DrawStateEnum.Pen Then
                                PenStyle = ActiveTab
                                ChangeColor(ColorNo)
                                ActivatePen()
                            End If
                        End If
                    Case Is <= 152
                        If isLeftSubMenu = False Then
                            imgSubMenuPenRight.Source = imgSubMenuHighlighterRight.Source
                        Else
                            imgSubMenuPenLeft.Source = imgSubMenuHighlighterLeft.Source
                        End If
                        If ActiveTab <> PenStyleEnum.Highlighter Then
                            ActiveTab = PenStyleEnum.Highlighter

                            If imgPen.Tag = DrawStateEnum.Pen Then
                                PenStyle = ActiveTab
                                ChangeColor(ColorNo)
                                ActivatePen()
                            End If
                        End If
                End Select

            ' Each color button first commits the tab being viewed as PenStyle, then applies the
            ' color, activates the pen and closes the menu.
            Case Is <= 69

                Select Case pPoint.X
                    Case Is <= 16
                        Exit Sub

                    Case Is <= 50
                        PenStyle = ActiveTab
                        ChangeColor(1)
                        ActivatePen()
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 84
                        PenStyle = ActiveTab
                        ChangeColor(2)
                        ActivatePen()
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 118
                        PenStyle = ActiveTab
                        ChangeColor(3)
                        ActivatePen()
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 152
                        PenStyle = ActiveTab
                        ChangeColor(4)
                        ActivatePen()
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
                End Select

            Case Is <= 105
                Select Case pPoint.X
                    Case Is <= 16
                        Exit Sub
                    Case Is <= 50
                        PenStyle = ActiveTab
                        ChangeColor(5)
                        ActivatePen()
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 84
                        PenStyle = ActiveTab
                        ChangeColor(6)
                        ActivatePen()
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
                    ' The color grid opens only after the submenu has collapsed.
                    Case Is <= 118
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
                        ShowColorSelector()

                    ' No-pen turns drawing off. It records NoPen in both DrawState and imgPen.Tag,
                    ' disables the canvas and shows the no-pen icon that matches ActiveTab. The
                    ' restore path of the hand/pen button checks this state and does not activate
                    ' the pen.
                    Case Is <= 152
                        DrawState = DrawStateEnum.NoPen
                        imgPen.Tag = DrawState
                        inkCanvas.Background = Brushes.Transparent
                        inkCanvas.IsEnabled = False
                        Select Case ActiveTab
                            Case PenStyleEnum.Marker
                                imgPen.Source = imgNoPen.Source
                            Case PenStyleEnum.Highlighter
                                imgPen.Source = imgHighlighterNoPen.Source
                            Case PenStyleEnum.Stylograph
                                imgPen.Source = imgStylographNoPen.Source
                        End Select
                        imgTickOfPen.Visibility = Visibility.Collapsed
                        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
                End Select

            ' Ink sizes 1 to 6 sit in the band from 105 to 137. The menu closes only when the
            ' viewed tab equals PenStyle, so it stays open while another style's tab is being
            ' browsed.
            Case Is <= 137
                Select Case pPoint.X
                    Case Is <= 16
                        Exit Sub
                    Case Is <= 31
                        ChangeInkSize(1)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 50
                        ChangeInkSize(2)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 70
                        ChangeInkSize(3)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 94
                        ChangeInkSize(4)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 121
                        ChangeInkSize(5)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 151
                        ChangeInkSize(6)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()
                End Select

            ' The last band, from 137 to 173, holds ink sizes 7 to 11 and uses the same collapse
            ' rule as the row above.
            Case Is <= 173
                Select Case pPoint.X
                    Case Is <= 16
                        Exit Sub
                    Case Is <= 35
                        ChangeInkSize(7)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 58
                        ChangeInkSize(8)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 87
                        ChangeInkSize(9)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 118
                        ChangeInkSize(10)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()

                    Case Is <= 152
                        ChangeInkSize(11)
                        ChangeInkSizeFrame()
                        If ActiveTab = PenStyle And ShownSubMenu IsNot Nothing Then CollapseSubMenus()
                End Select
        End Select

    End Sub

#End Region


End Class
