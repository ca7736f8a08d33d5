' Sets up the book viewer window and routes its mouse and stylus input. At load it restores pen,
' colour, size, gesture and favourite settings from My.Settings, places the main menu, and then
' keeps the window topmost and always in the normal state. The main menu can be dragged by its
' title bar. tmrVelocity samples its speed during the drag, and tmrAcceleration glides it on after
' release, with decaying speed and bounces at the window edges. The side arrows push the menu
' sideways with tmrSideArrows, which shares vX, tFirst and tStart with the glide, so each one
' disables the other before it starts. On the ink canvas, left-button drags draw shapes or
' curtains, right-button drags drive gestures, and collected or erased strokes advance FrameNo for
' undo.
Imports System.Math
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Automation.Peers
Imports System.Windows.Threading

Partial Public Class BookViewer
  Inherits Window

#Region "Declarations "

  Dim curseurWin As System.Windows.Input.Cursor
  ''' <summary>
  ''' -2 means no stylus is recorded. PreviewStylusDown sets it to the first stylus that touches
  ''' after a gesture closes, and stylus enter, stylus leave and right-button-up compare against it.
  ''' </summary>
  Dim FirstStylusDeviceID As Integer = -2
#Region "Delcarations for libraries"
  Dim LibraryNumberSelected As Integer
#End Region
#Region "Declarations for Gestures"
  ''' <summary>
  ''' Decides three things: whether errors are ignored at load, whether the window is topmost, and
  ''' whether the 100 ms debug timer runs.
  ''' </summary>
  Dim DebugMode As Boolean = Debugger.IsAttached
  Dim isFirstRun As Boolean = True

  Dim ActiveTabClicked As String
  Dim ColorNoClicked As Integer

#End Region

#Region "Declarations for main menu"
  Dim swVelocity As New Stopwatch
  Dim WController As Control
#End Region

#Region "Paint"

  ''' <summary>
  ''' Grows together with UndoStrokeCollectionStack, one slot per erase at index iErase, so the same
  ''' index in both arrays describes the same erase: the frame number and the strokes saved before
  ''' it.
  ''' </summary>
  Dim FrameNoOfErase(0) As Integer
  Dim UndoControl As Control
  Dim ButtonCollapseControl As Control

  Dim FrameNoOfCurtainAdded(0) As Integer
  Dim FrameNoOfCurtainRemoved(0) As Integer
  Dim RedoStackOfAddedCurtains(0) As Rect
  Dim RedoStackOfRemovedCurtains(0) As Rect
  Dim RedoStrokeCollectionStack(0) As StrokeCollection
  Dim RedoStrokeStack(0) As Stroke
  Dim Redo(0) As isUndoneProp
  Dim Opacit As Double
  Dim StartOfSelectedUndoControl As Double
  Dim UndoStackOfAddedCurtains(0) As Rect
  Dim UndoStackOfRemovedCurtains(0) As Rect
  Dim UndoStrokeCollectionStack(0) As StrokeCollection

  Dim FirstUndo As Boolean

#End Region

#Region "Declarations for Favourites"
  Dim FrameNoOfFavDemove() As Integer
  ''' <summary>
  ''' Indexes run from 1 to iFav, so a saved favourite count above 20 would run past
  ''' this array.
  ''' </summary>
  Dim imgFav(20) As Image
  Dim iFavDemove As Integer
  Dim iFavReMove As Integer
  Dim ImgFavPanelColumn() As ColumnDefinition
  Dim ImgFavPanelGrid() As Grid
  Dim imgLibBack(0) As Image
  Dim iImgLibBack As ULong
  Dim FrameNoOfLibraryCollapsed(0) As Integer
  Dim FrameNoOfLibraryItemAdded(0) As Integer
  Dim propImgLibBack(0) As LibraryItemProp
  Dim PostItEditorControl As Control

#End Region

#Region "Declarations for gestures"

  Dim EditingGesturesPoints As Integer
  Dim GesturePointID As Integer
  Dim GesturesStylusDeviceID As Integer = -2
  Dim isMonogon As Boolean
  Dim isMonogonFirstTime As Boolean
#Region "Declarations for short gestures"

  Dim swShortGesture As New Stopwatch
  Dim FrameNoOfBackgroundCollapsed(0) As Integer
  Dim FrameNoOfBackgroundPaperAdded(0) As Integer
#End Region
#End Region

#Region "Declarations for Quick Access and Show main control"
  Dim swQuickAccess As New Stopwatch
  Dim tmrQuickAccessArrows As DispatcherTimer
#End Region

#Region "Declarations for Undo Redo (Arrows)"

#End Region

#Region "Declarations for rotation"
  Dim RotateControlClicked As String
#End Region

#Region "Declarations for zoom"
  Dim ScaleRatioOfBook As Double = 1

#End Region

#End Region

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' On Error Resume Next only takes effect when its statement actually runs, so error
    ' suppression applies only when IgnoreErrors is set. When it is not set, exceptions propagate
    ' as usual.
    If Not DebugMode Then
      Module1.IgnoreErrors = True
    End If
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    Module1.Splash1.Close(TimeSpan.FromMilliseconds(1))
    CheckPrevinstanceAndCommandLineArguments()
    ' The settings are restored before ActivatePen and before the ink colour and size are applied,
    ' so the pen starts with the saved style, colour and size.
    PenStyle = CType(My.Settings.PenStyle, PenStyleEnum)
    ActiveTab = PenStyle
    ColorNo = My.Settings.ColorNo
    InkColor = My.Settings.InkColor
    InkSize = My.Settings.InkSize
    isSideArrowsEnabled = My.Settings.isSideArrowsEnabled
    isGestureEnabled = My.Settings.isGestureEnabled
    isShortGestureEnabled = My.Settings.isShortGestureEnabled
    iFav = My.Settings.iFav
    isBookControlPad = My.Settings.isBookControlPad
    ActivatePen()
    inkCanvas.DefaultDrawingAttributes.Color = InkColor
    ChangeInkSize(0)
    ChangeInkSizeFrame()
    ' The window stays invisible while it is sized and the menu is placed, and becomes visible
    ' again once loading is done.
    Me.Opacity = 0
    SetWindowSize()
    Dim menuLeft, menuTop As Integer
    If My.Settings.isStartupPositionDefault Then
      ' The default position puts the menu border 8 px from the left edge, at one third of the
      ' height left over by a menu 223 px tall plus 42 px per favourite. For example, Height 1080
      ' and iFav 5 give (1080 - 433) / 3, which rounds to a top of 216.
      menuLeft = CInt(0 - borderMainMenu.Margin.Left + 8)
      menuTop = CInt((Me.Height - (223 + iFav * 42)) * 1 / 3)
      cnvMainMenu.Margin = New Thickness(menuLeft, menuTop, 0, 0)
    Else
      ' The saved position is clamped so that the menu border stays inside the window, and the
      ' border margin is then subtracted so that the border, not the canvas, lands there. With
      ' Width 1920, border width 300 and a saved Left of 1800, Left becomes 1620 before the margin
      ' is taken off.
      menuLeft = My.Settings.Left
      If menuLeft < 0 Then
        menuLeft = 0
      End If
      If menuLeft > Me.Width - borderMainMenu.Width Then
        menuLeft = CInt(Me.Width - borderMainMenu.Width)
      End If
      menuLeft = CInt(menuLeft - borderMainMenu.Margin.Left)
      menuTop = My.Settings.Top
      If menuTop < 0 Then
        menuTop = 0
      End If
      If menuTop > Me.Height - borderMainMenu.Height Then
        menuTop = CInt(Me.Height - borderMainMenu.Height)
      End If
      cnvMainMenu.Margin = New Thickness(menuLeft, menuTop, 0, 0)
    End If
    InitTimers()
    LoadFavourites()
    ' FirstIndex is a field, so this loop leaves it at iFav + 1.
    For FirstIndex = 1 To iFav
      imgFav(FirstIndex).Visibility = Visibility.Collapsed
    Next
    ' isFirstRun is still True during both of these calls and is cleared only after them.
    isMinimized = True
    imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
    imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
    isFirstRun = False
    Me.Opacity = 1
    If DebugMode Then
      Topmost = False
      ' In debug mode the window is not topmost, so the debugger stays reachable, and tmrDebug
      ' ticks every 100 ms.
      tmrDebug = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 100)}
      AddHandler tmrDebug.Tick, AddressOf tmrDebug_Tick
      tmrDebug.IsEnabled = True
    Else
      Topmost = True
    End If
  End Sub

  Private Sub tmrOperationsAfterLoading_Tick()
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' Runs once: the timer disables itself before doing any work.
    tmrOperationsAfterLoading.IsEnabled = False
    If Not Module1.isBookAllowed Then
      ' Without a book, the submenu background images are swapped for their variants that have no
      ' book.
      imgSubMenuShapeLeft.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/SubMenuShapeLeftWithoutBook.png"))
      imgSubMenuShapeRight.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/SubMenuShapeRightWithoutBook.png"))
    End If
    If isRestarting Then
      isRestarting = False
      isPostItEditingEnabled = True
      ActivateOfflineBook()
    End If
    ' In editor mode the window is restored if it is minimized, the exit-editing button is hidden,
    ' and post-it editing is switched on before the offline book opens.
    If Module1.StartInEditorMode Then
      If isMinimized Then
        imgHandAndPen_PreviewMouseLeftButtonUp(Nothing, Nothing)
      End If
      btnExitEditingMode.Visibility = Visibility.Collapsed
      isPostItEditingEnabled = True
      ActivateOfflineBook()
    End If
  End Sub

  Private Sub MainWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' Topmost is reasserted on both activation and deactivation, except while debugging or while
    ' post-it editing is on.
    If Not DebugMode And Not isPostItEditingEnabled Then
      Topmost = True
    End If
  End Sub

  Private Sub MainWindow_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If Not DebugMode And Not isPostItEditingEnabled Then
      Topmost = True
    End If
  End Sub

  ''' <summary>
  ''' MyBase.Deactivated is the same event as Me.Deactivated, so both handlers run on every
  ''' deactivation.
  ''' </summary>
  Private Sub MyBase_Deactivated(sender As Object, e As EventArgs) Handles MyBase.Deactivated
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If Not DebugMode And Not isPostItEditingEnabled Then
      Topmost = True
    End If
  End Sub

  Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' Any minimise or maximise is undone at once, so the window always stays in the Normal state.
    If WindowState <> WindowState.Normal Then
      WindowState = WindowState.Normal
    End If
  End Sub

  Private Sub imgTitleBar_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles imgTitleBar.PreviewMouseLeftButtonDown
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' The menu margin is stored in Tag before the drag begins.
    cnvMainMenu.Tag = cnvMainMenu.Margin
    Mouse.Capture(sender)
    DragMainControl = True
    Dim mousePos As Point = e.GetPosition(sender)
    ' Drag holds the pointer position relative to the menu canvas origin. MouseMove subtracts it
    ' from the window position, so the grabbed point stays under the pointer.
    Drag.X = mousePos.X + sender.Margin.Left
    Drag.Y = mousePos.Y + sender.Margin.Top
    If ShownSubMenu IsNot Nothing Then
      CollapseSubMenus()
    End If
    pOldPos.X = cnvMainMenu.Margin.Left
    pOldPos.Y = cnvMainMenu.Margin.Top
    ' A glide still running stops, so the menu stays under the pointer.
    tmrAcceleration.IsEnabled = False
    tmrSideArrows.IsEnabled = False
    ' Velocity is sampled on tmrVelocity while the drag lasts, and read again when the button is
    ' released. The first sample measures from here, not from an earlier glide's time.
    swVelocity.Start()
    tFirst = swVelocity.Elapsed.TotalMilliseconds
    tmrVelocity.IsEnabled = True
  End Sub

  Private Sub imgTitleBar_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles imgTitleBar.PreviewMouseMove
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' If the button is already up when a move arrives, because the release was missed, the drag
    ' ends here instead.
    If DragMainControl Then
      If e.LeftButton = MouseButtonState.Pressed Then
        Dim mousePos As Point = e.GetPosition(Me)
        cnvMainMenu.Margin = New Thickness(mousePos.X - Drag.X, mousePos.Y - Drag.Y, 0, 0)
      Else
        DragMainControl = False
      End If
    End If
  End Sub

  Private Sub imgTitleBar_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgTitleBar.PreviewMouseLeftButtonUp
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    DragMainControl = False
    Mouse.Capture(Nothing)
    ' If either component is below 0.1 px/ms, one more sample is taken so that the speed reflects
    ' the last movement before the release.
    If Math.Abs(vX) < 0.1 Or Math.Abs(vY) < 0.1 Then
      tmrVelocity_Tick(Nothing, Nothing)
    End If
    pOldPos.X = cnvMainMenu.Margin.Left
    pOldPos.Y = cnvMainMenu.Margin.Top
    ' Sampling stops. If any speed remains, the glide starts with tStart at the release time and
    ' tFirst at 0, so the glide's elapsed time counts from the release.
    tFirst = swVelocity.Elapsed.TotalMilliseconds
    tmrVelocity.IsEnabled = False
    If vX <> 0 Or vY <> 0 Then
      tmrAcceleration.IsEnabled = True
      tStart = swVelocity.Elapsed.TotalMilliseconds
      tFirst = 0
    Else
      swVelocity.Stop()
    End If
  End Sub

  Private Sub tmrVelocity_Tick(sender As Object, e As EventArgs)
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    Dim menuPos As Point
    menuPos.X = cnvMainMenu.Margin.Left
    menuPos.Y = cnvMainMenu.Margin.Top
    ' Speed is in pixels per millisecond: the displacement since the previous sample divided by
    ' the time since it. A 30 px move in 15 ms gives vX = 2.
    vX = (menuPos.X - pOldPos.X) / (swVelocity.Elapsed.TotalMilliseconds - tFirst)
    vY = (menuPos.Y - pOldPos.Y) / (swVelocity.Elapsed.TotalMilliseconds - tFirst)
    tFirst = swVelocity.Elapsed.TotalMilliseconds
    pOldPos = menuPos
  End Sub

  Private Sub tmrAcceleration_Tick(sender As Object, e As EventArgs)
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    Dim isStoppedX, isStoppedY As Boolean
    Dim distanceNowX, distancePrevX, stepX, distanceNowY, distancePrevY, stepY As Integer
    ' accelX and accelY stay 0, so the quadratic terms drop out. The slowdown comes from scaling
    ' the speed by 0.998 per millisecond of dt; after 100 ms that is about 0.82 of the speed.
    Dim elapsed As Double = swVelocity.Elapsed.TotalMilliseconds - tStart
    Dim dt As Double = elapsed - tFirst
    Dim accelX As Double = 0
    Dim accelY As Double = 0
    vX *= 0.998 ^ dt
    vY *= 0.998 ^ dt
    If vX > 0 Then
      ' The step is the rounded distance at the current elapsed time minus the rounded distance at
      ' the previous tick, both computed with the decayed speed. With vX = 1, tFirst = 100 and
      ' elapsed = 116, vX becomes about 0.9685, giving CInt(112.35) - CInt(96.85), a step of 15
      ' px.
      distanceNowX = CInt(vX * elapsed - 0.5 * accelX * elapsed ^ 2)
      distancePrevX = CInt(vX * tFirst - 0.5 * accelX * tFirst ^ 2)
      stepX = distanceNowX - distancePrevX
      ' A step that rounds to zero marks this axis as stopped. The glide ends only when both axes
      ' have stopped.
      If Not (stepX > 0) Then
        stepX = 0
        isStoppedX = True
      End If
      ' If the step would push the border past the right edge, the menu is set flush with that
      ' edge and the speed is negated, so the following ticks carry it back.
      If cnvMainMenu.Margin.Left + stepX + borderMainMenu.Margin.Left + borderMainMenu.Width > Me.Width Then
        cnvMainMenu.Margin = New Thickness(Me.Width - borderMainMenu.Margin.Left - borderMainMenu.Width, cnvMainMenu.Margin.Top, 0, 0)
        stepX = 1
        vX = -vX
      End If
    Else
      ' This branch also covers a speed of exactly 0, which gives a zero step and stops the axis
      ' at once.
      accelX = -accelX
      distanceNowX = CInt(vX * elapsed - 0.5 * accelX * elapsed ^ 2)
      distancePrevX = CInt(vX * tFirst - 0.5 * accelX * tFirst ^ 2)
      stepX = distanceNowX - distancePrevX
      If Not (stepX < 0) Then
        stepX = 0
        isStoppedX = True
      End If
      If cnvMainMenu.Margin.Left + stepX + borderMainMenu.Margin.Left < 0 Then
        cnvMainMenu.Margin = New Thickness(-borderMainMenu.Margin.Left, cnvMainMenu.Margin.Top, 0, 0)
        stepX = 1
        vX = -vX
      End If
    End If
    If vY > 0 Then
      distanceNowY = CInt(vY * elapsed - 0.5 * accelY * elapsed ^ 2)
      distancePrevY = CInt(vY * tFirst - 0.5 * accelY * tFirst ^ 2)
      stepY = distanceNowY - distancePrevY
      If Not (stepY > 0) Then
        stepY = 0
        isStoppedY = True
      End If
      If cnvMainMenu.Margin.Top + stepY + borderMainMenu.Margin.Top + borderMainMenu.Height > Me.Height Then
        cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left, Me.Height - borderMainMenu.Margin.Top - borderMainMenu.Height, 0, 0)
        stepY = 1
        vY = -vY
      End If
    Else
      accelY = -accelY
      distanceNowY = CInt(vY * elapsed - 0.5 * accelY * elapsed ^ 2)
      distancePrevY = CInt(vY * tFirst - 0.5 * accelY * tFirst ^ 2)
      stepY = distanceNowY - distancePrevY
      If Not (stepY < 0) Then
        stepY = 0
        isStoppedY = True
      End If
      If cnvMainMenu.Margin.Top + stepY + borderMainMenu.Margin.Top < 0 Then
        cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left, -borderMainMenu.Margin.Top, 0, 0)
        stepY = 1
        vY = -vY
      End If
    End If
    cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left + stepX, cnvMainMenu.Margin.Top + stepY, 0, 0)
    If isStoppedX And isStoppedY Then
      tmrAcceleration.IsEnabled = False
      swVelocity.Stop()
    End If
    ' The previous-distance point for the next tick is this tick's elapsed time.
    tFirst = elapsed
  End Sub

  Private Sub imgSideArrowLeft_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgSideArrowLeft.MouseLeftButtonUp
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' A second click within 1000 ms of the last one hides the arrow instead of moving the menu.
    ' tmrReShowSideArrowLeft brings the arrow back later.
    If DateTime.Now.Subtract(tLastClick).TotalMilliseconds < 1000 Then
      imgSideArrowLeft.Visibility = Visibility.Collapsed
      tmrReShowSideArrowLeft.IsEnabled = True
    Else
      tLastClick = DateTime.Now
      ' The glide is cancelled first because it shares vX, tFirst and tStart. The time base comes
      ' from swQuickAccess rather than swVelocity.
      tmrAcceleration.IsEnabled = False
      tmrSideArrows.IsEnabled = True
      swQuickAccess.Start()
      tStart = swQuickAccess.Elapsed.TotalMilliseconds
      tFirst = 0
      ' The speed is proportional to the distance from the border's left side to the window's left
      ' edge. With the border at 600 px, vX = 4.9 × -600 / 1920 ≈ -1.53 px/ms. Within 100 px of
      ' the edge, the window width is added to the distance, which gives a much stronger push that
      ' reaches the edge and bounces.
      If Math.Abs(0 - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left)) < 100 Then
        vX = 4.9 * (-Me.Width + 0 - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left)) / 1920
      Else
        vX = 4.9 * (0 - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left)) / 1920
      End If
    End If
  End Sub

  Private Sub imgSideArrowRight_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgSideArrowRight.MouseLeftButtonUp
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If DateTime.Now.Subtract(tLastClick).TotalMilliseconds < 1000 Then
      imgSideArrowRight.Visibility = Visibility.Collapsed
      tmrReShowSideArrowRight.IsEnabled = True
    Else
      tLastClick = DateTime.Now
      tmrAcceleration.IsEnabled = False
      tmrSideArrows.IsEnabled = True
      swQuickAccess.Start()
      tStart = swQuickAccess.Elapsed.TotalMilliseconds
      tFirst = 0
      ' This mirrors the left arrow, measuring from the border's right side to the window's right
      ' edge.
      If Me.Width - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left + borderMainMenu.Width) < 100 Then
        vX = 4.9 * (Me.Width + Me.Width - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left + borderMainMenu.Width)) / 1920
      Else
        vX = 4.9 * (Me.Width - (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left + borderMainMenu.Width)) / 1920
      End If
    End If
  End Sub

  Private Sub tmrSideArrows_Tick(sender As Object, e As EventArgs)
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    Dim distanceNow, distancePrev, stepX As Integer
    ' This is one-axis motion like tmrAcceleration_Tick, but with a decay of 0.9976 per
    ' millisecond, about 0.79 after 100 ms. The timer and its stopwatch stop themselves as soon as
    ' a step rounds to zero.
    Dim elapsed As Double = swQuickAccess.Elapsed.TotalMilliseconds - tStart
    Dim dt As Double = elapsed - tFirst
    Dim accel As Double = 0
    vX *= 0.9976 ^ dt
    If vX > 0 Then
      distanceNow = CInt(vX * elapsed - 0.5 * accel * elapsed ^ 2)
      distancePrev = CInt(vX * tFirst - 0.5 * accel * tFirst ^ 2)
      stepX = distanceNow - distancePrev
      If Not (stepX > 0) Then
        stepX = 0
        tmrSideArrows.IsEnabled = False
        swQuickAccess.Stop()
      End If
      ' Hitting an edge clamps the menu flush with that edge and reverses the speed, the same way
      ' the glide does.
      If stepX + (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left + borderMainMenu.Width) > Me.Width Then
        cnvMainMenu.Margin = New Thickness(Me.Width - borderMainMenu.Margin.Left - borderMainMenu.Width, cnvMainMenu.Margin.Top, 0, 0)
        stepX = 1
        vX = -vX
      End If
    Else
      accel = -accel
      distanceNow = CInt(vX * elapsed - 0.5 * accel * elapsed ^ 2)
      distancePrev = CInt(vX * tFirst - 0.5 * accel * tFirst ^ 2)
      stepX = distanceNow - distancePrev
      If Not (stepX < 0) Then
        stepX = 0
        tmrSideArrows.IsEnabled = False
        swQuickAccess.Stop()
      End If
      If stepX + (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left) < 0 Then
        cnvMainMenu.Margin = New Thickness(-borderMainMenu.Margin.Left, cnvMainMenu.Margin.Top, 0, 0)
        stepX = 1
        vX = -vX
      End If
    End If
    cnvMainMenu.Margin = New Thickness(cnvMainMenu.Margin.Left + stepX, cnvMainMenu.Margin.Top, 0, 0)
    tFirst = elapsed
  End Sub

  Private Sub tmrReShowSideArrowRight_Tick(sender As Object, e As EventArgs)
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' Runs once: the timer disables itself and fades the hidden arrow back in.
    tmrReShowSideArrowRight.IsEnabled = False
    AnimationFadeIn(imgSideArrowRight, 500, 0, 1)
  End Sub

  Private Sub tmrReShowSideArrowLeft_Tick(sender As Object, e As EventArgs)
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    tmrReShowSideArrowLeft.IsEnabled = False
    AnimationFadeIn(imgSideArrowLeft, 500, 0, 1)
  End Sub

  Private Sub MainWindow_PreviewStylusUp(sender As Object, e As StylusEventArgs) Handles Me.PreviewStylusUp
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' A stylus lifted anywhere over the window goes through the ink canvas's stylus-up handling.
    inkCanvas_PreviewStylusUp(sender, e)
  End Sub

  Private Sub MainWindow_StylusEnter(sender As Object, e As StylusEventArgs) Handles Me.StylusEnter
    ' The check runs before the error handler is set, so nothing happens while a gesture is being
    ' manipulated.
    If isManipulatedGesture Then
      Return
    End If
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If isGestureVisible Then
      ' A visible gesture ends only when the stylus crossing the window boundary is the one
      ' drawing the gesture, and not the first stylus recorded after the last gesture closed.
      If e.StylusDevice.Id <> FirstStylusDeviceID Then
        If e.StylusDevice.Id = GesturesStylusDeviceID Then
          GestureUp()
        End If
      End If
    End If
  End Sub

  Private Sub MainWindow_StylusLeave(sender As Object, e As StylusEventArgs) Handles Me.StylusLeave
    If isManipulatedGesture Then
      Return
    End If
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If isGestureVisible Then
      If e.StylusDevice.Id <> FirstStylusDeviceID Then
        If e.StylusDevice.Id = GesturesStylusDeviceID Then
          GestureUp()
        End If
      End If
    End If
  End Sub

  Private Sub MainWindow_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonUp
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    ' Releasing the right button anywhere over the window, or the pointer entering or leaving it,
    ' ends a visible gesture.
    If isGestureVisible Then
      GestureUp()
    End If
  End Sub

  Private Sub MainWindow_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If isGestureVisible Then
      GestureUp()
    End If
  End Sub

  Private Sub MainWindow_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If isGestureVisible Then
      GestureUp()
    End If
  End Sub

  Private Sub inkCanvas_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles inkCanvas.MouseLeftButtonUp
    ' The InkCanvas handles pen strokes itself. Releasing the eraser re-arms StrokeErasing, so the
    ' next erase records a new undo snapshot.
    If DrawState = DrawStateEnum.Pen Then Return
    If DrawState = DrawStateEnum.Eraser Then WaitForEraserMouseUp = False
    If isDraw Then
      Select Case DrawState
        Case DrawStateEnum.Line
          ' Clearing st finishes the current shape, so the next drag creates a new stroke instead
          ' of reshaping this one.
          st = Nothing
        Case DrawStateEnum.DashLine
          ReDim strokeDash(0)
        Case DrawStateEnum.Arrow
          st = Nothing
        Case DrawStateEnum.Rectangle
          st = Nothing
        Case DrawStateEnum.Ellipse
          st = Nothing
        Case DrawStateEnum.Triangle
          ' A triangle takes two drags. The first release moves on to the third vertex, and the
          ' second release finishes the shape.
          If Not isTrianglesSecondStep Then
            isTrianglesSecondStep = True
          Else
            st2 = Nothing
            isTrianglesSecondStep = False
          End If
        Case DrawStateEnum.Curtain
          PlaceCurtain()
      End Select
      isDraw = False
    End If
  End Sub

  Private Sub inkCanvas_MouseMove(sender As Object, e As MouseEventArgs) Handles inkCanvas.MouseMove
    ' Right-button moves feed the gesture before the Pen check, so gestures also work in pen mode.
    If isGestureVisible And e.RightButton = MouseButtonState.Pressed Then
      GestureMove(e.GetPosition(Me))
    End If
    If DrawState = DrawStateEnum.Pen Then
      Return
    End If
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If isGestureVisible Then
      ' Once the gesture overlay is clearly visible, any shape in progress is removed, FrameNo is
      ' decremented to take back its frame, and drawing is cancelled.
      If cnvGesture.Opacity > 0.05 Then
        If st IsNot Nothing Then
          inkCanvas.Strokes.Remove(st)
          st = Nothing
          FrameNo -= 1
          isDraw = False
          isTrianglesSecondStep = False
        End If
      End If
    End If
    If e.LeftButton = MouseButtonState.Pressed And isDraw Then
      ' Each move redraws the shape from pStart to the current pointer. Curtains use window
      ' coordinates instead of canvas coordinates.
      Dim mousePos As Point = e.GetPosition(inkCanvas)
      Dim mousePosOnWindow As Point = e.GetPosition(Me)
      Select Case DrawState
        Case DrawStateEnum.Line
          DrawLine(pStart, mousePos)
        Case DrawStateEnum.DashLine
          DrawDashLine(pStart, mousePos)
        Case DrawStateEnum.Arrow
          DrawArrow(pStart, mousePos)
        Case DrawStateEnum.Rectangle
          DrawRectangle(pStart, mousePos)
        Case DrawStateEnum.Ellipse
          DrawEllipse(pStart, mousePos)
        Case DrawStateEnum.Triangle
          If Not isTrianglesSecondStep Then
            TrianglePoints(1) = pStart
            TrianglePoints(2) = mousePos
            DrawTriangle(TrianglePoints(1), TrianglePoints(2), Nothing)
          Else
            TrianglePoints(3) = mousePos
            DrawTriangle(TrianglePoints(1), TrianglePoints(2), TrianglePoints(3))
          End If
        Case DrawStateEnum.Curtain
          Dim rectLeft, rectTop, rectRight, rectBottom As Long
          ' The rectangle is normalised so that its width and height are never negative, whichever
          ' way the drag goes. Starting at (300,200) with the pointer at (100,250) gives
          ' Rect(100,200,200,50).
          If mousePosOnWindow.X <= pStartOfMe.X Then
            rectLeft = CLng(mousePosOnWindow.X)
            rectRight = CLng(pStartOfMe.X)
          Else
            rectRight = CLng(mousePosOnWindow.X)
            rectLeft = CLng(pStartOfMe.X)
          End If
          If mousePosOnWindow.Y <= pStartOfMe.Y Then
            rectTop = CLng(mousePosOnWindow.Y)
            rectBottom = CLng(pStartOfMe.Y)
          Else
            rectBottom = CLng(mousePosOnWindow.Y)
            rectTop = CLng(pStartOfMe.Y)
          End If
          rectTransparent.Rect = New Rect(rectLeft, rectTop, rectRight - rectLeft, rectBottom - rectTop)
      End Select
    End If
  End Sub

  Private Sub inkCanvas_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles inkCanvas.PreviewMouseLeftButtonDown
    If ShownSubMenu IsNot Nothing Then
      CollapseSubMenus()
    End If
    ' While the library is shown, a left press places the library image behind the page and is
    ' marked handled, so the canvas does not react to it.
    If cnvLibrary.Visibility = Visibility.Visible Then
      PlaceLibraryImageToBack()
      e.Handled = True
    Else
      If DrawState = DrawStateEnum.Pen Then
        Return
      End If
      If Module1.IgnoreErrors Then
        On Error Resume Next
      End If
      pStart = e.GetPosition(inkCanvas)
      pStartOfMe = e.GetPosition(Me)
      isDraw = True
      If DrawState = DrawStateEnum.Curtain Then
        ' The mouse is captured for curtains so that the release is still received if the pointer
        ' leaves the canvas.
        Mouse.Capture(inkCanvas)
      End If
    End If
  End Sub

  Private Sub inkCanvas_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles inkCanvas.PreviewMouseRightButtonDown
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    GestureDown(e.GetPosition(Me))
  End Sub

  Private Sub inkCanvas_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles inkCanvas.PreviewMouseRightButtonUp
    If Module1.IgnoreErrors Then
      On Error Resume Next
    End If
    If isGestureVisible Then
      GestureUp()
    ElseIf cnvLibraryBack.Visibility = Visibility.Visible Then
      ' Reselection is skipped while no stylus is recorded and the gesture animation is showing.
      If FirstStylusDeviceID = -2 And imgGestureAnimation.Visibility = Visibility.Visible Then
        Return
      End If
      Dim mousePos As Point = e.GetPosition(Me)
      ReselectLibrary(mousePos)
    End If
  End Sub

  Private Sub inkCanvas_StrokeCollected(sender As Object, e As InkCanvasStrokeCollectedEventArgs) Handles inkCanvas.StrokeCollected
    ' Each collected stroke counts as one frame, and any redo history is discarded. Reaching the
    ' first frame calls SelectUndoImageOfFav.
    FrameNo += 1
    If iRedo <> 0 Then ResetRedo()
    If FrameNo = 1 Then SelectUndoImageOfFav()
  End Sub

  Private Sub inkCanvas_StrokeErasing(sender As Object, e As InkCanvasStrokeErasingEventArgs) Handles inkCanvas.StrokeErasing
    ' StrokeErasing fires many times during one eraser drag. WaitForEraserMouseUp ensures that
    ' only the first event of each press records an undo entry.
    If Not WaitForEraserMouseUp Then
      If Module1.IgnoreErrors Then
        On Error Resume Next
      End If
      FrameNo += 1
      If iRedo <> 0 Then
        ResetRedo()
      End If
      If FrameNo = 1 Then
        SelectUndoImageOfFav()
      End If
      iErase += 1
      ReDim Preserve FrameNoOfErase(iErase)
      FrameNoOfErase(iErase) = CInt(FrameNo)
      ReDim Preserve UndoStrokeCollectionStack(iErase)
      ' StrokeErasing is raised before the erase is applied, so this clone holds the strokes as
      ' they were before this erase.
      UndoStrokeCollectionStack(iErase) = inkCanvas.Strokes.Clone()
      WaitForEraserMouseUp = True
    End If
  End Sub

  Private Sub inkCanvas_PreviewStylusDown(sender As Object, e As StylusDownEventArgs) Handles inkCanvas.PreviewStylusDown
    If cnvLibrary.Visibility = Visibility.Visible Then
      e.Handled = True
    Else
      If isManipulatedGesture Then Return
      ' The first stylus to touch after a gesture closes is recorded for the stylus enter, stylus
      ' leave and right-button-up checks.
      If isGestureNewlyClosed Then
        FirstStylusDeviceID = e.StylusDevice.Id
        isGestureNewlyClosed = False
      End If
      ' Touching with a stylus closes a visible gesture. The eraser or ink editing mode is
      ' restored, the overlay is hidden, and the gesture stylus is cleared back to -2.
      If isGestureVisible Then
        Select Case DrawState
          Case DrawStateEnum.Eraser
            inkCanvas.EditingMode = InkCanvasEditingMode.EraseByPoint
          Case DrawStateEnum.Pen
            inkCanvas.EditingMode = InkCanvasEditingMode.Ink
        End Select
        cnvGesture.Visibility = Visibility.Collapsed
        isGestureVisible = False
        GesturesStylusDeviceID = -2
      End If
    End If
  End Sub

End Class
