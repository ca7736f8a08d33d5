' Handles the whiteboard's two-step triangle tool and the settings panel. Each menu label on the
' panel first calls ResetSettingsWindow to grey every label and collapse every page. It then
' highlights itself and the Settings header, fills its page from My.Settings or from the window's
' live fields, and fades the page in. Buttons and checkboxes on the pages write to My.Settings and
' call Save at once, and most of them also update the matching live field so the change applies
' now as well as on the next start. While IgnoreErrors is True, each handler switches to On Error
' Resume Next, so a failing statement is skipped and the rest still runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Microsoft
Imports System.Windows.Media.Animation
Imports System.Windows.Input
Imports System.Windows.Ink

Partial Public Class BookViewer
    Inherits Window

#Region "Toolbox"

    ''' <summary>
    ''' Called twice per triangle, with isTrianglesSecondStep choosing the branch. The first step
    ''' draws a two-point preview line in st. The second step replaces that preview with the
    ''' finished triangle in st2. Triangle3rdPoint is only read in the second step; if it is left
    ''' out, it is the default Point (0,0).
    ''' </summary>
    Private Sub DrawTriangle(ByVal Triangle1stPoint As Point, ByVal Triangle2ndPoint As Point, Optional ByVal Triangle3rdPoint As Point = Nothing)
        If IgnoreErrors Then
            On Error Resume Next
        End If
        If isTrianglesSecondStep = False Then
            ' Each call rebuilds the preview and removes the previous st, so moving the second
            ' point shows only one line, not a trail.
            pts = New StylusPointCollection
            pts.Add(New StylusPoint(Triangle1stPoint.X, Triangle1stPoint.Y))
            pts.Add(New StylusPoint(Triangle2ndPoint.X, Triangle2ndPoint.Y))
            If Not st Is Nothing Then
                inkCanvas.Strokes.Remove(st)
            End If
            st = New Stroke(pts)
            st.DrawingAttributes.Color = InkColor
            st.DrawingAttributes.Width = ShapeSize
            st.DrawingAttributes.Height = ShapeSize
            st.DrawingAttributes.StylusTip = StylusTip.Ellipse
            inkCanvas.Strokes.Add(st)
            ' Any newly drawn stroke makes the redo history stale, so it is cleared whenever iRedo
            ' is non-zero.
            If iRedo <> 0 Then
                ResetRedo()
            End If
        Else
            ' The six points trace 1→2→1→3→2→3, so one open polyline covers all three edges 1-2,
            ' 1-3 and 2-3.
            pts = New StylusPointCollection
            pts.Add(New StylusPoint(Triangle1stPoint.X, Triangle1stPoint.Y))
            pts.Add(New StylusPoint(Triangle2ndPoint.X, Triangle2ndPoint.Y))
            pts.Add(New StylusPoint(Triangle1stPoint.X, Triangle1stPoint.Y))
            pts.Add(New StylusPoint(Triangle3rdPoint.X, Triangle3rdPoint.Y))
            pts.Add(New StylusPoint(Triangle2ndPoint.X, Triangle2ndPoint.Y))
            pts.Add(New StylusPoint(Triangle3rdPoint.X, Triangle3rdPoint.Y))
            If Not st Is Nothing Then
                inkCanvas.Strokes.Remove(st)
                st = Nothing
            End If
            ' If this step runs again for the same triangle, the old st2 is replaced and FrameNo
            ' is decremented here and incremented below, so the count does not change. Only the
            ' first st2 raises FrameNo by one.
            If Not st2 Is Nothing Then
                inkCanvas.Strokes.Remove(st2)
                FrameNo = FrameNo - 1
            End If
            st2 = New Stroke(pts)
            st2.DrawingAttributes.Color = InkColor
            st2.DrawingAttributes.Width = ShapeSize
            st2.DrawingAttributes.Height = ShapeSize
            st2.DrawingAttributes.StylusTip = StylusTip.Ellipse
            inkCanvas.Strokes.Add(st2)
            FrameNo = FrameNo + 1
            If iRedo <> 0 Then
                ResetRedo()
            End If
            ' FrameNo reaching 1 means this triangle is the first counted frame, which is when
            ' SelectUndoImageOfFav is called.
            If FrameNo = 1 Then
                SelectUndoImageOfFav()
            End If
        End If
    End Sub

#End Region

#Region "Settings"

    ''' <summary>
    ''' Puts the panel into a neutral state before a page handler highlights one label and shows one
    ''' grid. All menu labels go back to grey (82,82,82), the two header labels get a white
    ''' background, and all page grids are collapsed, including the logo.
    ''' </summary>
    Private Sub ResetSettingsWindow()
        If IgnoreErrors Then
            On Error Resume Next
        End If
        lblSettings.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettings.Background = New SolidColorBrush(Colors.White)
        lblSettingsStartingPen.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettingsStartingPosition.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettingsFavourites.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettingsSpeedAccess.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettingsCloseConfirmation.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettingsAutoStart.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblSettingsBookControl.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblAbout.Foreground = New SolidColorBrush(Color.FromArgb(255, 82, 82, 82))
        lblAbout.Background = New SolidColorBrush(Colors.White)

        GridLogo.Visibility = Visibility.Collapsed
        GridStartingPen.Visibility = Visibility.Collapsed
        GridStartingPosition.Visibility = Visibility.Collapsed
        GridFavourites.Visibility = Visibility.Collapsed
        GridSpeedAccess.Visibility = Visibility.Collapsed
        GridCloseConfirmation.Visibility = Visibility.Collapsed
        GridAutoStart.Visibility = Visibility.Collapsed
        GridBookControl.Visibility = Visibility.Collapsed
        GridAbout.Visibility = Visibility.Collapsed
    End Sub

    Private Sub imgCloseSettings_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgCloseSettings.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        borderSettings.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' The page handlers set the header background to Brushes.GhostWhite. This reference check
    ''' relies on that property returning the same shared brush, so it is true while a page is open
    ''' and clicking the header then does nothing. Otherwise the header opens the starting-pen page.
    ''' </summary>
    Private Sub lblSettingsMenuSettings_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettings.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        If lblSettings.Background Is Brushes.GhostWhite Then
            Exit Sub
        End If
        lblSettingsMenuStartingPen_MouseLeftButtonUp(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Shows the stored starting pen from My.Settings, not the pen currently in use, so the page
    ''' shows what the next start will use.
    ''' </summary>
    Private Sub lblSettingsMenuStartingPen_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsStartingPen.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ResetSettingsWindow()
        lblSettingsStartingPen.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite
        ' A stored value outside PenStyleEnum leaves lblPenType showing its previous text.
        Select Case My.Settings.PenStyle
            Case PenStyleEnum.Marker
                lblPenType.Content = "Tahta Kalemi"
            Case PenStyleEnum.Stylograph
                lblPenType.Content = "Kesik Uçlu Kalem"
            Case PenStyleEnum.Highlighter
                lblPenType.Content = "Fosforlu Kalem"
        End Select
        lblInkSize.Content = "Boyut : " & My.Settings.InkSize.ToString
        ellipseInkColor.Fill = New SolidColorBrush With {.Color = My.Settings.InkColor}
        AnimationFadeIn(GridStartingPen, 200, 0, 1)
    End Sub

    ''' <summary>
    ''' Fading the clicked label from 0 to 1 over 500 ms is the click feedback. The page controls
    ''' are updated directly so they match the saved defaults without reopening the page.
    ''' </summary>
    Private Sub lblSetDefaultPen_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSetDefaultPen.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        AnimationFadeIn(sender, 500, 0, 1)
        lblPenType.Content = "Kesik Uçlu Kalem"
        lblInkSize.Content = "Boyut : " & 3
        ellipseInkColor.Fill = New SolidColorBrush With {.Color = Color.FromArgb(255, 0, 0, 157)}
        My.Settings.PenStyle = PenStyleEnum.Stylograph
        My.Settings.InkSize = 3
        My.Settings.ColorNo = 2
        My.Settings.InkColor = Color.FromArgb(255, 0, 0, 157)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Copies the live pen fields into both the page and My.Settings, so the pen in use now becomes
    ''' the starting pen.
    ''' </summary>
    Private Sub lblSetCurrentPenState_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSetCurrentPenState.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        AnimationFadeIn(sender, 500, 0, 1)
        Select Case PenStyle
            Case PenStyleEnum.Marker
                lblPenType.Content = "Tahta Kalemi"
            Case PenStyleEnum.Stylograph
                lblPenType.Content = "Kesik Uçlu Kalem"
            Case PenStyleEnum.Highlighter
                lblPenType.Content = "Fosforlu Kalem"
        End Select
        lblInkSize.Content = "Boyut : " & InkSize.ToString
        ellipseInkColor.Fill = New SolidColorBrush With {.Color = InkColor}
        ' The stored value is PenStyleEnum's, which the starting-pen page maps to the same three
        ' labels used here and the next start reads back. The enum's values must therefore stay
        ' Marker=0, Stylograph=1, Highlighter=2, or a saved pen will show under the wrong name.
        My.Settings.PenStyle = PenStyle
        My.Settings.InkSize = InkSize
        My.Settings.ColorNo = ColorNo
        My.Settings.InkColor = InkColor
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' rectScreen is a scaled picture of the screen, and imgMiniMainMenu marks where the main menu
    ''' will appear inside it.
    ''' </summary>
    Private Sub lblSettingsMenuStartingPosition_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsStartingPosition.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ResetSettingsWindow()
        lblSettingsStartingPosition.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite
        If My.Settings.isStartupPositionDefault Then
            ' Default position: 2 px in from the left, and one third of the free height down. For
            ' example, with a rectScreen height of 120, an image height of 30 and a top margin of
            ' 10, (120-30)/3 + 10 + 2 = 42.
            imgMiniMainMenu.Margin = New Thickness(rectScreen.Margin.Left + 2, CInt((rectScreen.Height - imgMiniMainMenu.Height) * 1 / 3 + rectScreen.Margin.Top + 2), 0, 0)
        Else
            ' Stored Left is in window units and is scaled by rectScreen.Width / Me.Width. For
            ' example, with Left 960, window width 1920 and rect width 192, this gives margin + 96
            ' + 1. The clamps below keep the marker fully inside rectScreen.
            Dim iLeft As Integer = rectScreen.Margin.Left + My.Settings.Left * (rectScreen.Width / Me.Width) + 1
            If iLeft < rectScreen.Margin.Left Then
                iLeft = rectScreen.Margin.Left
            End If
            If iLeft > rectScreen.Margin.Left + rectScreen.Width - imgMiniMainMenu.Width Then
                iLeft = rectScreen.Margin.Left + rectScreen.Width - imgMiniMainMenu.Width
            End If
            ' Top is scaled and clamped the same way as Left, using heights instead of widths.
            Dim iTop As Integer = rectScreen.Margin.Top + My.Settings.Top * (rectScreen.Height / Me.Height) + 1
            If iTop < rectScreen.Margin.Top Then
                iTop = rectScreen.Margin.Top
            End If
            If iTop > rectScreen.Margin.Top + rectScreen.Height - imgMiniMainMenu.Height Then
                iTop = rectScreen.Margin.Top + rectScreen.Height - imgMiniMainMenu.Height
            End If
            imgMiniMainMenu.Margin = New Thickness(iLeft, iTop, 0, 0)
        End If
        AnimationFadeIn(GridStartingPosition, 200, 0, 1)
    End Sub

    ''' <summary>
    ''' The menu's on-screen position is the sum of the canvas and border margins. That sum is used
    ''' scaled for the preview and stored unscaled in window units, which is the form the
    ''' starting-position page expects in My.Settings.Left and Top.
    ''' </summary>
    Private Sub lblSetCurrentPosition_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSetCurrentPosition.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        AnimationFadeIn(sender, 500, 0, 1)
        Dim iLeft As Integer = rectScreen.Margin.Left + (cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left) * (rectScreen.Width / Me.Width) + 1
        If iLeft < rectScreen.Margin.Left Then
            iLeft = rectScreen.Margin.Left
        End If
        If iLeft > rectScreen.Margin.Left + rectScreen.Width - imgMiniMainMenu.Width Then
            iLeft = rectScreen.Margin.Left + rectScreen.Width - imgMiniMainMenu.Width
        End If
        Dim iTop As Integer = rectScreen.Margin.Top + (cnvMainMenu.Margin.Top + borderMainMenu.Margin.Top) * (rectScreen.Height / Me.Height) + 1
        If iTop < rectScreen.Margin.Top Then
            iTop = rectScreen.Margin.Top
        End If
        If iTop > rectScreen.Margin.Top + rectScreen.Height - imgMiniMainMenu.Height Then
            iTop = rectScreen.Margin.Top + rectScreen.Height - imgMiniMainMenu.Height
        End If
        imgMiniMainMenu.Margin = New Thickness(iLeft, iTop, 0, 0)

        ' Clearing the flag makes the starting-position page and the next start use the stored
        ' Left and Top instead of the default placement.
        My.Settings.isStartupPositionDefault = False
        My.Settings.Left = cnvMainMenu.Margin.Left + borderMainMenu.Margin.Left
        My.Settings.Top = cnvMainMenu.Margin.Top + borderMainMenu.Margin.Top
        My.Settings.Save()
    End Sub

    Private Sub lblSetDefaultPosition_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSetDefaultPosition.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        AnimationFadeIn(sender, 500, 0, 1)
        ' Uses the same default formula as the starting-position page. Only the flag is changed,
        ' so any earlier custom Left and Top stay in My.Settings but are ignored while the flag is
        ' True.
        imgMiniMainMenu.Margin = New Thickness(rectScreen.Margin.Left + 2, CInt((rectScreen.Height - imgMiniMainMenu.Height) * 1 / 3 + rectScreen.Margin.Top + 2), 0, 0)
        My.Settings.isStartupPositionDefault = True
        My.Settings.Save()
    End Sub

    Private Sub lblSettingsFavourites_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsFavourites.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ResetSettingsWindow()
        lblSettingsFavourites.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite
        AnimationFadeIn(GridFavourites, 200, 0, 1)
    End Sub

    ''' <summary>
    ''' Stores the favourites count and the Tag of each of the twenty favourite images, indexed 1 to
    ''' 20. A slot whose image is Nothing is skipped and keeps whatever value it already had in
    ''' My.Settings.
    ''' </summary>
    Private Sub lblSaveFavourites_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSaveFavourites.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        AnimationFadeIn(sender, 500, 0, 1)
        My.Settings.iFav = iFav
        If Not imgFav(1) Is Nothing Then
            My.Settings.Fav1 = (imgFav(1).Tag)
        End If
        If Not imgFav(2) Is Nothing Then
            My.Settings.Fav2 = (imgFav(2).Tag)
        End If
        If Not imgFav(3) Is Nothing Then
            My.Settings.Fav3 = (imgFav(3).Tag)
        End If
        If Not imgFav(4) Is Nothing Then
            My.Settings.Fav4 = (imgFav(4).Tag)
        End If
        If Not imgFav(5) Is Nothing Then
            My.Settings.Fav5 = (imgFav(5).Tag)
        End If
        If Not imgFav(6) Is Nothing Then
            My.Settings.Fav6 = (imgFav(6).Tag)
        End If
        If Not imgFav(7) Is Nothing Then
            My.Settings.Fav7 = (imgFav(7).Tag)
        End If
        If Not imgFav(8) Is Nothing Then
            My.Settings.Fav8 = (imgFav(8).Tag)
        End If
        If Not imgFav(9) Is Nothing Then
            My.Settings.Fav9 = (imgFav(9).Tag)
        End If
        If Not imgFav(10) Is Nothing Then
            My.Settings.Fav10 = (imgFav(10).Tag)
        End If
        If Not imgFav(11) Is Nothing Then
            My.Settings.Fav11 = (imgFav(11).Tag)
        End If
        If Not imgFav(12) Is Nothing Then
            My.Settings.Fav12 = (imgFav(12).Tag)
        End If
        If Not imgFav(13) Is Nothing Then
            My.Settings.Fav13 = (imgFav(13).Tag)
        End If
        If Not imgFav(14) Is Nothing Then
            My.Settings.Fav14 = (imgFav(14).Tag)
        End If
        If Not imgFav(15) Is Nothing Then
            My.Settings.Fav15 = (imgFav(15).Tag)
        End If
        If Not imgFav(16) Is Nothing Then
            My.Settings.Fav16 = (imgFav(16).Tag)
        End If
        If Not imgFav(17) Is Nothing Then
            My.Settings.Fav17 = (imgFav(17).Tag)
        End If
        If Not imgFav(18) Is Nothing Then
            My.Settings.Fav18 = (imgFav(18).Tag)
        End If
        If Not imgFav(19) Is Nothing Then
            My.Settings.Fav19 = (imgFav(19).Tag)
        End If
        If Not imgFav(20) Is Nothing Then
            My.Settings.Fav20 = (imgFav(20).Tag)
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Resets the favourites count to zero and blanks all twenty stored slots in one Save.
    ''' </summary>
    Private Sub lblSetDefaultFavourites_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSetDefaultFavourites.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        AnimationFadeIn(sender, 500, 0, 1)
        My.Settings.iFav = 0
        My.Settings.Fav1 = ""
        My.Settings.Fav2 = ""
        My.Settings.Fav3 = ""
        My.Settings.Fav4 = ""
        My.Settings.Fav5 = ""
        My.Settings.Fav6 = ""
        My.Settings.Fav7 = ""
        My.Settings.Fav8 = ""
        My.Settings.Fav9 = ""
        My.Settings.Fav10 = ""
        My.Settings.Fav11 = ""
        My.Settings.Fav12 = ""
        My.Settings.Fav13 = ""
        My.Settings.Fav14 = ""
        My.Settings.Fav15 = ""
        My.Settings.Fav16 = ""
        My.Settings.Fav17 = ""
        My.Settings.Fav18 = ""
        My.Settings.Fav19 = ""
        My.Settings.Fav20 = ""
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Writes both the setting and the live field so the short-gesture change applies immediately
    ''' as well as on the next start.
    ''' </summary>
    Private Sub chkShortGesture_Click(sender As Object, e As RoutedEventArgs) Handles chkShortGesture.Click
        If IgnoreErrors Then
            On Error Resume Next
        End If
        If chkShortGesture.IsChecked Then
            My.Settings.isShortGestureEnabled = True
            isShortGestureEnabled = True
        Else
            My.Settings.isShortGestureEnabled = False
            isShortGestureEnabled = False
        End If
        My.Settings.Save()
    End Sub

    Private Sub chkSideArrows_Click(sender As Object, e As RoutedEventArgs) Handles chkSideArrows.Click
        If IgnoreErrors Then
            On Error Resume Next
        End If
        If chkSideArrows.IsChecked Then
            My.Settings.isSideArrowsEnabled = True
            isSideArrowsEnabled = True
            ' The arrows are moved to the bottom corners before fading in: the right one sits at
            ' window width minus its image width, and the left one at x = 0. Each fade starts from
            ' the current opacity, so a quick toggle does not make it jump.
            borderSideArrowRight.Margin = New Thickness(Me.Width - imgSideArrowRight.Width, Me.Height - imgSideArrowRight.Height, 0, 0)
            AnimationFadeIn(borderSideArrowRight, 500, borderSideArrowRight.Opacity, 1)
            borderSideArrowLeft.Margin = New Thickness(0, Me.Height - imgSideArrowLeft.Height, 0, 0)
            AnimationFadeIn(borderSideArrowLeft, 500, borderSideArrowLeft.Opacity, 1)
        Else
            My.Settings.isSideArrowsEnabled = False
            isSideArrowsEnabled = False
            AnimationFadeOut(borderSideArrowRight, 500, borderSideArrowRight.Opacity, 0)
            AnimationFadeOut(borderSideArrowLeft, 500, borderSideArrowLeft.Opacity, 0)
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The short-gesture option only makes sense with gestures on, so its checkbox is enabled or
    ''' disabled to follow this one. Its own checked state and setting are left unchanged.
    ''' </summary>
    Private Sub chkGestures_Click(sender As Object, e As RoutedEventArgs) Handles chkGesture.Click
        If IgnoreErrors Then
            On Error Resume Next
        End If
        If chkGesture.IsChecked Then
            My.Settings.isGestureEnabled = True
            isGestureEnabled = True
            chkShortGesture.IsEnabled = True
        Else
            My.Settings.isGestureEnabled = False
            isGestureEnabled = False
            chkShortGesture.IsEnabled = False
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The checkboxes are loaded from the live fields rather than My.Settings, so they show the
    ''' state currently in effect.
    ''' </summary>
    Private Sub lblSettingsMenuSpeedAccess_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsSpeedAccess.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ResetSettingsWindow()
        lblSettingsSpeedAccess.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite
        chkGesture.IsChecked = isGestureEnabled
        chkShortGesture.IsChecked = isShortGestureEnabled
        chkSideArrows.IsChecked = isSideArrowsEnabled
        ' Follows the same rule as chkGestures_Click: the short-gesture box is unusable while
        ' gestures are off.
        If Not chkGesture.IsChecked Then
            chkShortGesture.IsEnabled = False
        End If
        AnimationFadeIn(GridSpeedAccess, 200, 0, 1)
    End Sub

    Private Sub chkCloseConfirmation_Click(sender As Object, e As RoutedEventArgs) Handles chkCloseConfirmation.Click
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ' IsChecked is a nullable Boolean, and .Value takes its True or False for the setting.
        My.Settings.isCLoseConfirmationEnabled = chkCloseConfirmation.IsChecked.Value

        My.Settings.Save()
    End Sub

    Private Sub lblSettingsCloseConfirmation_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsCloseConfirmation.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ResetSettingsWindow()
        lblSettingsCloseConfirmation.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite
        ' Close confirmation has no live field here, so the page reads the setting directly.
        chkCloseConfirmation.IsChecked = My.Settings.isCLoseConfirmationEnabled
        AnimationFadeIn(GridCloseConfirmation, 200, 0, 1)
    End Sub

    Private Sub lblSettingsMenuAutoStart_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblSettingsAutoStart.MouseLeftButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ResetSettingsWindow()
        lblSettingsAutoStart.Foreground = Brushes.DodgerBlue
        lblSettings.Foreground = Brushes.DodgerBlue
        lblSettings.Background = Brushes.GhostWhite
        Dim Reg As Microsoft.Win32.RegistryKey
        ' Reads the current user's Run entry read-only to tell which start mode is registered for
        ' this executable. If the key or value is missing and IgnoreErrors is True, the failing
        ' calls are skipped and MyValue stays Nothing.
        Reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Run", False)
        Dim MyValue As String = Reg.GetValue("Quateno Kalem")
        Reg.Close()
        ' The plain executable path means auto-start, which rules out preload, so that box is
        ' disabled and greyed. The path followed by " /PreLoad" means preload mode. Any other
        ' value, including none, matches no case and leaves both checkboxes as they were.
        Select Case MyValue
            Case System.AppDomain.CurrentDomain.BaseDirectory & System.AppDomain.CurrentDomain.FriendlyName
                chkAutoStart.IsChecked = True
                chkPreLoad.IsEnabled = False
                textChkPreLoad.Foreground = Brushes.LightGray
            Case System.AppDomain.CurrentDomain.BaseDirectory & System.AppDomain.CurrentDomain.FriendlyName & " /PreLoad"
                chkPreLoad.IsChecked = True
        End Select
        AnimationFadeIn(GridAutoStart, 200, 0, 1)
    End Sub

#End Region

End Class
