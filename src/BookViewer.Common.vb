Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports System.Windows.Ink
Imports System.Threading
Imports System.Net.NetworkInformation
Imports System.Windows.Input.StylusDevice
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation.Provider
Partial Public Class BookViewer
    Inherits Window

    Private Sub ActivatePen()
        On Error Resume Next

        'Change draw state
        DrawState = DrawStateEnum.Pen

        'Set tag for the condition of side ribbon pen button
        imgPen.Tag = DrawState

        'Set the ink width and height again
        'The function containes DrawState selection since width and height values 
        'are different depending on draw state (pen, highliter or marker)
        Call ChangeInkSize()

        'Activate ink canvas and set default to draw
        inkCanvas.EditingMode = InkCanvasEditingMode.Ink
        ' A brush with alpha 1 is almost invisible but not null, so the canvas takes pen and mouse
        ' input across its whole area while the page beneath stays visible.
        inkCanvas.Background = New Media.SolidColorBrush(Color.FromArgb(1, 0, 0, 0))
        inkCanvas.IsEnabled = True
        inkCanvas.Visibility = Windows.Visibility.Visible

        'Select pen image
        Call ChangePenImage()

        'Change Tick of draw state mode
        Call ChangeTickOfMode()

        'Assign current DrawState to DrawStateBeforeAction
        DrawStateBeforeAction = DrawState

        'Set appearance of cursor
        If FirstStylusDeviceID = -2 Then inkCanvas.UseCustomCursor = True

    End Sub

    Private Sub ActivateShape(NewShape As DrawStateEnum)
        On Error Resume Next

        'Set drawstate
        DrawState = NewShape

        'Clear and initialize variables
        Select Case DrawState
            Case DrawStateEnum.Triangle
                ' ReDim drops any points from an earlier triangle and leaves indices 0 to 3 empty.
                ReDim TrianglePoints(3)
            Case DrawStateEnum.DashLine
                ReDim strokeDash(0)
        End Select

        'Set inkcanvas editing mode not to draw free hand strokes.
        inkCanvas.EditingMode = InkCanvasEditingMode.None

        'If there is a shown menu, collapse it
        If Not ShownSubMenu Is Nothing Then Call CollapseSubMenus()

        'Change Tick of draw state mode
        Call ChangeTickOfMode()

    End Sub

    Private Sub ClearCanvas()
        On Error Resume Next

        ' Set by every step that records an undo entry; nothing after the steps runs unless one of
        ' them changed something.
        Dim ChangeMade As Boolean = False

        'If eraser mode is on, change it to pen mode
        If DrawState = DrawStateEnum.Eraser Then Call ActivatePen()

        'If library related objects are visible
        'collapse cnvLibrary and btnLayerSelectionDown and create a copy of the current layer in a collapsed layer
        If cnvLibrary.Visibility = Windows.Visibility.Visible Then cnvLibrary.Visibility = Windows.Visibility.Collapsed
        If cnvLibraryBack.Visibility = Windows.Visibility.Visible Then
            cnvLibraryBack.Visibility = Windows.Visibility.Collapsed
            iCollapsedLibraries += 1
            ' The record arrays are filled from index 1 and grow by one per collapse; index 0 is
            ' never written here.
            ReDim Preserve FrameNoOfLibraryCollapsed(iCollapsedLibraries)
            FrameNoOfLibraryCollapsed(iCollapsedLibraries) = FrameNo + 1
            ChangeMade = True
        End If

        'Collapse backgrounds
        If cnvBackgroundPaper.Visibility = Windows.Visibility.Visible Then
            cnvBackgroundPaper.Visibility = Windows.Visibility.Collapsed
            iCollapsedBackgrounds += 1
            ReDim Preserve FrameNoOfBackgroundCollapsed(iCollapsedBackgrounds)
            FrameNoOfBackgroundCollapsed(iCollapsedBackgrounds) = FrameNo + 1
            ChangeMade = True
        End If

        'Remove curtain
        If cnvCurtain.Visibility = Windows.Visibility.Visible Then
            Call RemoveCurtain()

            'Return stroke number
            FrameNo -= 1

            ChangeMade = True
        End If

        'Don't clear strokes if any modal window is visible
        If cnvBookPane.Visibility = Windows.Visibility.Visible And isBookControlPad = False And cnvBookPane.Tag <> "LetClearingOfStrokes" And isBrowserVisible = False Then
        Else
            'Don't record of undo stack if there is no stroke on canvas
            If inkCanvas.Strokes.Count > 0 Then
                'increase number of erase moves
                iErase += 1
                ReDim Preserve FrameNoOfErase(iErase)
                ' Every record made by one clear stores FrameNo + 1, the frame number this clear
                ' takes when FrameNo is raised at the end, so undo can find all parts of the clear
                ' by one number.
                FrameNoOfErase(iErase) = FrameNo + 1
                ReDim Preserve UndoStrokeCollectionStack(iErase)
                ' StrokeCollection.Clone makes a deep copy, so the saved undo entry keeps its
                ' strokes after the live collection is cleared on the next line.
                UndoStrokeCollectionStack(iErase) = inkCanvas.Strokes.Clone
                inkCanvas.Strokes.Clear()
                ChangeMade = True
            End If
        End If

        'If any change is made, increase stroke number end of the procedure
        If ChangeMade Then
            ' FrameNo is raised once per clear, however many layers were hidden; a clear that
            ' changed nothing records nothing and keeps the redo list.
            FrameNo += 1

            'Clear the redo array if any stroke is earsed (after any drawing)
            If iRedo <> 0 Then ResetRedo()

            'Give contrast to the undo image of favorite after erasing anything for the first time
            If FrameNo = 1 Then Call SelectUndoImageOfFav()
        End If

    End Sub

    Private Sub CollapseSubMenus()
        On Error Resume Next

        'If there is a shown submenu
        'hide it and set it to null
        If Not ShownSubMenu Is Nothing Then
            ShownSubMenu.Visibility = Windows.Visibility.Collapsed
            ' Clearing the reference tells later checks, such as in ActivateShape, that no submenu
            ' is open.
            ShownSubMenu = Nothing
        End If

    End Sub

    Private Sub CancelDrawingOfTriangle()
        On Error Resume Next

        'Set trianglesecondstep condition to false to cancel second step
        isTrianglesSecondStep = False

        'Remove added half-built stroke
        inkCanvas.Strokes.Remove(st)
        st = Nothing

    End Sub

    Private Sub CheckPrevinstanceAndCommandLineArguments()
        On Error Resume Next

        Dim sCommandLineArgs As String()
        Dim iCmArg As Integer
        Dim iCountOfProcOfMainPrg As Integer
        sCommandLineArgs = Environment.GetCommandLineArgs()

        'loop for command line arguments
        For iCmArg = 0 To sCommandLineArgs.Length - 1

            'if the application is started with /PreLoad argument, don't start it
            If sCommandLineArgs(iCmArg) = "/PreLoad" Then
                End

                'if the application is started with /Restart argument, skip the instance check
            ElseIf sCommandLineArgs(iCmArg) = "/Restart" Then
                'this is a restart, not to do any check
                isRestarting = True
                ' Leaving here skips the copy count below, so a restart is not ended by the old
                ' process while it still exists.
                Exit Sub

            End If
        Next
        'find the count of an application if there are multiple instances
        iCountOfProcOfMainPrg = Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length - 1
        'if there are multiple instances
        If iCountOfProcOfMainPrg > 0 Then
            End
        End If

    End Sub

    Private Sub CloseMe(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lblCloseLeft.MouseLeftButtonUp, lblCloseRight.MouseLeftButtonUp
        On Error Resume Next

        ' When the 200 ms fade ends, AnimationFadeOutEnded matches this window by name, closes it
        ' and ends the process.
        AnimationFadeOut(Me, 200)

    End Sub

    Private Sub SetWindowSize()
        On Error Resume Next

        'if this is the first loop, or main frame hasn't its original size (not to prevent other windows to maximize window's size)
        If Not Me.Left = SystemParameters.WorkArea.Left Or
           Not Me.Top = SystemParameters.WorkArea.Top Or
           Not Me.Width = SystemParameters.WorkArea.Width Or
           Not Me.Height = SystemParameters.WorkArea.Height Then

            'set windows width and height and left and top according to desktop workarea
            Me.Left = SystemParameters.WorkArea.Left
            Me.Top = SystemParameters.WorkArea.Top
            Me.Width = SystemParameters.WorkArea.Width
            Me.Height = SystemParameters.WorkArea.Height

            If isSideArrowsEnabled Then
                'draw side arrows below the mainscreen, in first loop
                borderSideArrowRight.Margin = New Thickness(Me.Width - imgSideArrowRight.Width, Me.Height - imgSideArrowRight.Height, 0, 0)
                ' The From value is read before AnimationFadeIn sets opacity to 0, so the arrow
                ' fades from its earlier opacity rather than from 0.
                AnimationFadeIn(borderSideArrowRight, 500, borderSideArrowRight.Opacity)

                borderSideArrowLeft.Margin = New Thickness(0, Me.Height - imgSideArrowLeft.Height, 0, 0)
                AnimationFadeIn(borderSideArrowLeft, 500, borderSideArrowLeft.Opacity)
            End If

            'resize the inkcanvas to fit the screen
            If cnvBookPane.Visibility = Windows.Visibility.Collapsed Then
                inkCanvas.Width = Me.Width
                inkCanvas.Height = Me.Height
                inkCanvas.Margin = New Thickness(0, 0, 0, 0)
            End If
            rectFrame.Width = Me.Width
            rectFrame.Height = Me.Height
        End If

    End Sub

    Private Sub InitTimers()
        On Error Resume Next

        'initiate timer interval,  ad add an handler to it
        tmrDelayedStopper = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1)}
        AddHandler tmrDelayedStopper.Tick, AddressOf tmrDelayedStopper_Tick

        'initiate timer interval,  ad add an handler to it
        tmrBookCommand = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1)}
        AddHandler tmrBookCommand.Tick, AddressOf tmrBookCommand_Tick

        '100 milliseconds velocity counter timer
        'initiate timer interval,  ad add an handler to it
        tmrVelocity = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 100)}
        AddHandler tmrVelocity.Tick, AddressOf tmrVelocity_Tick

        'initiate timer interval,  ad add an handler to it
        tmrAcceleration = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1)}
        AddHandler tmrAcceleration.Tick, AddressOf tmrAcceleration_Tick

        'initiate timer interval,  ad add an handler to it
        tmrSideArrows = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1)}
        AddHandler tmrSideArrows.Tick, AddressOf tmrSideArrows_Tick

        'initiate timer interval,  ad add an handler to it
        tmrShortGesture = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 1)}
        AddHandler tmrShortGesture.Tick, AddressOf tmrShortGesture_Tick


        'initiate timer interval,  ad add an handler to it
        tmrReShowSideArrowRight = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 5, 0)}
        AddHandler tmrReShowSideArrowRight.Tick, AddressOf tmrReShowSideArrowRight_Tick

        tmrReShowSideArrowLeft = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 5, 0)}
        AddHandler tmrReShowSideArrowLeft.Tick, AddressOf tmrReShowSideArrowLeft_Tick

        ' Only this timer starts on creation; the others tick only after they are started
        ' elsewhere.
        tmrOperationsAfterLoading = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 100), .IsEnabled = True}
        AddHandler tmrOperationsAfterLoading.Tick, AddressOf tmrOperationsAfterLoading_Tick

    End Sub

    Private Function CheckInternetConnectivity() As Boolean
        Try

            Dim myPing As New Ping
            Dim host As String = "google.com"
            Dim buffer(31) As [Byte]
            Dim timeout As Integer = 1000
            Dim pingOptions As New PingOptions
            ' Send blocks the calling thread for up to the 1000 ms timeout plus name lookup; the
            ' 32 byte buffer is the ping payload.
            Dim reply As PingReply = myPing.Send(host, timeout, buffer, pingOptions)
            Return reply.Status = IPStatus.Success

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' AniObject is late bound and must offer Opacity, Visibility, Name and BeginAnimation; members
    ''' are found at run time.
    ''' </summary>
    Private Sub AnimationFadeIn(AniObject As Object, AniDuration As Integer, Optional AniFrom As Double = 0, Optional AniTo As Double = 1)

        'set opacity of the shape as zero and make it visible (for the animation.)
        AniObject.Opacity = 0
        AniObject.Visibility = Windows.Visibility.Visible

        Dim GoDouble As DoubleAnimation

        'create the animation, set from to, to and duration

        GoDouble = New DoubleAnimation() With {
            .From = AniFrom,
            .[To] = AniTo,
            .Duration = New Duration(TimeSpan.FromMilliseconds(AniDuration))}

        'assign the clicked object to the object that will be started to fade in after animation
        'after the animation ends, call FadeInEnded
        FadeInObject = AniObject
        ' FadeInObject holds only the latest fade-in; if two fade-ins overlap, the handler of the
        ' first one works on the second object.
        AddHandler GoDouble.Completed, AddressOf AnimationFadeInEnded

        'begin the animation
        AniObject.BeginAnimation(UIElement.OpacityProperty, Nothing)
        AniObject.BeginAnimation(UIElement.OpacityProperty, GoDouble)
    End Sub
    Private Sub AnimationFadeInEnded()
        On Error Resume Next

        'fadein animations ends here, assign here methods including in animation started objects with their names
        'after ended, starting animation pans (since they are long ones) their containing canvasses should be invisible
        'if clicked object's name is cnvBookPane, hide browser controlbar too

        Select Case FadeInObject.Name
            Case borderBrowserControls.Name
                If Not isMinimized Then
                    'close only book pane (hide browser controls and close book pane)
                    Call imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
                    If GridBookMenu.Visibility = Windows.Visibility.Visible Then GridBookMenu.Visibility = Windows.Visibility.Collapsed

                End If
        End Select

    End Sub
    Private Sub AnimationFadeOut(AniObject As Object, AniDuration As Integer, Optional AniFrom As Double = 1, Optional AniTo As Double = 0)

        'create the animation, set from to, to and duration
        Dim GoDouble = New DoubleAnimation() With {
            .From = AniFrom,
            .[To] = AniTo,
            .Duration = New Duration(TimeSpan.FromMilliseconds(AniDuration))}

        'assign the clicked object to the object that will be started to fade out after animation
        'after the animation ends, call FadeOutEnded
        FadeOutObject = AniObject
        ' FadeOutObject holds only the latest fade-out, so the handler acts on whichever object
        ' was faded out last.
        AddHandler GoDouble.Completed, AddressOf AnimationFadeOutEnded

        'begin the animation
        AniObject.BeginAnimation(UIElement.OpacityProperty, Nothing)
        AniObject.BeginAnimation(UIElement.OpacityProperty, GoDouble)
    End Sub
    Private Sub AnimationFadeOutEnded()
        On Error Resume Next

        ' A completed animation holds its final value, so Opacity reads the To value here; fades
        ' that stop above 0 keep the object visible and run none of the cases.
        If FadeOutObject.opacity = 0 Then
            'make clicked object containing canvas collapsed
            FadeOutObject.Visibility = Windows.Visibility.Collapsed

            'fadeout animations ends here, assign here methods including in animation started objects with their names
            'after ended, starting animation pans (since they are long ones) their containing canvasses should be invisible
            'if clicked object's name is borderBrowserControls, hide browser too

            Select Case FadeOutObject.Name
                Case Me.Name
                    ' The window is closed and then the whole process is stopped with End.
                    Me.Close()
                    End

                Case borderBrowserControls.Name
                    borderBrowserControls.Visibility = Windows.Visibility.Collapsed
                    ' Navigating to about:blank unloads the shown page, so nothing keeps running
                    ' behind the hidden browser.
                    winBrowser.WebBrowser1.Source = New Uri("about:blank")
                    winBrowser.WebBrowser1.Tag = New Uri("about:blank")
                    ' A 1 ms fade brings this handler back with winBrowser as FadeOutObject, which
                    ' collapses it once its opacity reaches 0.
                    Call AnimationFadeOut(winBrowser, 1)

                    'system editor
                    cnvEditor.Visibility = Windows.Visibility.Collapsed

                Case Else

            End Select
        End If
    End Sub

    Private Sub ChangeColor(NewColorNo As Byte)
        On Error Resume Next

        'Set selected color number
        ColorNo = NewColorNo

        'Change color
        Select Case ColorNo
            Case 1

                ' The colour depends on PenStyle as well as ColorNo, so this must run again
                ' whenever PenStyle changes.
                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        InkColor = Color.FromArgb(255, 255, 0, 0)
                    Case PenStyleEnum.Stylograph
                        InkColor = Color.FromArgb(255, 230, 27, 27)
                    Case PenStyleEnum.Highlighter
                        InkColor = Color.FromArgb(255, 255, 0, 255)
                End Select
            Case 2

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        InkColor = Color.FromArgb(255, 0, 0, 255)
                    Case PenStyleEnum.Stylograph
                        InkColor = Color.FromArgb(255, 0, 0, 157)
                    Case PenStyleEnum.Highlighter
                        InkColor = Color.FromArgb(255, 1, 255, 255)
                End Select

            Case 3

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        InkColor = Color.FromArgb(255, 0, 110, 0)
                    Case PenStyleEnum.Stylograph
                        InkColor = Color.FromArgb(255, 0, 110, 0)
                    Case PenStyleEnum.Highlighter
                        InkColor = Color.FromArgb(255, 0, 255, 1)
                End Select

            Case 4

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        InkColor = Color.FromArgb(255, 255, 115, 0)
                    Case PenStyleEnum.Stylograph
                        InkColor = Color.FromArgb(255, 255, 152, 0)
                    Case PenStyleEnum.Highlighter
                        InkColor = Color.FromArgb(255, 255, 255, 1)
                End Select

            Case 5

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        InkColor = Colors.Black
                    Case PenStyleEnum.Stylograph
                        InkColor = Color.FromArgb(255, 20, 20, 20)
                    Case PenStyleEnum.Highlighter
                        InkColor = Colors.Black
                End Select

            Case 6

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        InkColor = Colors.White
                    Case PenStyleEnum.Stylograph
                        InkColor = Colors.White
                    Case PenStyleEnum.Highlighter
                        InkColor = Colors.White
                End Select
        End Select

        'change inkcanvas.DefaultDrawingAttributes.color value to new ink color value
        inkCanvas.DefaultDrawingAttributes.Color = InkColor


    End Sub

    Private Sub ChangeInkSize(Optional NewInkSize As Byte = 0)
        On Error Resume Next

        'if newinksize is expressly set
        If NewInkSize > 0 Then InkSize = NewInkSize

        'find scale ratio of ink
        '-----------------------
        'if bookpane is visible, make your calculation with current ratio appropriate to values used in visual studio
        '(unscaling)
        'since 6.0 unit for width and height is ok. according to the scale ratio of book, the ratio of ink is now found
        If cnvBookPane.Visibility = Windows.Visibility.Visible Then

            ' Ink widths are set in book units, so they are divided by the book scale over 6.
            ' Example: ScaleRatioOfBook 12 gives ScaleRatioOfInk 2, and a size 3 marker becomes
            ' 1.5 units wide, which shows at about 3 once the book is scaled by 2.
            ScaleRatioOfInk = ScaleRatioOfBook / 6

        Else
            'if its normal mode
            'make it 1
            ScaleRatioOfInk = 1
        End If

        'select for ink size
        Select Case InkSize
            Case 1
                'set value of point transormation (add of line width to width and height)
                ShapeSize = 1 / ScaleRatioOfInk

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        inkCanvas.DefaultDrawingAttributes.Width = 1 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 1 / ScaleRatioOfInk
                    ' Highlighter tips are twice as high as they are wide at every size.
                    Case PenStyleEnum.Highlighter
                        inkCanvas.DefaultDrawingAttributes.Width = 5 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 10 / ScaleRatioOfInk
                    Case PenStyleEnum.Stylograph
                        inkCanvas.DefaultDrawingAttributes.Width = 0.75 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 2.25 / ScaleRatioOfInk
                End Select

            Case 2
                'set value of point transormation (add of line width to width and height)
                ShapeSize = 2 / ScaleRatioOfInk

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        inkCanvas.DefaultDrawingAttributes.Width = 2 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 2 / ScaleRatioOfInk
                    Case PenStyleEnum.Highlighter
                        inkCanvas.DefaultDrawingAttributes.Width = 8 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 16 / ScaleRatioOfInk
                    Case PenStyleEnum.Stylograph
                        inkCanvas.DefaultDrawingAttributes.Width = 1.25 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 3.75 / ScaleRatioOfInk

                End Select

            Case 3
                'set value of point transormation (add of line width to width and height)
                ShapeSize = 3 / ScaleRatioOfInk

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        inkCanvas.DefaultDrawingAttributes.Width = 3 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 3 / ScaleRatioOfInk
                    Case PenStyleEnum.Highlighter
                        inkCanvas.DefaultDrawingAttributes.Width = 11 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 22 / ScaleRatioOfInk
                    Case PenStyleEnum.Stylograph
                        inkCanvas.DefaultDrawingAttributes.Width = 1.75 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 6 / ScaleRatioOfInk

                End Select

            ' Sizes do not grow evenly: sizes 4, 5 and 6 map to 5, 10 and 22 units.
            Case 4
                'set value of point transormation (add of line width to width and height)
                ShapeSize = 5 / ScaleRatioOfInk

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        inkCanvas.DefaultDrawingAttributes.Width = 5 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 5 / ScaleRatioOfInk
                    Case PenStyleEnum.Highlighter
                        inkCanvas.DefaultDrawingAttributes.Width = 14 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 28 / ScaleRatioOfInk
                    Case PenStyleEnum.Stylograph
                        inkCanvas.DefaultDrawingAttributes.Width = 2.25 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 9 / ScaleRatioOfInk

                End Select

            Case 5
                'set value of point transormation (add of line width to width and height)
                ShapeSize = 10 / ScaleRatioOfInk

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        inkCanvas.DefaultDrawingAttributes.Width = 10 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 10 / ScaleRatioOfInk
                    Case PenStyleEnum.Highlighter
                        inkCanvas.DefaultDrawingAttributes.Width = 20 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 40 / ScaleRatioOfInk
                    Case PenStyleEnum.Stylograph
                        inkCanvas.DefaultDrawingAttributes.Width = 5 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 20 / ScaleRatioOfInk

                End Select

            Case 6
                'set value of point transormation (add of line width to width and height)
                ShapeSize = 22 / ScaleRatioOfInk

                Select Case PenStyle

                    Case PenStyleEnum.Marker
                        inkCanvas.DefaultDrawingAttributes.Width = 22 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 22 / ScaleRatioOfInk
                    Case PenStyleEnum.Highlighter
                        inkCanvas.DefaultDrawingAttributes.Width = 30 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 60 / ScaleRatioOfInk
                    Case PenStyleEnum.Stylograph
                        inkCanvas.DefaultDrawingAttributes.Width = 8 / ScaleRatioOfInk
                        inkCanvas.DefaultDrawingAttributes.Height = 35 / ScaleRatioOfInk
                End Select

        End Select

    End Sub

    Private Sub ChangeInkSizeFrame()
        On Error Resume Next

        'close all right and left picture of inksize rectangles
        imgSize1SelectionR.Visibility = Windows.Visibility.Collapsed
        imgSize2SelectionR.Visibility = Windows.Visibility.Collapsed
        imgSize3SelectionR.Visibility = Windows.Visibility.Collapsed
        imgSize4SelectionR.Visibility = Windows.Visibility.Collapsed
        imgSize5SelectionR.Visibility = Windows.Visibility.Collapsed
        imgSize6SelectionR.Visibility = Windows.Visibility.Collapsed
        imgSize1SelectionL.Visibility = Windows.Visibility.Collapsed
        imgSize2SelectionL.Visibility = Windows.Visibility.Collapsed
        imgSize3SelectionL.Visibility = Windows.Visibility.Collapsed
        imgSize4SelectionL.Visibility = Windows.Visibility.Collapsed
        imgSize5SelectionL.Visibility = Windows.Visibility.Collapsed
        imgSize6SelectionL.Visibility = Windows.Visibility.Collapsed

        'selecting which rectangle to show according to current infsize value
        Select Case InkSize
            Case 1
                'open right and left picture of inksize rectangles according to selected inksize
                imgSize1SelectionR.Visibility = Windows.Visibility.Visible
                imgSize1SelectionL.Visibility = Windows.Visibility.Visible
            Case 2
                'open right and left picture of inksize rectangles according to selected inksize
                imgSize2SelectionR.Visibility = Windows.Visibility.Visible
                imgSize2SelectionL.Visibility = Windows.Visibility.Visible
            Case 3
                'open right and left picture of inksize rectangles according to selected inksize
                imgSize3SelectionR.Visibility = Windows.Visibility.Visible
                imgSize3SelectionL.Visibility = Windows.Visibility.Visible
            Case 4
                'open right and left picture of inksize rectangles according to selected inksize
                imgSize4SelectionR.Visibility = Windows.Visibility.Visible
                imgSize4SelectionL.Visibility = Windows.Visibility.Visible
            Case 5
                'open right and left picture of inksize rectangles according to selected inksize
                imgSize5SelectionR.Visibility = Windows.Visibility.Visible
                imgSize5SelectionL.Visibility = Windows.Visibility.Visible
            Case 6
                'open right and left picture of inksize rectangles according to selected inksize
                imgSize6SelectionR.Visibility = Windows.Visibility.Visible
                imgSize6SelectionL.Visibility = Windows.Visibility.Visible
        End Select

    End Sub

End Class
