' Handles mouse input for the book view: panning, zooming, page turning and an on-screen control
' pad. A left drag on cnvManipulation pans the book, while a right drag or the wheel zooms it.
' Every pan or zoom is applied alike to cnvBook, cnvManipulation and cnvPlay, and to inkCanvas
' shifted by half their size difference, so ink stays over the book. ScaleRatioOfBook tracks the
' total zoom and is held between 1 and 6. Pressing the control pad sets BookCommand and starts
' tmrBookCommand, whose ticks move or scale in proportion to elapsed time; releasing it starts
' tmrDelayedStopper, which stops both timers.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading

Imports System.Windows.Media.Animation

Partial Public Class BookViewer
    Inherits System.Windows.Window

#Region "Canvas Properties"
#End Region

#Region "Variables Book"
    'Mouse Position For Dragging
    Private Drag As Point
    'Shown SubMenu
    Private ShownSubMenu As Grid
    'BookControlPad
    Private tmrDelayedStopper As DispatcherTimer
    ''' <summary>
    ''' Repeats BookCommand while a control pad button is held; its Tag holds the time of the
    ''' previous step, so each tick moves by the time since the last one.
    ''' </summary>
    Private tmrBookCommand As DispatcherTimer
    ''' <summary>
    ''' One of "GoLeft", "GoRight", "GoUp", "GoDown", "ScaleUp" or "ScaleDown", read by
    ''' tmrBookCommand_Tick; any other value makes a tick only resync the manipulation canvas.
    ''' </summary>
    Private BookCommand As String
    'Scale Book
    Private pLastMousePosition As Point
    ''' <summary>
    ''' Right-button press point relative to cnvManipulation, used as the zoom centre for the whole
    ''' right-drag.
    ''' </summary>
    Private pStartOfManipulation As Point
    ''' <summary>
    ''' Set on left-button down and cleared on left-button up; panning happens only while it is set.
    ''' </summary>
    Private DragControlOfManipulation As Boolean
#End Region

#Region "Book Events"
    ''' <summary>
    ''' Left drag pans by the pointer movement since the last event; right drag zooms by horizontal
    ''' movement. Both end by checking IsBookOutOfSight.
    ''' </summary>
    Private Sub cnvManipulation_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles cnvManipulation.MouseMove
        If IgnoreErrors Then On Error Resume Next
        If e.LeftButton = MouseButtonState.Pressed And DragControlOfManipulation = True Then
            If e.LeftButton = MouseButtonState.Pressed Then
                Dim pMousePosition As Point = e.GetPosition(Me)
                ' Adds the pointer delta since the previous event to the current margin, so the
                ' pan accumulates step by step.
                cnvManipulation.Margin = New Thickness(cnvManipulation.Margin.Left + pMousePosition.X - Drag.X, cnvManipulation.Margin.Top + pMousePosition.Y - Drag.Y, 0, 0)
                cnvBook.Margin = cnvManipulation.Margin
                cnvPlay.Margin = cnvBook.Margin
                ' inkCanvas differs in size from cnvBook, so its margin is offset by half the
                ' difference in each axis to keep the two centred on each other.
                inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - (inkCanvas.Width - cnvBook.Width) / 2, cnvBook.Margin.Top - (inkCanvas.Height - cnvBook.Height) / 2, 0, 0)
                Drag.X = pMousePosition.X
                Drag.Y = pMousePosition.Y
            Else
                DragControlOfManipulation = False
            End If
        ElseIf e.RightButton = MouseButtonState.Pressed Then
            ' Horizontal movement since the last event, measured against half the window width,
            ' becomes the zoom factor. In a 1000-wide window a 50 px move right gives 50/500+1 =
            ' 1.1, and 50 px left gives 0.9.
            Dim Scale As Double = (e.GetPosition(Me).X - pLastMousePosition.X) / (Me.Width / 2) + 1

            'Validate Zoom
            If ScaleRatioOfBook * Scale > 6 Then
                ' Trims the factor so the total lands exactly on the limit: at a ratio of 5 a
                ' factor of 1.4 would give 7, so it becomes 1.2 and the ratio ends at 6.
                Scale = 6 / ScaleRatioOfBook
            ElseIf ScaleRatioOfBook * Scale < 1 Then
                Scale = 1 / ScaleRatioOfBook
            End If
            ScaleRatioOfBook = ScaleRatioOfBook * Scale
            Dim pZoomX As Double = pStartOfManipulation.X
            Dim pZoomY As Double = pStartOfManipulation.Y
            ' A press outside imgBook's bounds would zoom around an off-page point, so the top
            ' centre of imgBook is used instead.
            If pZoomX < imgBook.Margin.Left Or pZoomX > imgBook.Margin.Left + imgBook.Width Or pZoomY < imgBook.Margin.Top Or pZoomY > imgBook.Margin.Top + imgBook.Height Then
                pZoomX = imgBook.Margin.Left + imgBook.Width / 2
                pZoomY = imgBook.Margin.Top
            End If

            'Zoom Book
            Dim mt As MatrixTransform = TryCast(cnvBook.RenderTransform, MatrixTransform)
            ' A missing or non-matrix transform starts from identity, so the first zoom works on
            ' an untransformed canvas.
            Dim mtx As Matrix = If((mt Is Nothing), Matrix.Identity, mt.Matrix)
            mtx.ScaleAt(Scale, Scale, pZoomX, pZoomY) 'First Centre, Then coords!
            cnvBook.RenderTransform = New MatrixTransform(mtx)
            ' The same matrix goes to all three canvases so clicks, playback and the book stay
            ' aligned.
            cnvManipulation.RenderTransform = New MatrixTransform(mtx)
            cnvPlay.RenderTransform = New MatrixTransform(mtx)

            'Zoom InkCanvas
            Dim mtI As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
            Dim mtxI As Matrix = If((mtI Is Nothing), Matrix.Identity, mtI.Matrix)
            ' inkCanvas is offset by half the size difference, so the zoom centre is shifted by
            ' the same amount to scale the same page point.
            mtxI.ScaleAt(Scale, Scale, pZoomX + (inkCanvas.Width - cnvBook.Width) / 2, pZoomY + (inkCanvas.Height - cnvBook.Height) / 2) 'First Centre, Then coords!
            inkCanvas.RenderTransform = New MatrixTransform(mtxI)
            ' Rerun after every change to ScaleRatioOfBook.
            ChangeInkSize(0)
            ChangeEraserSize()
            ' Resetting the reference makes each move scale relative to the previous one, so
            ' factors compound across the drag.
            pLastMousePosition = e.GetPosition(Me)
        End If
        IsBookOutOfSight()
    End Sub
    Private Sub cnvManipulation_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles cnvManipulation.MouseLeftButtonUp
        If IgnoreErrors Then On Error Resume Next
        ' Releases the capture taken on button down.
        Mouse.Capture(Nothing)
        DragControlOfManipulation = False
    End Sub
    Private Sub cnvManipulation_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles cnvManipulation.MouseLeftButtonDown
        If IgnoreErrors Then On Error Resume Next
        ' Drag is the pointer in window coordinates, as cnvManipulation_MouseMove reads it.
        Drag = e.GetPosition(Me)
        ' Capturing keeps MouseMove events arriving when the pointer leaves the canvas mid-drag.
        Mouse.Capture(cnvManipulation)
        DragControlOfManipulation = True
    End Sub
    Private Sub cnvManipulation_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles cnvManipulation.MouseRightButtonDown
        If IgnoreErrors Then On Error Resume Next
        ' Stored once per right-drag so the zoom centre stays fixed while pLastMousePosition
        ' moves.
        pStartOfManipulation = e.GetPosition(cnvManipulation)
        pLastMousePosition = e.GetPosition(Me)
    End Sub
    Private Sub cnvManipulation_MouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs) Handles cnvManipulation.MouseWheel
        If IgnoreErrors Then On Error Resume Next
        ' Each wheel notch scales by Delta/1000: a delta of 120 gives 1.12, and -120 gives 0.88.
        Dim Scale As Double = e.Delta / 1000 + 1
        'Validate Zoom
        If ScaleRatioOfBook * Scale > 6 Then
            Scale = 6 / ScaleRatioOfBook
        ElseIf ScaleRatioOfBook * Scale < 1 Then
            Scale = 1 / ScaleRatioOfBook
        End If
        ScaleRatioOfBook = ScaleRatioOfBook * Scale

        ' Both minus signs make this -(Top + Height), which is positive only when the book has
        ' moved up by more than the window height. With Height 800 and Top -1000, pY is 200.
        Dim pY As Double = -(cnvBook.Margin.Top - -Me.Height)
        If pY < 0 Then pY = 0

        'Zoom Book
        Dim mt As MatrixTransform = TryCast(cnvBook.RenderTransform, MatrixTransform)
        Dim mtx As Matrix = If((mt Is Nothing), Matrix.Identity, mt.Matrix)
        ' Zooms around the horizontal middle of imgBook, pY below its top.
        mtx.ScaleAt(Scale, Scale, imgBook.Margin.Left + imgBook.Width / 2, imgBook.Margin.Top + pY) 'First Centre, Then coords!
        cnvBook.RenderTransform = New MatrixTransform(mtx)
        cnvManipulation.RenderTransform = New MatrixTransform(mtx)
        cnvPlay.RenderTransform = New MatrixTransform(mtx)

        'Zoom InkCanvas
        Dim mtI As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
        Dim mtxI As Matrix = If((mtI Is Nothing), Matrix.Identity, mtI.Matrix)
        mtxI.ScaleAt(Scale, Scale, imgBook.Margin.Left + imgBook.Width / 2 + (inkCanvas.Width - cnvBook.Width) / 2, imgBook.Margin.Top + pY + (inkCanvas.Height - cnvBook.Height) / 2) 'First Centre, Then coords!
        inkCanvas.RenderTransform = New MatrixTransform(mtxI)
        ChangeInkSize(0)
        ChangeEraserSize()
        IsBookOutOfSight()
    End Sub

    ''' <summary>
    ''' For an online book, centres the page keypad, clears its entry and fades it in; otherwise
    ''' opens the offline book.
    ''' </summary>
    Private Sub lblBookPageNumber_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lblBookPageNumber.MouseUp
        If IgnoreErrors Then On Error Resume Next
        If UseOnlineBook = True Then
            borderKeyPad.Margin = New Thickness((Me.Width - borderKeyPad.Width) / 2, (Me.Height - borderKeyPad.Height) / 2, 0, 0)
            lblPageNoOfKeypad.Content = ""
            AnimationFadeIn(borderKeyPad, 200, 0, 1)
        Else
            ActivateOfflineBook()
        End If
    End Sub

    Private Sub imgNextPage_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgNextPage.MouseUp
        If IgnoreErrors Then On Error Resume Next
        ' Reads the shown page number through CInt, so a non-numeric label raises an error that
        ' IgnoreErrors alone suppresses.
        ChangePage(CInt(lblBookPageNumber.Content) + 1)
    End Sub
    Private Sub imgPreviousPage_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgPreviousPage.MouseUp
        If IgnoreErrors Then On Error Resume Next
        ChangePage(CInt(lblBookPageNumber.Content) - 1)
    End Sub

    ''' <summary>
    ''' Hides the book and resets the ink canvas to full-window size with no transform, clearing
    ''' undo and redo and the zoom ratio.
    ''' </summary>
    Private Sub imgCloseBook_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgCloseBook1.MouseUp, imgCloseBook2.MouseUp
        If IgnoreErrors Then On Error Resume Next
        cnvBookPane.Visibility = Windows.Visibility.Collapsed
        cnvPlay.Visibility = Windows.Visibility.Collapsed
        cnvManipulation.Visibility = Windows.Visibility.Collapsed
        borderKeyPad.Visibility = Windows.Visibility.Collapsed
        inkCanvas.RenderTransform = New MatrixTransform()
        inkCanvas.Width = Me.Width
        inkCanvas.Height = Me.Height
        inkCanvas.Margin = New Thickness(0, 0, 0, 0)
        inkCanvas.Visibility = Windows.Visibility.Collapsed
        ResetRedo()
        ResetUndo()
        ScaleRatioOfBook = 1
        ChangeInkSize(0)
        ChangeEraserSize()
    End Sub

    'Book Control Pad
    Private Sub imgBookControlPad_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles imgBookControlPad.MouseDown
        ' Pad press: the top rows act on release, while the scale buttons and the direction area
        ' start tmrBookCommand here.
        If IgnoreErrors Then On Error Resume Next
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
        ' Pad press time read by tmrDelayedStopper_Tick; it is stamped before the early exit, so a
        ' quick re-press keeps a running command alive.
        imgBookControlPad.Tag = Date.Now
        ' While a command repeats, a new press does not change it.
        If tmrBookCommand.IsEnabled = True Then Exit Sub
        Mouse.Capture(imgBookControlPad)

        Dim p As Point = e.GetPosition(imgBookControlPad)
        ' Pad rows by Y: 0–14 is inert, 15–55 holds the page buttons handled on release, 56–100
        ' the scale buttons, and 101–193 the direction area. X beyond 94 matches no case.
        Select Case p.Y
            Case Is <= 14
            Case Is <= 55
            Case Is <= 100
                Select Case p.X
                    Case Is <= 13
                    Case Is <= 53
                        tmrBookCommand.IsEnabled = True
                        tmrBookCommand.Tag = Date.Now
                        BookCommand = "ScaleUp"
                    Case Is <= 94
                        tmrBookCommand.IsEnabled = True
                        tmrBookCommand.Tag = Date.Now
                        BookCommand = "ScaleDown"
                End Select
            Case Is <= 193
                Select Case p.X
                    Case Is <= 13
                    Case Is <= 94
                        'Get Direction
                        Dim dX As Integer = p.X - 13
                        Dim dY1 As Integer = p.Y - 100
                        Dim dY2 As Integer = 193 - p.Y
                        ' Example (80,146): dX 67, dY1 46, dY2 47, so both ratios exceed 1 and the
                        ' right-hand triangle gives GoLeft. The top triangle gives GoDown, the
                        ' bottom GoUp and the left GoRight.
                        If dX / dY1 > 1 Then
                            If dX / dY2 > 1 Then
                                tmrBookCommand.IsEnabled = True
                                tmrBookCommand.Tag = Date.Now
                                BookCommand = "GoLeft"
                            Else
                                tmrBookCommand.IsEnabled = True
                                tmrBookCommand.Tag = Date.Now
                                BookCommand = "GoDown"
                            End If
                        Else
                            If dX / dY2 > 1 Then
                                tmrBookCommand.IsEnabled = True
                                tmrBookCommand.Tag = Date.Now
                                BookCommand = "GoUp"
                            Else
                                tmrBookCommand.IsEnabled = True
                                tmrBookCommand.Tag = Date.Now
                                BookCommand = "GoRight"
                            End If

                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Release acts on the page-button row: X 14–44 goes back one page, 45–63 opens the page keypad
    ''' or offline book, and 64–94 goes forward.
    ''' </summary>
    Private Sub imgBookControlPad_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgBookControlPad.MouseUp
        If IgnoreErrors Then On Error Resume Next
        Mouse.Capture(Nothing)
        Dim p As Point = e.GetPosition(imgBookControlPad)
        Select Case p.Y
            Case Is <= 14
            Case Is <= 55
                Select Case p.X
                    Case Is <= 13
                    Case Is <= 44
                        ChangePage(CInt(lblBookPageNumber.Content) - 1)
                    Case Is <= 63
                        If UseOnlineBook = True Then
                            borderKeyPad.Margin = New Thickness((Me.Width - borderKeyPad.Width) / 2, (Me.Height - borderKeyPad.Height) / 2, 0, 0)
                            lblPageNoOfKeypad.Content = ""
                            AnimationFadeIn(borderKeyPad, 200, 0, 1)
                        Else
                            ActivateOfflineBook()
                        End If

                    Case Is <= 94
                        ChangePage(CInt(lblBookPageNumber.Content) + 1)
                End Select
        End Select
        'Stop the timer with Delay
        tmrDelayedStopper.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Each tick applies a step sized by the time since the previous tick, so speed does not depend
    ''' on the timer interval.
    ''' </summary>
    Private Sub tmrBookCommand_Tick(sender As Object, e As EventArgs)
        If IgnoreErrors Then On Error Resume Next
        Select Case BookCommand
            Case "GoRight"
                ' Moves 0.5 px per elapsed millisecond, so a 20 ms gap shifts the book 10 px.
                cnvBook.Margin = New Thickness(cnvBook.Margin.Left + Date.Now.Subtract(tmrBookCommand.Tag).TotalMilliseconds * 0.5, cnvBook.Margin.Top, 0, 0) 'End Book position
                inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - (inkCanvas.Width - cnvBook.Width) / 2, cnvBook.Margin.Top - (inkCanvas.Height - cnvBook.Height) / 2, 0, 0) 'First Centre, Then Book margin!
                cnvPlay.Margin = cnvBook.Margin
                IsBookOutOfSight()
            Case "GoLeft"
                cnvBook.Margin = New Thickness(cnvBook.Margin.Left - Date.Now.Subtract(tmrBookCommand.Tag).TotalMilliseconds * 0.5, cnvBook.Margin.Top, 0, 0) 'End Book position
                inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - (inkCanvas.Width - cnvBook.Width) / 2, cnvBook.Margin.Top - (inkCanvas.Height - cnvBook.Height) / 2, 0, 0) 'First Centre, Then Book margin!
                cnvPlay.Margin = cnvBook.Margin
                IsBookOutOfSight()
            Case "GoUp"
                cnvBook.Margin = New Thickness(cnvBook.Margin.Left, cnvBook.Margin.Top - Date.Now.Subtract(tmrBookCommand.Tag).TotalMilliseconds * 0.5, 0, 0) 'End Book position
                inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - (inkCanvas.Width - cnvBook.Width) / 2, cnvBook.Margin.Top - (inkCanvas.Height - cnvBook.Height) / 2, 0, 0) 'First Centre, Then Book margin!
                cnvPlay.Margin = cnvBook.Margin
                IsBookOutOfSight()
            Case "GoDown"
                cnvBook.Margin = New Thickness(cnvBook.Margin.Left, cnvBook.Margin.Top + Date.Now.Subtract(tmrBookCommand.Tag).TotalMilliseconds * 0.5, 0, 0) 'End Book position
                inkCanvas.Margin = New Thickness(cnvBook.Margin.Left - (inkCanvas.Width - cnvBook.Width) / 2, cnvBook.Margin.Top - (inkCanvas.Height - cnvBook.Height) / 2, 0, 0) 'First Centre, Then Book margin!
                cnvPlay.Margin = cnvBook.Margin
                IsBookOutOfSight()
            Case "ScaleUp"
                Dim pY As Double = -(cnvBook.Margin.Top - -Me.Height)
                If pY < 0 Then pY = 0
                ' Grows by 0.05% per millisecond: a 20 ms gap gives 1.01. Only the upper limit of
                ' 6 is checked here.
                Dim ScaleUp As Double = Date.Now.Subtract(tmrBookCommand.Tag).TotalMilliseconds * 0.0005 + 1
                If ScaleRatioOfBook * ScaleUp > 6 Then
                    ScaleUp = 6 / ScaleRatioOfBook
                End If
                ScaleRatioOfBook = ScaleRatioOfBook * ScaleUp
                Dim mt As MatrixTransform = TryCast(cnvBook.RenderTransform, MatrixTransform)
                Dim mtx As Matrix = If((mt Is Nothing), Matrix.Identity, mt.Matrix)
                ' Unlike the wheel, the centre is half of cnvBook's width instead of imgBook's
                ' middle.
                mtx.ScaleAt(ScaleUp, ScaleUp, cnvBook.Width / 2, imgBook.Margin.Top + pY) 'First Centre, Then coords!
                IsBookOutOfSight()
                cnvBook.RenderTransform = New MatrixTransform(mtx)
                cnvManipulation.RenderTransform = New MatrixTransform(mtx)
                cnvPlay.RenderTransform = New MatrixTransform(mtx)
                Dim mtI As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
                Dim mtxI As Matrix = If((mtI Is Nothing), Matrix.Identity, mtI.Matrix)
                mtxI.ScaleAt(ScaleUp, ScaleUp, inkCanvas.Width / 2, imgBook.Margin.Top + pY + (inkCanvas.Height - cnvBook.Height) / 2) 'First Centre, Then coords!
                inkCanvas.RenderTransform = New MatrixTransform(mtxI)
            Case "ScaleDown"
                Dim pY As Double = -(cnvBook.Margin.Top - -Me.Height)
                If pY < 0 Then pY = 0
                ' Shrinks by 0.05% per millisecond. Only the lower limit of 1 is checked; an
                ' overlong gap that makes the factor zero or negative is also caught, because the
                ' product falls below 1.
                Dim ScaleDown As Double = -(Date.Now.Subtract(tmrBookCommand.Tag).TotalMilliseconds * 0.0005) + 1
                If ScaleRatioOfBook * ScaleDown < 1 Then
                    ScaleDown = 1 / ScaleRatioOfBook
                End If
                ScaleRatioOfBook = ScaleRatioOfBook * ScaleDown
                Dim mt As MatrixTransform = TryCast(cnvBook.RenderTransform, MatrixTransform)
                Dim mtx As Matrix = If((mt Is Nothing), Matrix.Identity, mt.Matrix)
                mtx.ScaleAt(ScaleDown, ScaleDown, cnvBook.Width / 2, imgBook.Margin.Top + pY) 'First Centre, Then coords!
                IsBookOutOfSight()
                cnvBook.RenderTransform = New MatrixTransform(mtx)
                cnvManipulation.RenderTransform = New MatrixTransform(mtx)
                cnvPlay.RenderTransform = New MatrixTransform(mtx)
                Dim mtI As MatrixTransform = TryCast(inkCanvas.RenderTransform, MatrixTransform)
                Dim mtxI As Matrix = If((mtI Is Nothing), Matrix.Identity, mtI.Matrix)
                mtxI.ScaleAt(ScaleDown, ScaleDown, inkCanvas.Width / 2, imgBook.Margin.Top + pY + (inkCanvas.Height - cnvBook.Height) / 2) 'First Centre, Then coords!
                inkCanvas.RenderTransform = New MatrixTransform(mtxI)
        End Select
        ' The manipulation canvas follows the book, so a later drag or zoom starts from here.
        cnvManipulation.Margin = cnvBook.Margin
        ' Restarts the elapsed-time measurement for the next tick.
        tmrBookCommand.Tag = Date.Now
    End Sub

    ''' <summary>
    ''' Waits until 200 ms have passed since the latest pad press, then stops both timers and reruns
    ''' the ink and eraser sizing once for the final zoom.
    ''' </summary>
    Private Sub tmrDelayedStopper_Tick(sender As Object, e As EventArgs)
        If IgnoreErrors Then On Error Resume Next
        If Date.Now.Subtract(imgBookControlPad.Tag).TotalMilliseconds > 200 Then
            tmrDelayedStopper.IsEnabled = False
            tmrBookCommand.IsEnabled = False
            ChangeInkSize(0)
            ChangeEraserSize()
        End If
    End Sub
#End Region

End Class
