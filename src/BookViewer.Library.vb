' Manages an image overlay that the user can load, drag, resize, rotate and stamp onto a back
' canvas, plus curtain removal and a column of favourite icons in the main menu. ActivateLibrary
' loads a picture into cnvLibrary and timestamps it. PlaceLibraryImageToBack copies the live image
' into the 1-based imgLibBack and propImgLibBack arrays. ReselectLibrary brings a stamped copy
' back into cnvLibrary. RemoveCurtain and PlaceLibraryImageToBack share the FrameNo counter and
' log it into per-action frame arrays, clearing redo whenever iRedo is nonzero. Each drag gesture
' follows the same order: MouseDown captures the mouse and sets a flag, MouseMove applies the
' change, and MouseUp releases the mouse and commits it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class BookViewer
    Inherits Window

#Region " Global Variables "
    ''' <summary>
    ''' Loop counter shared by several methods, so its value after a loop is not meaningful to any
    ''' other method.
    ''' </summary>
    Private FirstIndex As Integer
    ''' <summary>
    ''' Counts every curtain removal and every stamped library item; when it reaches 1,
    ''' SelectUndoImageOfFav is called.
    ''' </summary>
    Private FrameNo As Long
    Private iRedo As Integer
    ''' <summary>
    ''' Highest used index of FrameNoOfCurtainRemoved and UndoStackOfRemovedCurtains; slot 0 of both
    ''' is never filled.
    ''' </summary>
    Private iRemovedCurtains As Integer
    ''' <summary>
    ''' Position of the Undo icon in imgFav, with 0 when it is absent; Fav_MouseRightButtonUp keeps
    ''' it in step when icons shift.
    ''' </summary>
    Private IndexOfFavUndo As Byte
    Private IndexOfFavRedo As Byte
    ''' <summary>
    ''' Number of favourite icons, which is also the highest used index in imgFav since icons start
    ''' at 1.
    ''' </summary>
    Private iFav As Byte
    Private LastBrowsedPath As String
    ''' <summary>
    ''' Highest used index in imgLibBack and propImgLibBack; 0 means the back canvas holds no
    ''' stamps.
    ''' </summary>
    Private iLibBack As Integer
    Private iAddedLibraryItems As Integer

    ''' <summary>
    ''' Ratio shown while a resize drag runs; LastScaleRatio is the committed ratio each new drag
    ''' starts from.
    ''' </summary>
    Private ActiveScaleRatio As Double
    Private LastScaleRatio As Double
    ''' <summary>
    ''' Unscaled sizes of the canvas and image; rectLibraryImage.Width is the divisor that turns a
    ''' horizontal drag into a ratio.
    ''' </summary>
    Private rectLibraryBorder As Rect
    Private rectLibraryImage As Rect
    Private transScaleOfLibrary As ScaleTransform
    Private DragControlOfScale As Boolean
    ''' <summary>
    ''' LastRotationAngle holds the handle's angle at mouse-down and is subtracted from the live
    ''' angle, so ActiveRotationAngle is relative to the grab point.
    ''' </summary>
    Private ActiveRotationAngle As Double
    Private LastRotationAngle As Double
    Private transRotateOfLibrary As RotateTransform
    Private DragControlOfRotation As Boolean
    Private DragControlOfLibrary As Boolean
#End Region

#Region " Curtain "
    ''' <summary>
    ''' Errors are only suppressed when IgnoreErrors is set; otherwise they propagate to the caller.
    ''' </summary>
    Private Sub RemoveCurtain()
        If IgnoreErrors = True Then On Error Resume Next

        '   Count fluctuations in canvas
        FrameNo += 1
        ' Any new action invalidates pending redo steps.
        If iRedo <> 0 Then ResetRedo()

        '   Select fav icon if it's first curtain removing
        If FrameNo = 1 Then SelectUndoImageOfFav()

        '   Save removed curtain numbers
        iRemovedCurtains += 1
        ' Both arrays grow by one slot and share the index, so undo can pair a frame number with
        ' the rectangle saved at that frame.
        ReDim Preserve FrameNoOfCurtainRemoved(iRemovedCurtains)
        FrameNoOfCurtainRemoved(iRemovedCurtains) = FrameNo

        '   Save current rect. and it's properties to variable for undo utility
        ReDim Preserve UndoStackOfRemovedCurtains(iRemovedCurtains)
        UndoStackOfRemovedCurtains(iRemovedCurtains) = rectTransparent.Rect

        '   Hide curtain
        cnvCurtain.Visibility = Visibility.Hidden
        ' The rectangle is zeroed only after its previous value has been pushed onto the undo
        ' stack.
        rectTransparent.Rect = New Rect(0, 0, 0, 0)
    End Sub
#End Region

#Region " Library Utility "
    Private Sub ActivateLibrary()
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
        ' A picture still on screen is stamped to the back canvas first, so opening a new one
        ' never discards it.
        If cnvLibrary.Visibility = Visibility.Visible Then PlaceLibraryImageToBack()

        ' Open file dialog
        Mouse.SetCursor(Cursors.Wait)
        Dim FilterString As String = "*.jpeg;*.jpg;*.png;*.gif;*.bmp;*.tif;"
        Dim viewOpenFileDialog As New Microsoft.Win32.OpenFileDialog With {
            .DefaultExt = ".png",
            .Filter = "Medya ve Uygulama|" & FilterString,
            .Multiselect = False,
            .Title = "Resim Seç"
        }
        '   remember last browsed path
        If LastBrowsedPath = Nothing Then
            ' The folder under the application base directory is used when nothing has been
            ' browsed yet or the last file lay outside it; otherwise InitialDirectory stays unset
            ' and the dialog picks its own start folder.
            viewOpenFileDialog.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & "Görseller"
        ElseIf Not LastBrowsedPath.Contains(AppDomain.CurrentDomain.BaseDirectory & "Görseller") Then
            viewOpenFileDialog.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & "Görseller"
        End If
        Mouse.SetCursor(Cursors.Arrow)

        If viewOpenFileDialog.ShowDialog() = True Then

            ' Load picture
            LastBrowsedPath = viewOpenFileDialog.FileName
            Dim selectedImagePath As String = viewOpenFileDialog.FileName
            ' The extension check compares the last 4 and last 5 characters, lower-cased, against
            ' FilterString, so "C:\a.PNG" matches ".png" and "C:\b.jpeg" matches ".jpeg"; a load
            ' failure jumps to the Catch.
            Try
                '   not a supported file
                If FilterString.Contains(selectedImagePath.Substring(selectedImagePath.Length - 4, 4).ToLowerInvariant) Or FilterString.Contains(selectedImagePath.Substring(selectedImagePath.Length - 5, 5).ToLowerInvariant) Then
                    Dim bi As System.Windows.Media.Imaging.BitmapImage
                    '' Set the information for this file
                    bi = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(selectedImagePath))
                    ' The longer side is fixed at 200 and the other keeps the aspect ratio:
                    ' 800x400 gives 200x100, while 300x600 gives 100x200.
                    If bi.Width >= bi.Height Then
                        imgLibrary.Width = 200
                        imgLibrary.Height = imgLibrary.Width * (bi.Height / bi.Width)
                    Else
                        imgLibrary.Height = 200
                        imgLibrary.Width = imgLibrary.Height * (bi.Width / bi.Height)
                    End If
                    '' Set the image's information
                    imgLibrary.Tag = Nothing
                    ' Assigning Nothing to a Double gives 0, and every new picture starts at ratio
                    ' 1.
                    ActiveScaleRatio = Nothing : LastScaleRatio = 1
                    transScaleOfLibrary = New ScaleTransform(LastScaleRatio, LastScaleRatio)
                    imgLibrary.RenderTransform = transScaleOfLibrary
                    '' Resize and add library canvas and it's children object
                    rectLibrary.Height = imgLibrary.Height * LastScaleRatio + 50
                    rectLibrary.Width = imgLibrary.Width * LastScaleRatio + 50
                    cnvLibrary.Height = imgLibrary.Height * LastScaleRatio + 100
                    cnvLibrary.Width = imgLibrary.Width * LastScaleRatio + 100
                    ' Puts the resize handle in the canvas's bottom-right corner.
                    imgResize.Margin = New Thickness(cnvLibrary.Width - imgResize.Width, cnvLibrary.Height - imgResize.Height, Nothing, Nothing)
                    imgLibrary.Source = bi
                    ' Centres the canvas in the window; converting to Integer rounds, so a
                    ' 1366-wide window and a 300-wide canvas give a left margin of 533.
                    Dim iX As Integer = (Me.Width - cnvLibrary.Width) / 2
                    Dim iY As Integer = (Me.Height - cnvLibrary.Height) / 2
                    cnvLibrary.Margin = New Thickness(iX, iY, Nothing, Nothing)
                    ''   Update rect. information for UI Inspection 
                    rectLibraryBorder.Width = cnvLibrary.Width : rectLibraryBorder.Height = cnvLibrary.Height
                    rectLibraryImage.Width = imgLibrary.Width : rectLibraryImage.Height = imgLibrary.Height
                    '' Animate canvas to show in the screen
                    AnimationFadeIn(cnvLibrary, 200, 0, 1)
                    '' Rotate library canvas
                    ActiveRotationAngle = Nothing : LastRotationAngle = ActiveRotationAngle
                    ' Angle 0 about the canvas origin, so a fresh picture is unrotated.
                    transRotateOfLibrary = New RotateTransform(Nothing, Nothing, Nothing) With {
                        .Angle = ActiveRotationAngle
                    }
                    cnvLibrary.RenderTransform = transRotateOfLibrary

                    ' PlaceLibraryImageToBack reads this time and ignores calls made within 500 ms
                    ' of it.
                    cnvLibrary.Tag = DateTime.Now
                End If
            Catch ex As Exception
                ' A failed load leaves the previous canvas state untouched and only shows the
                ' exception in DebugMode.
                If DebugMode Then MessageBox.Show(ex.ToString)
                Exit Sub
            End Try
        End If
    End Sub
    Private Sub PlaceLibraryImageToBack()
        If IgnoreErrors = True Then On Error Resume Next

        '' Exit sub if library and it's children only opened
        If DateTime.Now.Subtract(cnvLibrary.Tag).TotalMilliseconds < 500 Then Exit Sub

        ' The back canvas is resized to the window on every stamp.
        cnvLibraryBack.Width = Me.Width
        cnvLibraryBack.Height = Me.Height

        '' Animate canvas to hide from screen
        AnimationFadeOut(cnvLibrary, 300, 1, 0)

        '' Create library back canvas and it's children dimension, properties, animation
        If cnvLibraryBack.Visibility = Visibility.Collapsed Then
            '' Delete any removed children of canvas library
            cnvLibraryBack.Children.Clear()
            ' When the back canvas was collapsed, stamping restarts with an empty list, so the
            ' first new image gets index 1.
            ReDim imgLibBack(0)
            iLibBack = Nothing
            cnvLibraryBack.Visibility = Visibility.Visible
        Else
            '' Delete any removed children of canvas library
            If cnvLibraryBack.Children(cnvLibraryBack.Children.Count - 1).Visibility = Visibility.Collapsed Then
            Else
                ' Only trailing collapsed children are removed, stopping at the first visible one;
                ' each removal also shrinks iLibBack and the array. For example, [visible,
                ' collapsed, collapsed] loses two children and iLibBack drops by 2.
                For FirstIndex = cnvLibraryBack.Children.Count - 1 To 0 Step -1
                    If cnvLibraryBack.Children(FirstIndex).Visibility = Visibility.Collapsed Then
                        cnvLibraryBack.Children.Remove(cnvLibraryBack.Children(FirstIndex))
                        iLibBack -= 1
                        ReDim Preserve imgLibBack(iLibBack)
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        ' The stamp takes the next index, which stays parallel with propImgLibBack.
        iLibBack += 1
        ReDim Preserve imgLibBack(iLibBack)
        imgLibBack(iLibBack) = New Image With {
            .Source = imgLibrary.Source,
            .VerticalAlignment = Windows.VerticalAlignment.Top,
            .HorizontalAlignment = Windows.HorizontalAlignment.Left
        }
        ' HighQuality scaling keeps a shrunken copy readable.
        Media.RenderOptions.SetBitmapScalingMode(imgLibBack(iLibBack), Media.BitmapScalingMode.HighQuality)
        cnvLibraryBack.Children.Add(imgLibBack(iLibBack))
        Dim vcx, vcy As Double
        ' The stamp's position is the canvas margin plus the image's margin inside it, both in
        ' window coordinates.
        vcx = cnvLibrary.Margin.Left + imgLibrary.Margin.Left : vcy = cnvLibrary.Margin.Top + imgLibrary.Margin.Top
        imgLibBack(iLibBack).Margin = New Thickness(vcx, vcy, Nothing, Nothing)
        ' The committed ratio is baked into the stamp's size: 200x100 at ratio 1.5 becomes
        ' 300x150.
        imgLibBack(iLibBack).Width = imgLibrary.Width * LastScaleRatio
        imgLibBack(iLibBack).Height = imgLibrary.Height * LastScaleRatio
        imgLibBack(iLibBack).Stretch = Stretch.Uniform
        '' Rotate library image
        Dim transRotateOfLibraryBack As New RotateTransform(Nothing, imgLibBack(iLibBack).Width / 2, imgLibBack(iLibBack).Height / 2) With {
            .Angle = ActiveRotationAngle
        }
        ' The stamp turns about its own centre by ActiveRotationAngle, the angle left by the last
        ' rotation drag.
        imgLibBack(iLibBack).RenderTransform = transRotateOfLibraryBack

        ' Stores the ratio and angle at the same index, so ReselectLibrary can restore them.
        ReDim Preserve propImgLibBack(iLibBack)
        propImgLibBack(iLibBack) = New LibraryItemProp With {
            .Index = iLibBack,
            .LastScaleRatio = LastScaleRatio,
            .ActiveRotationAngle = ActiveRotationAngle
        }
        ' The Tag is Nothing for a picture loaded by ActivateLibrary; ReselectLibrary sets it to
        ' the index of the stamp it picked up, and that index is kept as RemovedImageIndex.
        If imgLibrary.Tag = Nothing Then
            '' undo library item
            propImgLibBack(iLibBack).RemovedImageIndex = Nothing
        Else
            '' reselect library item from library back
            propImgLibBack(iLibBack).RemovedImageIndex = CInt(imgLibrary.Tag)
        End If

        ' Same frame bookkeeping as RemoveCurtain, but logged into FrameNoOfLibraryItemAdded.
        FrameNo += 1
        If iRedo <> 0 Then ResetRedo()

        '   Select fav icon if it's first item removed, added or moved
        If FrameNo = 1 Then SelectUndoImageOfFav()

        iAddedLibraryItems += 1
        ReDim Preserve FrameNoOfLibraryItemAdded(iAddedLibraryItems)
        FrameNoOfLibraryItemAdded(iAddedLibraryItems) = FrameNo
    End Sub
    ''' <summary>
    ''' Picks up the topmost stamp under point p, which is given in back-canvas coordinates.
    ''' </summary>
    Private Sub ReselectLibrary(ByVal p As Point)
        If IgnoreErrors = True Then On Error Resume Next
        '' Find top hit of point of back canvas
        Dim result = VisualTreeHelper.HitTest(cnvLibraryBack, p)
        ' A click on empty space changes nothing.
        If result Is Nothing Then Exit Sub
        '' Place current canvas library's image
        If cnvLibrary.Visibility = Visibility.Visible Then PlaceLibraryImageToBack()
        '' Reset previous library item's transitions
        Dim BackImage As Image = result.VisualHit
        ' Trimmed or hidden stamps cannot be picked up again.
        If BackImage.Visibility = Visibility.Collapsed Then Exit Sub
        Dim iLastSelectedLibraryItemOfBack As Integer
        '' Select library image to show
        imgLibrary.Source = BackImage.Source
        '' Reset library image scale ratio and transition
        transScaleOfLibrary = New ScaleTransform(Nothing, Nothing)
        imgLibrary.RenderTransform = transScaleOfLibrary
        '' Reset library image rotation and transition
        transRotateOfLibrary = New RotateTransform(Nothing, Nothing, Nothing)
        imgLibrary.RenderTransform = transRotateOfLibrary
        '' Select library image size
        imgLibrary.Width = BackImage.Width
        imgLibrary.Height = BackImage.Height
        '' Select selected library image
        BackImage.Tag = "Marked"
        ' The hit image is marked through its Tag, and the scan finds which array index holds it,
        ' then clears the mark; if nothing carries the mark, the index stays 0.
        For FirstIndex = 1 To iLibBack
            If imgLibBack(FirstIndex).Tag = "Marked" Then
                BackImage.Tag = ""
                iLastSelectedLibraryItemOfBack = FirstIndex
                imgLibrary.Tag = iLastSelectedLibraryItemOfBack
                Exit For
            End If
        Next
        '' Select library image scale
        ActiveScaleRatio = propImgLibBack(iLastSelectedLibraryItemOfBack).LastScaleRatio
        ' ActiveScaleRatio keeps the stored ratio, while the next resize drag starts from 1
        ' because the size already contains the scale.
        LastScaleRatio = 1
        '' Resize and add library canvas and it's children object
        rectLibrary.Height = imgLibrary.Height + 50
        rectLibrary.Width = imgLibrary.Width + 50
        cnvLibrary.Height = imgLibrary.Height + 100
        cnvLibrary.Width = imgLibrary.Width + 100
        imgResize.Margin = New Thickness(cnvLibrary.Width - imgResize.Width, cnvLibrary.Height - imgResize.Height, Nothing, Nothing)
        ' The canvas is placed 50 left and above the stamp, matching the 50 added on each side by
        ' the sizing above.
        Dim iX As Integer = BackImage.Margin.Left - 50
        Dim iY As Integer = BackImage.Margin.Top - 50
        cnvLibrary.Margin = New Thickness(iX, iY, Nothing, Nothing)
        '' Update rect. information for UI Inspection 
        rectLibraryBorder.Width = cnvLibrary.Width : rectLibraryBorder.Height = cnvLibrary.Height
        rectLibraryImage.Width = imgLibrary.Width : rectLibraryImage.Height = imgLibrary.Height
        '' Select rotation 
        ActiveRotationAngle = propImgLibBack(iLastSelectedLibraryItemOfBack).ActiveRotationAngle
        LastRotationAngle = ActiveRotationAngle
        '' Rotate library canvas
        transRotateOfLibrary = New RotateTransform(Nothing, Nothing, Nothing) With {
            .Angle = LastRotationAngle
        }
        cnvLibrary.RenderTransform = transRotateOfLibrary
        '' Hide library, transforms and show them
        rectLibrary.Opacity = Nothing : imgResize.Opacity = Nothing : imgRotate.Opacity = Nothing
        '' Animate canvas to show in the screen
        AnimationFadeIn(cnvLibrary, 1, 0, 1)
        AnimationFadeOut(imgLibBack(iLastSelectedLibraryItemOfBack), 1, 1, 0)
        AnimationFadeIn(rectLibrary, 200, 0, 1)
        AnimationFadeIn(imgResize, 200, 0, 1)
        AnimationFadeIn(imgRotate, 200, 0, 1)
    End Sub
    ''' <summary>
    ''' Capturing the mouse keeps MouseMove arriving even when the pointer leaves the border during
    ''' a fast drag.
    ''' </summary>
    Private Sub rectLibrary_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles rectLibrary.MouseDown
        If IgnoreErrors = True Then On Error Resume Next

        DragControlOfLibrary = True
        Mouse.Capture(rectLibrary)
        Drag = e.GetPosition(Me)
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
    End Sub
    Private Sub rectLibrary_MouseMove(sender As Object, e As MouseEventArgs) Handles rectLibrary.MouseMove
        If IgnoreErrors Then On Error Resume Next
        If DragControlOfLibrary = True Then
            If e.LeftButton = MouseButtonState.Pressed Then
                Dim p As Point = e.GetPosition(Me)
                ' The margin moves by the change since the previous event, and Drag is then
                ' updated so the changes do not pile up: a move from (100,100) to (110,95) shifts
                ' the canvas by +10, -5.
                cnvLibrary.Margin = New Thickness(cnvLibrary.Margin.Left + p.X - Drag.X, cnvLibrary.Margin.Top + p.Y - Drag.Y, Nothing, Nothing)
                Drag = p
            Else
                ' A move with the left button released ends the drag, even if MouseUp was missed.
                DragControlOfLibrary = False
            End If
        End If
    End Sub
    Private Sub rectLibrary_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles rectLibrary.MouseUp
        If IgnoreErrors Then On Error Resume Next
        ' Releases the capture taken in MouseDown.
        Mouse.Capture(Nothing)
        DragControlOfLibrary = False
    End Sub
#End Region

#Region " Library Resizing "
    Private Sub imgResize_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles imgResize.MouseDown
        If IgnoreErrors Then On Error Resume Next
        ' The start point is in window coordinates, the same ones MouseMove uses.
        Mouse.Capture(imgResize)
        DragControlOfScale = True
        ' A release without a move commits the ratio the image already has.
        ActiveScaleRatio = LastScaleRatio
        '   Find start point of mouse
        Dim p As Point = e.GetPosition(Me)
        Drag.X = p.X : Drag.Y = p.Y
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
    End Sub
    Private Sub imgResize_MouseMove(sender As Object, e As MouseEventArgs) Handles imgResize.MouseMove
        If IgnoreErrors Then On Error Resume Next
        If DragControlOfScale = True Then
            If e.LeftButton = MouseButtonState.Pressed Then
                '   Move button with user mouse
                Dim p As Point = e.GetPosition(Me)
                Dim dX As Double = p.X - Drag.X
                Dim dY As Double = p.Y - Drag.Y
                '   Resize library image
                ActiveScaleRatio = (dX) / rectLibraryImage.Width
                ActiveScaleRatio += LastScaleRatio
                If ActiveScaleRatio < 0.1 Then ActiveScaleRatio = 0.1
                '   Resize library image
                transScaleOfLibrary = New ScaleTransform(ActiveScaleRatio, ActiveScaleRatio)
                imgLibrary.RenderTransform = transScaleOfLibrary
                '   Resize button
                Dim iX As Double = rectLibraryImage.Width * ActiveScaleRatio
                Dim iY As Double = rectLibraryImage.Height * ActiveScaleRatio
                cnvLibrary.Width = iX + 100 : cnvLibrary.Height = iY + 100
                rectLibrary.Width = iX + 50 : rectLibrary.Height = iY + 50
                imgResize.Margin = New Thickness(iX + 50, iY + 50, Nothing, Nothing)
            Else
                '   Disable if not pressed
                DragControlOfScale = False
            End If
        End If
    End Sub
    Private Sub imgResize_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgResize.MouseUp
        If IgnoreErrors Then On Error Resume Next
        Mouse.Capture(Nothing)
        DragControlOfScale = False
        ' Commits the ratio, so the next drag builds on it.
        LastScaleRatio = ActiveScaleRatio
    End Sub
#End Region

#Region " Library Rotation "
    Private Sub imgRotate_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles imgRotate.MouseDown
        If IgnoreErrors Then On Error Resume Next
        Mouse.Capture(imgRotate)
        DragControlOfRotation = True
        '   Find start point of mouse
        Drag.X = cnvLibrary.Margin.Left + cnvLibrary.Width / 2 : Drag.Y = cnvLibrary.Margin.Top + cnvLibrary.Height / 2
        Dim p As New Point
        p.X = cnvLibrary.Margin.Left + imgRotate.Margin.Left + imgRotate.Width / 2
        p.Y = cnvLibrary.Margin.Top + imgRotate.Margin.Top + imgRotate.Height / 2
        ' Atan gives -90 to 90 degrees; adding 180 when the point is left of centre and 360 when
        ' the result is negative maps it to 0 to 360. A handle 100 right of and 100 above the
        ' centre gives -45, which becomes 315.
        LastRotationAngle = Math.Atan((p.Y - Drag.Y) / (p.X - Drag.X)) / (Math.PI / 180)
        If p.X < Drag.X Then LastRotationAngle += 180
        If LastRotationAngle < 0 Then LastRotationAngle += 360
        ' A fresh transform with angle 0 about the canvas origin, which MouseMove fills in.
        transRotateOfLibrary = New RotateTransform(Nothing, Nothing, Nothing)
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()
    End Sub
    Private Sub imgRotate_MouseMove(sender As Object, e As MouseEventArgs) Handles imgRotate.MouseMove
        If IgnoreErrors Then On Error Resume Next
        If DragControlOfRotation = True Then
            If e.LeftButton = MouseButtonState.Pressed Then
                '   Find end point of mouse
                Dim p As Point = e.GetPosition(Me)
                '   Find angle
                ActiveRotationAngle = Math.Atan((p.Y - Drag.Y) / (p.X - Drag.X)) / (Math.PI / 180)
                If p.X < Drag.X Then ActiveRotationAngle += 180
                If ActiveRotationAngle < 0 Then ActiveRotationAngle += 360
                ' The angle is measured the same way as at mouse-down, minus the grab angle. A
                ' grab at 315 with the mouse now at 345 rotates the canvas by 30.
                ActiveRotationAngle -= LastRotationAngle
                transRotateOfLibrary.Angle = ActiveRotationAngle
                '   Rotate canvas
                cnvLibrary.RenderTransform = transRotateOfLibrary
            Else
                '   Disable if not pressed
                DragControlOfRotation = False
            End If
        End If
    End Sub
    Private Sub imgRotate_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgRotate.MouseUp
        If IgnoreErrors Then On Error Resume Next
        Mouse.Capture(Nothing)
        ' LastRotationAngle is not updated here; the next MouseDown recomputes it from the handle.
        DragControlOfRotation = False
    End Sub
#End Region

#Region " Fav Icon's "
    Private Sub SetFavIcon(ByVal img As Image, ByVal txtTag As String)
        If IgnoreErrors = True Then On Error Resume Next
        '   Exit sub if bookmark number > 12 object
        If iFav >= CInt(Me.Width * 12 / 1366) Or iFav >= 20 Then Exit Sub
        '   Exit sub if this item already exist or added
        For FirstIndex = iFav To 1 Step -1
            ' Tags identify commands, so the same command is never added twice.
            If imgFav(FirstIndex).Tag = txtTag Then Exit Sub
        Next
        '   Exit sub if this command not found
        If img Is Nothing Or txtTag = "" Then Exit Sub
        '   Add an image tab
        iFav += 1
        imgFav(iFav) = New Image With {
            .HorizontalAlignment = HorizontalAlignment.Left,
            .VerticalAlignment = VerticalAlignment.Top,
            .Width = 42, .Height = 42
        }
        AddHandler imgFav(iFav).MouseLeftButtonUp, AddressOf Fav_MouseLeftButtonUp
        AddHandler imgFav(iFav).MouseRightButtonUp, AddressOf Fav_MouseRightButtonUp
        gridMainMenu.Children.Add(imgFav(iFav))
        ' The first icon sits 42 below imgShape, and each later icon 42 below the one before, so
        ' the vertical offset encodes the index.
        If iFav = 1 Then
            imgFav(1).Margin = New Thickness(imgShape.Margin.Left, imgShape.Margin.Top + 42, Nothing, Nothing)
        Else
            imgFav(iFav).Margin = New Thickness(imgFav(iFav - 1).Margin.Left, imgFav(iFav - 1).Margin.Top + 42, Nothing, Nothing)
        End If
        '   Select icon and set tag
        imgFav(iFav).Source = img.Source
        ' Undo and Redo record their positions and take their icon from SelectFavImg instead of
        ' the supplied image.
        If txtTag = "Undo" Then
            IndexOfFavUndo = iFav
            imgFav(iFav).Source = SelectFavImg(txtTag).Source
        End If
        If txtTag = "Redo" Then
            IndexOfFavRedo = iFav
            imgFav(iFav).Source = SelectFavImg(txtTag).Source
        End If
        imgFav(iFav).Tag = txtTag
        '   Show bookmark item
        AnimationFadeIn(imgFav(iFav), 300, Nothing, 1)
        '   Adjust shape and move settings and close
        borderMainMenu.Height = borderMainMenu.Height + 42
        imgSettings.Margin = New Thickness(imgSettings.Margin.Left, imgSettings.Margin.Top + 42, Nothing, Nothing)
        imgClose.Margin = New Thickness(imgClose.Margin.Left, imgClose.Margin.Top + 42, Nothing, Nothing)
    End Sub
    Private Sub Fav_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        If IgnoreErrors = True Then On Error Resume Next
        '   Exit sub if context menu already shows
        If ShownSubMenu IsNot Nothing Then CollapseSubMenus()

        '   Remove bookmark item
        Dim index As Byte = (sender.margin.top - imgShape.Margin.Top) / 42
        ' A removed Undo or Redo is marked absent, and a stored position below the removed one
        ' shifts up by one to follow the moved icons.
        If sender.tag = "Undo" Then IndexOfFavUndo = Nothing
        If sender.tag = "Redo" Then IndexOfFavRedo = Nothing
        If IndexOfFavUndo > index Then IndexOfFavUndo -= 1
        If IndexOfFavRedo > index Then IndexOfFavRedo -= 1
        ' Icons below the removed one copy the source and tag of their successor, so the controls
        ' stay in place and only the last one is hidden.
        For FirstIndex = index To iFav - 1
            imgFav(FirstIndex).Source = imgFav(FirstIndex + 1).Source
            imgFav(FirstIndex).Tag = imgFav(FirstIndex + 1).Tag
            AnimationFadeIn(imgFav(FirstIndex), 300, Nothing, 1)
        Next
        imgFav(iFav).Visibility = Windows.Visibility.Hidden
        imgFav(iFav).Source = Nothing
        imgFav(iFav).Tag = Nothing
        iFav -= 1
        ' Reverses the growth made in SetFavIcon.
        borderMainMenu.Height = borderMainMenu.Height - 42
        imgSettings.Margin = New Thickness(imgSettings.Margin.Left, imgSettings.Margin.Top - 42, Nothing, Nothing)
        imgClose.Margin = New Thickness(imgClose.Margin.Left, imgClose.Margin.Top - 42, Nothing, Nothing)
    End Sub
#End Region
End Class
