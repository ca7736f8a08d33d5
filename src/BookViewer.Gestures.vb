' Handles the settings panel, a multi-touch colour gesture, the glide of the main menu after a
' short gesture, background pictures and the eraser for the BookViewer window. GestureDown centres
' the gesture overlay on the touch point. GestureMove or GestureMoveWithManipulation then grows
' one of four direction circles as the finger travels, and GestureUp turns the chosen direction
' into a colour or eraser change. GestureUp can also start tmrShortGesture, whose ticks move the
' main menu toward the gesture start with decaying speed. The fields pTouch2Start, pTouch2End and
' SelectedGesture carry state between these calls, so GestureDown must run before either move
' method.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Media.Imaging
Imports System.Windows.Interop

Partial Public Class BookViewer
    Inherits Window

#Region "general Functions"
    ''' <summary>
    ''' Adds or removes the per-user Run registry value that starts the program at logon. While auto
    ''' start is on, the preload option is forced off and greyed, because both options write the
    ''' same value name.
    ''' </summary>
    Private Sub chkAutoStart_Click(sender As Object, e As RoutedEventArgs) Handles chkAutoStart.Click

        ' When IgnoreErrors is set, a failing statement is skipped and execution continues with
        ' the next one; every handler in this file follows this pattern.
        If IgnoreErrors Then On Error Resume Next

        Dim regKey As RegistryKey
        ' The key is opened writable (True) so that SetValue and DeleteValue below are allowed.
        regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Run", True)
        ' Full path of the running executable, built from the base directory plus the domain's
        ' friendly name.
        Dim ApplicationName As String = AppDomain.CurrentDomain.BaseDirectory + AppDomain.CurrentDomain.FriendlyName

        If chkAutoStart.IsChecked Then
            chkPreLoad.IsChecked = False
            chkPreLoad.IsEnabled = False
            textChkPreLoad.Foreground = Brushes.LightGray
            ' Stores the plain executable path with no arguments. DeleteValue in the other branch
            ' passes False, so a missing value raises no error.
            regKey.SetValue("Quateno Kalem", ApplicationName)
        Else
            chkPreLoad.IsEnabled = True
            textChkPreLoad.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
            regKey.DeleteValue("Quateno Kalem", False)
        End If
        regKey.Close()

    End Sub
    ''' <summary>
    ''' Writes the same Run value as auto start, but with a " /PreLoad" argument. It only acts while
    ''' auto start is off, so it never overwrites or removes the auto start entry.
    ''' </summary>
    Private Sub chkPreLoad_Click(sender As Object, e As RoutedEventArgs) Handles chkPreLoad.Click

        If IgnoreErrors Then On Error Resume Next

        Dim regKey As RegistryKey
        regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Run", True)

        Dim ApplicationName As String = AppDomain.CurrentDomain.BaseDirectory + AppDomain.CurrentDomain.FriendlyName + " /PreLoad"

        If chkPreLoad.IsChecked Then
            ' Auto start owns the value here, so the key is closed and nothing is written or
            ' deleted.
            If chkAutoStart.IsChecked Then regKey.Close() : Exit Sub
            regKey.SetValue("Quateno Kalem", ApplicationName)

        Else
            If chkAutoStart.IsChecked Then regKey.Close() : Exit Sub
            regKey.DeleteValue("Quateno Kalem", False)

        End If
        regKey.Close()
    End Sub

    ''' <summary>
    ''' Shows the book control settings page and selects the radio button that matches the saved
    ''' isBookControlPad setting.
    ''' </summary>
    Private Sub lblSettingsBookControl_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsBookControl.MouseLeftButtonUp

        If IgnoreErrors Then On Error Resume Next
        ResetSettingsWindow()
        lblSettingsBookControl.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite

        If My.Settings.isBookControlPad Then
            rbControlPad.IsChecked = True
        Else
            rbManipulation.IsChecked = True
        End If

        ' Fades the page in over 200 ms from opacity 0 to 1.
        AnimationFadeIn(GridBookControl, 200, 0, 1)

    End Sub

    ''' <summary>
    ''' Switches book navigation to the control pad mode and saves that choice to My.Settings.
    ''' </summary>
    Private Sub rbControlPad_Click(sender As Object, e As RoutedEventArgs) Handles rbControlPad.Click

        If IgnoreErrors Then On Error Resume Next

        ' Already in pad mode, so there is nothing to switch and the settings file is not written
        ' again.
        If isBookControlPad Then Exit Sub

        ' The visible controls are only swapped while the book pane is shown; otherwise only the
        ' flag and setting change, and the new mode applies later.
        If cnvBookPane.Visibility = Visibility.Visible Then
            isBookControlPad = True
            GridBookControls.Visibility = Visibility.Collapsed
            ' When the window is minimized, the hand-and-pen handler is invoked with no sender to
            ' restore it before the pad menu appears.
            If isMinimized Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
            GridBookMenu.Visibility = Visibility.Visible
            cnvManipulation.Visibility = Visibility.Collapsed
        End If

        ' Set again outside the If so the flag is correct even when the book pane is hidden.
        isBookControlPad = True
        My.Settings.isBookControlPad = isBookControlPad
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Mirror of rbControlPad_Click: switches to manipulation mode, swaps the pad menu for the book
    ''' controls, and saves the choice.
    ''' </summary>
    Private Sub rbManipulation_Click(sender As Object, e As RoutedEventArgs) Handles rbManipulation.Click

        If IgnoreErrors Then On Error Resume Next

        If Not isBookControlPad Then Exit Sub

        If cnvBookPane.Visibility = Visibility.Visible Then
            isBookControlPad = False
            GridBookMenu.Visibility = Visibility.Collapsed
            ' The hand-and-pen handler is called only when the window is not minimized, the
            ' opposite condition from the pad switch.
            If Not isMinimized Then imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
            GridBookControls.Visibility = Visibility.Visible
            ' The manipulation canvas is shown only when FirstStylusDeviceID equals -2.
            If Not FirstStylusDeviceID = -2 Then
                cnvManipulation.Visibility = Visibility.Collapsed
            Else
                cnvManipulation.Visibility = Visibility.Visible
            End If
        End If

        ' As in the pad handler, the flag is set even when the pane is hidden so that the saved
        ' setting matches the choice.
        isBookControlPad = False
        My.Settings.isBookControlPad = isBookControlPad
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Makes the image a second click target. Setting IsChecked does not raise Click, so the
    ''' handler is called directly to apply the mode.
    ''' </summary>
    Private Sub imgControlPad_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgControlPad.MouseUp

        If IgnoreErrors Then On Error Resume Next
        rbControlPad.IsChecked = True
        ' No sender or event data is passed; the handler does not read either one.
        rbControlPad_Click(Nothing, Nothing)

    End Sub

    Private Sub imgManipulation_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgManipulation.MouseUp

        If IgnoreErrors Then On Error Resume Next
        rbManipulation.IsChecked = True
        rbManipulation_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Opens the About page after clearing the other settings pages, using the same 200 ms fade as
    ''' the other pages.
    ''' </summary>
    Private Sub lblAboutMenu_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblAbout.MouseLeftButtonUp

        If IgnoreErrors Then On Error Resume Next

        ResetSettingsWindow()
        lblAbout.Foreground = Brushes.DodgerBlue
        lblAbout.Background = Brushes.GhostWhite
        AnimationFadeIn(GridAbout, 200, 0, 1)

    End Sub

    ''' <summary>
    ''' Fades the clicked label in over 500 ms, opens the project web page with the system's default
    ''' handler, then calls the hand-and-pen handler.
    ''' </summary>
    Private Sub lblWebLink_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblWebLink.MouseLeftButtonUp

        If IgnoreErrors Then On Error Resume Next

        AnimationFadeIn(sender, 500, 0, 1)
        Process.Start("http://www.pen-project.example/about/")
        imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)

    End Sub


#End Region

#Region "Gesture"

    ''' <summary>
    ''' Starts a gesture at the given point. While gestures are enabled, it hides open submenus,
    ''' stops inking, colours the three direction circles for the current pen style, and places the
    ''' invisible overlay centred on the point.
    ''' </summary>
    Private Sub GestureDown(CursorPosition As Point)

        If IgnoreErrors Then On Error Resume Next

        If Not isGestureEnabled Then Exit Sub

        ' With fewer than two touches over the canvas, and FirstStylusDeviceID not equal to -2,
        ' this is not a gesture, so any pending gesture is closed instead.
        If inkCanvas.TouchesOver.Count < 2 And Not FirstStylusDeviceID = -2 Then
            GestureUp()
        Else

            If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
            ' EditingMode None keeps the moving fingers from drawing strokes; GestureUp restores
            ' the mode from DrawState.
            inkCanvas.EditingMode = InkCanvasEditingMode.None

            ' Left, up and right get the same three colour slots for each style. For example,
            ' Marker uses red, near-black and blue, and Highlighter uses magenta, yellow and cyan.
            ' Down keeps its fixed look.
            Select Case PenStyle

                Case PenStyleEnum.Marker
                    pathExpandingCircleLeft.Fill = New SolidColorBrush(Color.FromArgb(255, 255, 0, 0))
                    pathExpandingCircleUp.Fill = New SolidColorBrush(Color.FromArgb(255, 20, 20, 20))
                    pathExpandingCircleRight.Fill = New SolidColorBrush(Color.FromArgb(255, 0, 0, 255))
                    imgGestureLeft.Source = imgGestureMarkerRed.Source
                    imgGestureUp.Source = imgGestureMarkerBlack.Source
                    imgGestureRight.Source = imgGestureMarkerBlue.Source
                Case PenStyleEnum.Stylograph
                    pathExpandingCircleLeft.Fill = New SolidColorBrush(Color.FromArgb(255, 230, 27, 27))
                    pathExpandingCircleUp.Fill = New SolidColorBrush(Color.FromArgb(255, 20, 20, 20))
                    pathExpandingCircleRight.Fill = New SolidColorBrush(Color.FromArgb(255, 0, 0, 157))
                    imgGestureLeft.Source = imgGestureStylographRed.Source
                    imgGestureUp.Source = imgGestureStylographBlack.Source
                    imgGestureRight.Source = imgGestureStylographBlue.Source

                Case PenStyleEnum.Highlighter
                    pathExpandingCircleLeft.Fill = New SolidColorBrush(Color.FromArgb(255, 255, 0, 255))
                    pathExpandingCircleUp.Fill = New SolidColorBrush(Color.FromArgb(255, 255, 255, 1))
                    pathExpandingCircleRight.Fill = New SolidColorBrush(Color.FromArgb(255, 1, 255, 255))
                    imgGestureLeft.Source = imgGestureHighlighterRed.Source
                    imgGestureUp.Source = imgGestureHighlighterYellow.Source
                    imgGestureRight.Source = imgGestureHighlighterBlue.Source
            End Select

            ' Start and end begin equal, so the first move measures its offset from this point.
            pTouch2Start = CursorPosition
            pTouch2End = pTouch2Start
            ' Subtracts half the overlay size so the overlay's centre lands on the touch. For
            ' example, a 300-wide overlay at X = 500 gets a left margin of 350. The value is
            ' rounded into an Integer.
            Dim winGestureX As Integer = pTouch2Start.X - cnvGesture.Width / 2
            Dim winGestureY As Integer = pTouch2Start.Y - cnvGesture.Height / 2
            cnvGesture.Margin = New Thickness(winGestureX, winGestureY, 0, 0)
            ' Opacity starts at 0 and only grows as the move methods measure distance.
            cnvGesture.Opacity = 0
            cnvGesture.Visibility = Visibility.Visible
            isGestureVisible = True

        End If

    End Sub

    ''' <summary>
    ''' Updates the gesture from an absolute point. The larger of the horizontal and vertical
    ''' offsets picks one of four circles, whose radius follows the distance capped at 125. Reaching
    ''' the cap is what selects a direction.
    ''' </summary>
    Private Sub GestureMove(CursorPosition As Point)

        If IgnoreErrors Then On Error Resume Next

        If Not isGestureEnabled Then Exit Sub

        ' Same touch-count check as GestureDown: once fewer than two touches remain, the gesture
        ' is finished here.
        If inkCanvas.TouchesOver.Count < 2 And Not FirstStylusDeviceID = -2 Then
            GestureUp()
        Else

            ' Cleared on every move, so moving back inside 125 px cancels a direction that was
            ' selected earlier.
            SelectedGesture = GestureEnum.Abcent
            pTouch2End = CursorPosition
            Dim EWDifference As Double = pTouch2End.X - pTouch2Start.X
            Dim NSDifference As Double = pTouch2End.Y - pTouch2Start.Y

            ' A tie goes to the vertical branch, and a zero offset counts as Up because the Else
            ' branches take values of 0 or less.
            If Math.Abs(EWDifference) > Math.Abs(NSDifference) Then
                If EWDifference > 0 Then
                    If pathExpandingCircleRight.Visibility <> Visibility.Visible Then
                        ResetExpandingCircle()
                        pathExpandingCircleRight.Visibility = Visibility.Visible
                    End If
                    ' The radius is clamped at 125, and a direction counts only once the offset
                    ' goes past 125 px.
                    If EWDifference > 125 Then
                        EWDifference = 125
                        SelectedGesture = GestureEnum.Right
                    End If
                    ellipseExpandingRight.RadiusX = EWDifference
                    ellipseExpandingRight.RadiusY = EWDifference
                    ' Opacity rises with the square of the distance, and 15625 is 125 squared. A
                    ' full 125 px gives 0.85, while 62.5 px gives 0.85 × 3906.25 / 15625 = 0.2125.
                    cnvGesture.Opacity = 0.85 * Math.Pow(EWDifference, 2) / 15625
                Else
                    If pathExpandingCircleLeft.Visibility <> Visibility.Visible Then
                        ResetExpandingCircle()
                        pathExpandingCircleLeft.Visibility = Visibility.Visible
                    End If
                    If EWDifference < -125 Then
                        EWDifference = -125
                        SelectedGesture = GestureEnum.Left
                    End If
                    ellipseExpandingLeft.RadiusX = Math.Abs(EWDifference)
                    ellipseExpandingLeft.RadiusY = Math.Abs(EWDifference)
                    cnvGesture.Opacity = 0.85 * Math.Pow(Math.Abs(EWDifference), 2) / 15625
                End If
            Else
                If NSDifference > 0 Then
                    If pathExpandingCircleDown.Visibility <> Visibility.Visible Then
                        ResetExpandingCircle()
                        pathExpandingCircleDown.Visibility = Visibility.Visible
                    End If
                    If NSDifference > 125 Then
                        NSDifference = 125
                        SelectedGesture = GestureEnum.Down
                    End If
                    ellipseExpandingDown.RadiusX = NSDifference
                    ellipseExpandingDown.RadiusY = NSDifference
                    cnvGesture.Opacity = 0.85 * Math.Pow(NSDifference, 2) / 15625
                Else
                    If pathExpandingCircleUp.Visibility <> Visibility.Visible Then
                        ResetExpandingCircle()
                        pathExpandingCircleUp.Visibility = Visibility.Visible
                    End If
                    If NSDifference < -125 Then
                        NSDifference = -125
                        SelectedGesture = GestureEnum.Up
                    End If
                    ellipseExpandingUp.RadiusX = Math.Abs(NSDifference)
                    ellipseExpandingUp.RadiusY = Math.Abs(NSDifference)
                    cnvGesture.Opacity = 0.85 * Math.Pow(Math.Abs(NSDifference), 2) / 15625
                End If
            End If
            ' Keeps the overlay shown on every move, even if something hid it after GestureDown.
            cnvGesture.Visibility = Visibility.Visible
            isGestureVisible = True

        End If

    End Sub

    ''' <summary>
    ''' Same logic as GestureMove, but the input is a movement delta that is added to pTouch2End. It
    ''' has no touch-count check, so it relies on the caller to end the gesture.
    ''' </summary>
    Private Sub GestureMoveWithManipulation(CursorPositionDelta As Point)

        If IgnoreErrors Then On Error Resume Next

        If Not isGestureEnabled Then Exit Sub
        SelectedGesture = GestureEnum.Abcent
        ' Accumulating deltas makes pTouch2End track the total movement since GestureDown set it
        ' equal to pTouch2Start.
        pTouch2End.X = pTouch2End.X + CursorPositionDelta.X
        pTouch2End.Y = pTouch2End.Y + CursorPositionDelta.Y
        ' From here on the direction choice, the 125 px cap and the opacity curve match
        ' GestureMove exactly.
        Dim EWDifference As Double = pTouch2End.X - pTouch2Start.X
        Dim NSDifference As Double = pTouch2End.Y - pTouch2Start.Y

        If Math.Abs(EWDifference) > Math.Abs(NSDifference) Then
            If EWDifference > 0 Then
                If pathExpandingCircleRight.Visibility <> Visibility.Visible Then
                    ResetExpandingCircle()
                    pathExpandingCircleRight.Visibility = Visibility.Visible
                End If
                If EWDifference > 125 Then
                    EWDifference = 125
                    SelectedGesture = GestureEnum.Right
                End If
                ellipseExpandingRight.RadiusX = EWDifference
                ellipseExpandingRight.RadiusY = EWDifference
                cnvGesture.Opacity = 0.85 * Math.Pow(EWDifference, 2) / 15625
            Else
                If pathExpandingCircleLeft.Visibility <> Visibility.Visible Then
                    ResetExpandingCircle()
                    pathExpandingCircleLeft.Visibility = Visibility.Visible
                End If
                If EWDifference < -125 Then
                    EWDifference = -125
                    SelectedGesture = GestureEnum.Left
                End If
                ellipseExpandingLeft.RadiusX = Math.Abs(EWDifference)
                ellipseExpandingLeft.RadiusY = Math.Abs(EWDifference)
                cnvGesture.Opacity = 0.85 * Math.Pow(Math.Abs(EWDifference), 2) / 15625
            End If
        Else
            If NSDifference > 0 Then
                If pathExpandingCircleDown.Visibility <> Visibility.Visible Then
                    ResetExpandingCircle()
                    pathExpandingCircleDown.Visibility = Visibility.Visible
                End If
                If NSDifference > 125 Then
                    NSDifference = 125
                    SelectedGesture = GestureEnum.Down
                End If
                ellipseExpandingDown.RadiusX = NSDifference
                ellipseExpandingDown.RadiusY = NSDifference
                cnvGesture.Opacity = 0.85 * Math.Pow(NSDifference, 2) / 15625
            Else
                If pathExpandingCircleUp.Visibility <> Visibility.Visible Then
                    ResetExpandingCircle()
                    pathExpandingCircleUp.Visibility = Visibility.Visible
                End If
                If NSDifference < -125 Then
                    NSDifference = -125
                    SelectedGesture = GestureEnum.Up
                End If
                ellipseExpandingUp.RadiusX = Math.Abs(NSDifference)
                ellipseExpandingUp.RadiusY = Math.Abs(NSDifference)
                cnvGesture.Opacity = 0.85 * Math.Pow(Math.Abs(NSDifference), 2) / 15625
            End If
        End If
        cnvGesture.Visibility = Visibility.Visible
        isGestureVisible = True

    End Sub

    ''' <summary>
    ''' Ends a gesture. A short flick with no direction sends the main menu gliding. Otherwise, when
    ''' gestures are enabled, it restores inking, applies the chosen direction, and plays a fade on
    ''' the chosen icon. The state is always reset at the end.
    ''' </summary>
    Private Sub GestureUp()

        If IgnoreErrors Then On Error Resume Next
        Dim TargetPosition As Point

        ' A short gesture is a release below the 125 px threshold but with opacity above 0.05.
        ' That means an offset of more than about 30 px, since 125 × √(0.05/0.85) ≈ 30.3. This
        ' check runs even when gestures are disabled.
        If isShortGestureEnabled And (cnvGesture.Opacity > 0.05) And SelectedGesture = GestureEnum.Abcent Then
            ' The target puts the menu border just right of and above the point where the gesture
            ' started.
            TargetPosition.X = pTouch2Start.X + borderMainMenu.Width / 2
            TargetPosition.Y = pTouch2Start.Y - borderMainMenu.Height / 2

            tmrShortGesture.IsEnabled = True
            swShortGesture.Start()
            tStart = swShortGesture.Elapsed.TotalMilliseconds
            tFirst = 0
            ' The initial speed in px/ms is proportional to the distance to the target. For
            ' example, a 960 px horizontal gap gives 4.9 × 960 / 1920 = 2.45.
            vX = 4.9 * (TargetPosition.X - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left)) / 1920
            vY = 4.9 * (TargetPosition.Y - (cnvMainMenu.Margin.Top + borderMainMenu.Margin.Top)) / 1920
        End If

        ' Restores the editing mode that GestureDown cleared. Draw states other than Eraser and
        ' Pen leave it at None.
        If isGestureEnabled Then

            Select Case DrawState

                Case DrawStateEnum.Eraser
                    inkCanvas.EditingMode = InkCanvasEditingMode.EraseByPoint

                Case DrawStateEnum.Pen
                    inkCanvas.EditingMode = InkCanvasEditingMode.Ink

            End Select

            cnvGesture.Visibility = Visibility.Collapsed
            isGestureVisible = False
            ' The gesture stylus ID is set back to -2 once the gesture closes.
            GesturesStylusDeviceID = -2

            Select Case SelectedGesture

                Case GestureEnum.Abcent

                Case GestureEnum.Left
                    ChangeColor(1)
                    ChangePenImage()
                    ' After a colour gesture made while erasing, the tool returns to the shape
                    ' recorded in DrawStateBeforeAction, or to the pen for any other earlier
                    ' state.
                    If DrawState = DrawStateEnum.Eraser Then
                        If DrawStateBeforeAction = DrawStateEnum.Arrow Or _
                            DrawStateBeforeAction = DrawStateEnum.DashLine Or _
                            DrawStateBeforeAction = DrawStateEnum.Ellipse Or _
                            DrawStateBeforeAction = DrawStateEnum.Line Or _
                            DrawStateBeforeAction = DrawStateEnum.Rectangle Or _
                            DrawStateBeforeAction = DrawStateEnum.Triangle Then

                            ActivateShape(DrawStateBeforeAction)
                        Else
                            ActivatePen()
                        End If
                    End If
                    imgGestureAnimation.Source = imgGestureLeft.Source
                    imgGestureAnimation.Margin = New Thickness(cnvGesture.Margin.Left + imgGestureLeft.Margin.Left, cnvGesture.Margin.Top + imgGestureLeft.Margin.Top, 0, 0)

                Case GestureEnum.Right
                    ChangeColor(2)
                    ChangePenImage()
                    If DrawState = DrawStateEnum.Eraser Then
                        If DrawStateBeforeAction = DrawStateEnum.Arrow Or _
                            DrawStateBeforeAction = DrawStateEnum.DashLine Or _
                            DrawStateBeforeAction = DrawStateEnum.Ellipse Or _
                            DrawStateBeforeAction = DrawStateEnum.Line Or _
                            DrawStateBeforeAction = DrawStateEnum.Rectangle Or _
                            DrawStateBeforeAction = DrawStateEnum.Triangle Then

                            ActivateShape(DrawStateBeforeAction)
                        Else
                            ActivatePen()
                        End If
                    End If
                    imgGestureAnimation.Source = imgGestureRight.Source
                    imgGestureAnimation.Margin = New Thickness(cnvGesture.Margin.Left + imgGestureRight.Margin.Left, cnvGesture.Margin.Top + imgGestureRight.Margin.Top, 0, 0)

                Case GestureEnum.Up
                    ' Up picks colour slot 4 for the highlighter and slot 5 for the other styles,
                    ' matching the yellow or near-black circle set in GestureDown.
                    If PenStyle = PenStyleEnum.Highlighter Then ChangeColor(4) Else ChangeColor(5)
                    ChangePenImage()
                    If DrawState = DrawStateEnum.Eraser Then
                        If DrawStateBeforeAction = DrawStateEnum.Arrow Or _
                            DrawStateBeforeAction = DrawStateEnum.DashLine Or _
                            DrawStateBeforeAction = DrawStateEnum.Ellipse Or _
                            DrawStateBeforeAction = DrawStateEnum.Line Or _
                            DrawStateBeforeAction = DrawStateEnum.Rectangle Or _
                            DrawStateBeforeAction = DrawStateEnum.Triangle Then

                            ActivateShape(DrawStateBeforeAction)
                        Else
                            ActivatePen()
                        End If
                    End If
                    imgGestureAnimation.Source = imgGestureUp.Source
                    imgGestureAnimation.Margin = New Thickness(cnvGesture.Margin.Left + imgGestureUp.Margin.Left, cnvGesture.Margin.Top + imgGestureUp.Margin.Top, 0, 0)

                Case GestureEnum.Down
                    ' Records the current tool before erasing, so a later colour gesture can
                    ' return to it. A repeated down gesture keeps the first recorded state.
                    If Not DrawState = DrawStateEnum.Eraser Then DrawStateBeforeAction = DrawState
                    ActivateEraser(0)
                    imgGestureAnimation.Source = imgGestureDown.Source
                    imgGestureAnimation.Margin = New Thickness(cnvGesture.Margin.Left + imgGestureDown.Margin.Left, cnvGesture.Margin.Top + imgGestureDown.Margin.Top, 0, 0)

            End Select

            ' The icon copy is placed over the chosen direction's icon and faded from 1 to 0 over
            ' 1250 ms.
            If SelectedGesture <> GestureEnum.Abcent Then
                imgGestureAnimation.Visibility = Visibility.Visible
                AnimationFadeOut(imgGestureAnimation, 1250, 1, 0)
            End If
        End If

        ' Always cleared, so the next GestureDown starts with no direction. isGestureNewlyClosed
        ' marks that a gesture just ended.
        SelectedGesture = GestureEnum.Abcent
        isGestureNewlyClosed = True

    End Sub

    ''' <summary>
    ''' Hides all four direction circles, so that only the one the move methods show next is
    ''' visible.
    ''' </summary>
    Private Sub ResetExpandingCircle()

        If IgnoreErrors Then On Error Resume Next
        pathExpandingCircleDown.Visibility = Visibility.Collapsed
        pathExpandingCircleUp.Visibility = Visibility.Collapsed
        pathExpandingCircleLeft.Visibility = Visibility.Collapsed
        pathExpandingCircleRight.Visibility = Visibility.Collapsed

    End Sub

#End Region

#Region "Short Gesture"

    ''' <summary>
    ''' Moves the main menu each tick, using speeds vX and vY that decay exponentially. The menu
    ''' bounces off the window edges by reversing speed, and the timer and stopwatch stop once both
    ''' axes stall.
    ''' </summary>
    Private Sub tmrShortGesture_Tick(sender As Object, e As EventArgs)

        If IgnoreErrors Then On Error Resume Next

        Dim isStoppedX As Boolean
        Dim isStoppedY As Boolean

        ' t is the number of milliseconds since the glide started, and dT is the time since the
        ' last tick, because tFirst holds the previous t.
        Dim t As Double = (swShortGesture.Elapsed.TotalMilliseconds - tStart)
        Dim dT As Double = t - tFirst
        Dim axEffect As Double = 0
        Dim ayEffect As Double = 0
        ' The speed decays by 0.9976 per millisecond, so it halves about every 288 ms. For
        ' example, 2.45 px/ms over a 16 ms tick becomes about 2.358.
        vX = vX * Math.Pow(0.9976, dT)
        vY = vY * Math.Pow(0.9976, dT)
        Dim distanceNowX As Integer
        Dim distancePrevX As Integer
        Dim stepX As Integer
        Dim distanceNowY As Integer
        Dim distancePrevY As Integer
        Dim stepY As Integer

        ' axEffect is 0, so each distance is just speed × time. The step is round(v·t) −
        ' round(v·tFirst), so 2.358 over 0 to 16 ms moves 38 px.
        If vX > 0 Then
            distanceNowX = (vX * t - (1 / 2) * axEffect * Math.Pow(t, 2))
            distancePrevX = (vX * tFirst - (1 / 2) * axEffect * Math.Pow(tFirst, 2))
            stepX = distanceNowX - distancePrevX
            If stepX <= 0 Then
                stepX = 0
                isStoppedX = True
            End If
            ' If the step would push the border past the right edge, the menu is pinned to that
            ' edge, and the speed is reversed so the next ticks move it back.
            If (cnvMainMenu.Margin.Left + stepX + borderMainMenu.Margin.Left + borderMainMenu.Width) > Me.Width Then
                cnvMainMenu.Margin = New Thickness(Me.Width - borderMainMenu.Margin.Left - borderMainMenu.Width, cnvMainMenu.Margin.Top, 0, 0)
                stepX = 1
                vX = -vX
            End If
        Else
            ' Negating zero leaves the deceleration term at 0, so the leftward case uses the same
            ' speed × time distance.
            axEffect = -axEffect
            distanceNowX = (vX * t - (1 / 2) * axEffect * Math.Pow(t, 2))
            distancePrevX = (vX * tFirst - (1 / 2) * axEffect * Math.Pow(tFirst, 2))
            stepX = distanceNowX - distancePrevX
            If stepX >= 0 Then
                stepX = 0
                isStoppedX = True
            End If
            If (cnvMainMenu.Margin.Left + stepX + borderMainMenu.Margin.Left) < 0 Then
                cnvMainMenu.Margin = New Thickness(-borderMainMenu.Margin.Left, cnvMainMenu.Margin.Top, 0, 0)
                stepX = 1
                vX = -vX
            End If
        End If

        If vY > 0 Then
            distanceNowY = (vY * t - (1 / 2) * ayEffect * Math.Pow(t, 2))
            distancePrevY = (vY * tFirst - (1 / 2) * ayEffect * Math.Pow(tFirst, 2))
            stepY = distanceNowY - distancePrevY
            If stepY <= 0 Then
                stepY = 0
                isStoppedY = True
            End If
            If (cnvMainMenu.Margin.Top + stepY + borderMainMenu.Margin.Top + borderMainMenu.Height) > Me.Height Then
                cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left, Me.Height - borderMainMenu.Margin.Top - borderMainMenu.Height, 0, 0)
                stepY = 1
                vY = -vY
            End If
        Else
            ayEffect = -ayEffect
            distanceNowY = (vY * t - (1 / 2) * ayEffect * Math.Pow(t, 2))
            distancePrevY = (vY * tFirst - (1 / 2) * ayEffect * Math.Pow(tFirst, 2))
            stepY = distanceNowY - distancePrevY
            If stepY >= 0 Then
                stepY = 0
                isStoppedY = True
            End If
            If (cnvMainMenu.Margin.Top + stepY + borderMainMenu.Margin.Top) < 0 Then
                cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left, -borderMainMenu.Margin.Top, 0, 0)
                stepY = 1
                vY = -vY
            End If
        End If

        ' The steps are applied after any edge clamp, so a bounce tick moves the pinned menu by
        ' the 1 px step.
        cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left + stepX, cnvMainMenu.Margin.Top + stepY, 0, 0)

        ' Both axes must round to no movement before the timer stops; one moving axis keeps the
        ' glide running.
        If isStoppedX And isStoppedY Then
            tmrShortGesture.IsEnabled = False
            swShortGesture.Stop()
        End If

        ' Saves this tick's time as the start of the next interval.
        tFirst = t

    End Sub

#End Region

#Region "Background Paper"

    ''' <summary>
    ''' Lets the user choose a picture and lays it over the whole window as a background page. Each
    ''' pick adds a new Image to cnvBackgroundPaper and counts as a new frame for undo and redo.
    ''' </summary>
    Private Sub ActivateBackgroundPaper()

        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
        Mouse.SetCursor(Cursors.Wait)
        Dim OFD As New OpenFileDialog
        With OFD
            .DefaultExt = ".png"
            .Filter = "Resim Dosyaları|*.jpeg;*.jpg;*.png;*.gif;*.bmp;*.tif"
            .Multiselect = False
            .Title = "Arka Plan Sayfası Seç"
        End With
        ' Opens in the bundled backgrounds folder under the base directory, unless the last chosen
        ' file was inside that folder. In that case no start folder is set.
        If LastBrowsedPath = Nothing Then
            OFD.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory + "Arka Plan Sayfaları"
        Else
            If Not LastBrowsedPath.Contains(AppDomain.CurrentDomain.BaseDirectory + "Arka Plan Sayfaları") Then
                OFD.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory + "Arka Plan Sayfaları"
            End If
        End If
        Mouse.SetCursor(Cursors.Arrow)
        ' ShowDialog returns a nullable Boolean; a cancelled dialog leaves everything unchanged.
        If OFD.ShowDialog Then
            LastBrowsedPath = OFD.FileName
            Dim selectedImagePath As String = OFD.FileName
            Try
                cnvBackgroundPaper.Width = Me.Width
                cnvBackgroundPaper.Height = Me.Height
                ' Images are added, not replaced, so earlier papers stay under the new one. The
                ' image is stretched with high-quality scaling to the window size.
                Dim loadedImage As New Image
                cnvBackgroundPaper.Children.Add(loadedImage)
                loadedImage.Width = Me.Width
                loadedImage.Height = Me.Height
                RenderOptions.SetBitmapScalingMode(loadedImage, BitmapScalingMode.HighQuality)
                loadedImage.Stretch = Stretch.Fill
                loadedImage.Source = New BitmapImage(New Uri(selectedImagePath))
                cnvBackgroundPaper.Visibility = Visibility.Visible
                AnimationFadeIn(loadedImage, 150, 0, 1)
                If cnvCurtain.Visibility = Visibility.Visible Then RemoveCurtain()
                ' A background counts as one drawing frame. Adding it clears any redo history, and
                ' the very first frame also sets up the undo image.
                FrameNo += 1

                If iRedo <> 0 Then ResetRedo()
                If FrameNo = 1 Then SelectUndoImageOfFav()

                ' Each added paper stores its frame number at index iAddedBackgroundPapers,
                ' growing the array by one each time.
                iAddedBackgroundPapers += 1
                ReDim Preserve FrameNoOfBackgroundPaperAdded(iAddedBackgroundPapers)
                FrameNoOfBackgroundPaperAdded(iAddedBackgroundPapers) = FrameNo

            Catch ex As Exception
                ' A failed load is shown only in DebugMode. The counters above stay unchanged when
                ' the failure comes before them.
                If DebugMode Then MessageBox.Show(ex.ToString)
                Exit Sub
            End Try
        End If
    End Sub

#End Region

#Region "Eraser"

    ''' <summary>
    ''' Switches to the eraser with the given size. If no pen is active, it first activates the pen
    ''' and fades its image in over 1500 ms, then updates the mode tick and the eraser size.
    ''' </summary>
    Private Sub ActivateEraser(ByVal NewEraserSize As Byte)

        If IgnoreErrors Then On Error Resume Next
        EraserSize = NewEraserSize
        ' From NoPen the pen is activated first, and DrawState is then overwritten with Eraser on
        ' the next line.
        If DrawState = DrawStateEnum.NoPen Then
            ActivatePen()
            AnimationFadeIn(imgPen, 1500, 0, 1)
        End If
        DrawState = DrawStateEnum.Eraser
        ChangeTickOfMode()
        ChangeEraserSize()

        ' Going through None first makes the switch to EraseByPoint a real property change, even
        ' when the canvas was already erasing.
        inkCanvas.EditingMode = InkCanvasEditingMode.None
        inkCanvas.EditingMode = InkCanvasEditingMode.EraseByPoint
        ' When FirstStylusDeviceID equals -2, the canvas drops its custom cursor for the eraser.
        If FirstStylusDeviceID = -2 Then inkCanvas.UseCustomCursor = False

    End Sub

#End Region

End Class
