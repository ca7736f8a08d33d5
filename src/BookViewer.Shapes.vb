' Turns clicks on the shape, pen and eraser submenus into tool actions or favorite-icon choices,
' and draws straight lines, dashed lines, arrows, ellipses and rectangles as ink strokes on
' inkCanvas. Each click handler finds the row from Y and then the column from X inside its submenu
' grid. Left clicks on the shape menu start a tool, while right clicks pin an item to the
' favorites through SetFavIcon. The draw methods share the fields pts, st, strokeDash, FrameNo and
' iRedo, and each call first removes the stroke or dashes still held from its previous call.
' Repeated calls with a moving end point therefore leave only the latest shape on the canvas. Size
' comes from InkSize and ScaleRatioOfInk, and color and pen width come from InkColor and
' ShapeSize.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Ink
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports System.Windows.Markup
Imports Microsoft.Win32
Partial Public Class BookViewer
    Inherits System.Windows.Window

    ''' <summary>
    ''' Starts a shape or page tool from a left click on either shape submenu grid. When pFav is
    ''' given it replaces the mouse position. Point is a structure, so comparing it with Nothing
    ''' tests for (0,0), and a supplied point at the origin falls back to the mouse position.
    ''' </summary>
    Private Sub SubMenuShape_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs, Optional pFav As Point = Nothing) Handles GridSubMenuShapeRight.MouseLeftButtonUp, _
        GridSubMenuShapeLeft.MouseLeftButtonUp
        ' When IgnoreErrors is set, a runtime error later in the handler moves on to the next
        ' statement instead of propagating. The same guard opens every method here.
        If IgnoreErrors Then
            On Error Resume Next
        End If
        ' If the pen icon is tagged NoPen, the pen is activated and its icon faded in before any
        ' tool is chosen.
        If imgPen.Tag = DrawStateEnum.NoPen Then
            Call ActivatePen()
            Call AnimationFadeIn(imgPen, 1500, 0, 1)
        End If

        Dim p As Point
        If pFav = Nothing Then
            p = e.GetPosition(sender)
        Else
            p = pFav
        End If

        ' Each Select Case Is <= tests its bounds in order and the first match wins, so every case
        ' covers the range from the previous bound up to its own. For example, a click at (70,50)
        ' passes the Y <= 43 row and lands in the Y <= 79 row. Its X of 70 lies between 65 and
        ' 106, so Ellipse is activated. Y up to 12 and X up to 16 are margins that do nothing, and
        ' points past the last bound match no case.
        Select Case p.Y
            Case Is <= 12

            Case Is <= 43
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 65
                        Call ActivateShape(DrawStateEnum.Line)
                    Case Is <= 106
                        Call ActivateShape(DrawStateEnum.DashLine)
                    Case Is <= 153
                        Call ActivateShape(DrawStateEnum.Arrow)
                End Select
            Case Is <= 79
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 65
                        Call ActivateShape(DrawStateEnum.Rectangle)
                    Case Is <= 106
                        Call ActivateShape(DrawStateEnum.Ellipse)
                    Case Is <= 153
                        Call ActivateShape(DrawStateEnum.Triangle)
                End Select
            ' The third row changes layout with isBookAllowed. Without a book it has two wider
            ' cells split at X 84. With a book it has three cells split at 65 and 106, like the
            ' rows above.
            Case Is <= 117
                If isBookAllowed = False Then
                    Select Case p.X
                        Case Is <= 16

                        Case Is <= 84
                            Call ActivateLibrary()
                        Case Is <= 153
                            Call ActivateBackgroundPaper()
                    End Select
                Else
                    Select Case p.X
                        Case Is <= 16

                        Case Is <= 65
                            ' The book cell opens a selection window when UseOnlineBook is set and
                            ' otherwise activates the offline book directly.
                            If UseOnlineBook = True Then
                                Call ShowBookSelectionWindow()
                            Else
                                Call ActivateOfflineBook()
                            End If
                        Case Is <= 106
                            Call ActivateLibrary()
                        Case Is <= 153
                            Call ActivateBackgroundPaper()
                    End Select
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Pins a pen color or pen size to the favorites from a right click on either pen submenu grid.
    ''' The color cells depend on PenStyle, so the same cell pins a different icon for Marker,
    ''' Stylograph or Highlighter, and any other style pins nothing.
    ''' </summary>
    Private Sub SubMenuPen_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles GridSubMenuPenRight.MouseRightButtonUp, _
        GridSubMenuPenLeft.MouseRightButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        Dim p As Point = e.GetPosition(sender)
        Select Case p.Y
            Case Is <= 10

            ' The first row below the margin has four cells that take no action on right click.
            Case Is <= 32
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 65

                    Case Is <= 106

                    Case Is <= 152

                End Select
            Case Is <= 69
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 50
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerRed, "MarkerRed")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographRed, "StylographRed")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterRed, "HighlighterRed")
                        End Select
                    Case Is <= 84
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerBlue, "MarkerBlue")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographBlue, "StylographBlue")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterBlue, "HighlighterBlue")
                        End Select
                    Case Is <= 118
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerGreen, "MarkerGreen")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographGreen, "StylographGreen")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterGreen, "HighlighterGreen")
                        End Select
                    Case Is <= 152
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerOrange, "MarkerOrange")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographOrange, "StylographOrange")
                            ' In the highlighter style the fourth color cell pins yellow rather
                            ' than orange.
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterYellow, "HighlighterYellow")
                        End Select
                End Select
            Case Is <= 105
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 50
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerBlack, "MarkerBlack")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographBlack, "StylographBlack")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterBlack, "HighlighterBlack")
                        End Select
                    Case Is <= 84
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerWhite, "MarkerWhite")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographWhite, "StylographWhite")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterWhite, "HighlighterWhite")
                        End Select
                    Case Is <= 118
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerColorFul, "MarkerColorFul")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographColorful, "StylographColorFul")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterColorful, "HighlighterColorFul")
                        End Select
                    Case Is <= 152
                        Select Case PenStyle
                            Case PenStyleEnum.Marker
                                Call SetFavIcon(imgFavMarkerNoPen, "MarkerNoPen")
                            Case PenStyleEnum.Stylograph
                                Call SetFavIcon(imgFavStylographNoPen, "StylographNoPen")
                            Case PenStyleEnum.Highlighter
                                Call SetFavIcon(imgFavHighlighterNoPen, "HighlighterNoPen")
                        End Select
                End Select

            ' The size row is split into six narrower cells, running from Size1 at X 17 to 31 up
            ' to Size6 at X 122 to 151.
            Case Is <= 137
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 31
                        Call SetFavIcon(imgFavSize1, "Size1")
                    Case Is <= 50
                        Call SetFavIcon(imgFavSize2, "Size2")
                    Case Is <= 70
                        Call SetFavIcon(imgFavSize3, "Size3")
                    Case Is <= 94
                        Call SetFavIcon(imgFavSize4, "Size4")
                    Case Is <= 121
                        Call SetFavIcon(imgFavSize5, "Size5")
                    Case Is <= 151
                        Call SetFavIcon(imgFavSize6, "Size6")
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Pins an eraser-menu item to the favorites from a right click. The first row holds Undo, Redo
    ''' and Curtain, and the second holds four eraser sizes.
    ''' </summary>
    Private Sub SubMenuEraser_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles GridSubMenuEraserRight.MouseRightButtonUp, _
        GridSubMenuEraserLeft.MouseRightButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        Dim p As Point = e.GetPosition(sender)
        Select Case p.Y
            Case Is <= 12

            Case Is <= 48
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 65
                        Call SetFavIcon(imgFavUndo, "Undo")
                    Case Is <= 110
                        Call SetFavIcon(imgFavRedo, "Redo")
                    Case Is <= 153
                        Call SetFavIcon(imgFavCurtain, "Curtain")
                End Select
            Case Is <= 86
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 47
                        Call SetFavIcon(imgFavEraser1, "Eraser1")
                    Case Is <= 76
                        Call SetFavIcon(imgFavEraser2, "Eraser2")
                    Case Is <= 111
                        Call SetFavIcon(imgFavEraser3, "Eraser3")
                    Case Is <= 153
                        Call SetFavIcon(imgFavEraser4, "Eraser4")
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Right-click counterpart of SubMenuShape_MouseLeftButtonUp. It uses the same rows, columns
    ''' and isBookAllowed layout, but pins the matching favorite icon instead of starting the tool.
    ''' The book cell pins Book whatever UseOnlineBook is.
    ''' </summary>
    Private Sub SubMenuShape_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles GridSubMenuShapeRight.MouseRightButtonUp, _
        GridSubMenuShapeLeft.MouseRightButtonUp
        If IgnoreErrors Then
            On Error Resume Next
        End If
        If imgPen.Tag = DrawStateEnum.NoPen Then
            Call ActivatePen()
            Call AnimationFadeIn(imgPen, 1500, 0, 1)
        End If
        Dim p As Point = e.GetPosition(sender)
        Select Case p.Y
            Case Is <= 12

            Case Is <= 43
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 65
                        Call SetFavIcon(imgFavLine, "Line")
                    Case Is <= 106
                        Call SetFavIcon(imgFavDashLine, "DashLine")
                    Case Is <= 153
                        Call SetFavIcon(imgFavArrow, "Arrow")
                End Select
            Case Is <= 79
                Select Case p.X
                    Case Is <= 16

                    Case Is <= 65
                        Call SetFavIcon(imgFavRectangle, "Rectangle")
                    Case Is <= 106
                        Call SetFavIcon(imgFavEllipse, "Ellipse")
                    Case Is <= 153
                        Call SetFavIcon(imgFavTriangle, "Triangle")
                End Select
            Case Is <= 117
                If isBookAllowed = False Then
                    Select Case p.X
                        Case Is <= 16

                        Case Is <= 84
                            Call SetFavIcon(imgFavLibrary, "Library")
                        Case Is <= 153
                            Call SetFavIcon(imgFavBackground, "Background")
                    End Select
                Else
                    Select Case p.X
                        Case Is <= 16

                        Case Is <= 65
                            Call SetFavIcon(imgFavBook, "Book")
                        Case Is <= 106
                            Call SetFavIcon(imgFavLibrary, "Library")
                        Case Is <= 153
                            Call SetFavIcon(imgFavBackground, "Background")
                    End Select
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Draws an arrow as a single polyline stroke: start, tip, first barb, back to the tip, second
    ''' barb, back to the tip. This lets both barbs be traced from the tip within one stroke.
    ''' </summary>
    Private Sub DrawArrow(ArrowStart As Point, ArrowEnd As Point)
        If IgnoreErrors Then
            On Error Resume Next
        End If
        pts = New StylusPointCollection
        pts.Add(New StylusPoint(ArrowStart.X, ArrowStart.Y))
        pts.Add(New StylusPoint(ArrowEnd.X, ArrowEnd.Y))
        Dim iArrowMainLengthPen As Integer
        Dim iArrowDegreePen As Integer
        ' Barb length and barb angle grow with InkSize. The length is divided by ScaleRatioOfInk
        ' and rounded by the Integer assignment. For an InkSize outside 1 to 6 both stay 0, and
        ' the barbs collapse onto the tip.
        Select Case InkSize
            Case 1
                iArrowDegreePen = 25
                iArrowMainLengthPen = 14 / ScaleRatioOfInk
            Case 2
                iArrowDegreePen = 23
                iArrowMainLengthPen = 17 / ScaleRatioOfInk
            Case 3
                iArrowDegreePen = 24
                iArrowMainLengthPen = 20 / ScaleRatioOfInk
            Case 4
                iArrowDegreePen = 25
                iArrowMainLengthPen = 30 / ScaleRatioOfInk
            Case 5
                iArrowDegreePen = 30
                iArrowMainLengthPen = 40 / ScaleRatioOfInk
            Case 6
                iArrowDegreePen = 35
                iArrowMainLengthPen = 70 / ScaleRatioOfInk
        End Select

        ' Atan only returns -90 to 90 degrees and cannot tell a leftward shaft from a rightward
        ' one, so the barb offsets change sign with direction. For example, InkSize 3 at ratio 1
        ' with a shaft from (100,0) to (0,0) gives shaftAngle 0. The barbs then land at (18,-8)
        ' and (18,8), pointing back toward the start.
        If ArrowEnd.X < ArrowStart.X Then
            Dim shaftAngle As Integer
            ' shaftAngle is the slope angle in degrees, rounded to a whole degree by the Integer
            ' assignment. Screen Y grows downward, so a positive angle means the shaft drops as X
            ' increases.
            shaftAngle = Math.Atan((ArrowEnd.Y - ArrowStart.Y) / (ArrowEnd.X - ArrowStart.X)) / (Math.PI / 180)
            Dim X5 As Integer = ArrowEnd.X + iArrowMainLengthPen * Math.Cos((iArrowDegreePen - shaftAngle) * (Math.PI / 180))
            Dim Y5 As Integer = ArrowEnd.Y - iArrowMainLengthPen * Math.Sin((iArrowDegreePen - shaftAngle) * (Math.PI / 180))
            pts.Add(New StylusPoint(X5, Y5))
            pts.Add(New StylusPoint(ArrowEnd.X, ArrowEnd.Y))
            Dim X6 As Integer = ArrowEnd.X + iArrowMainLengthPen * Math.Cos((iArrowDegreePen + shaftAngle) * (Math.PI / 180))
            Dim Y6 As Integer = ArrowEnd.Y + iArrowMainLengthPen * Math.Sin((iArrowDegreePen + shaftAngle) * (Math.PI / 180))
            pts.Add(New StylusPoint(X6, Y6))
            pts.Add(New StylusPoint(ArrowEnd.X, ArrowEnd.Y))

        Else
            ' A vertical shaft with distinct Y values also lands here. The zero X difference gives
            ' an infinite slope, and Atan returns plus or minus 90 degrees.
            Dim shaftAngle As Integer
            shaftAngle = Math.Atan((ArrowEnd.Y - ArrowStart.Y) / (ArrowEnd.X - ArrowStart.X)) / (Math.PI / 180)
            ' For example, InkSize 3 at ratio 1 gives length 20 and angle 24. A shaft from (0,0)
            ' to (100,0) has shaftAngle 0, so the barbs land at (82,8) and (82,-8).
            Dim X5 As Integer = ArrowEnd.X - iArrowMainLengthPen * Math.Cos((iArrowDegreePen - shaftAngle) * (Math.PI / 180))
            Dim Y5 As Integer = ArrowEnd.Y + iArrowMainLengthPen * Math.Sin((iArrowDegreePen - shaftAngle) * (Math.PI / 180))
            pts.Add(New StylusPoint(X5, Y5))
            pts.Add(New StylusPoint(ArrowEnd.X, ArrowEnd.Y))
            Dim X6 As Integer = ArrowEnd.X - iArrowMainLengthPen * Math.Cos((iArrowDegreePen + shaftAngle) * (Math.PI / 180))
            Dim Y6 As Integer = ArrowEnd.Y - iArrowMainLengthPen * Math.Sin((iArrowDegreePen + shaftAngle) * (Math.PI / 180))
            pts.Add(New StylusPoint(X6, Y6))
            pts.Add(New StylusPoint(ArrowEnd.X, ArrowEnd.Y))
        End If
        ' While st still holds the stroke from the previous call, that stroke is removed and its
        ' frame uncounted. Redrawing during a drag therefore keeps one arrow and a single FrameNo
        ' step.
        If Not st Is Nothing Then
            inkCanvas.Strokes.Remove(st)
            FrameNo -= 1
        End If
        '_________ ثبت و رسم خط
        st = New Stroke(pts)
        st.DrawingAttributes.Color = InkColor
        st.DrawingAttributes.Width = ShapeSize
        st.DrawingAttributes.Height = ShapeSize
        st.DrawingAttributes.StylusTip = StylusTip.Ellipse
        ' Curve fitting stays off so the barbs keep sharp corners instead of being smoothed.
        st.DrawingAttributes.FitToCurve = False
        inkCanvas.Strokes.Add(st)
        FrameNo += 1
        ' Once the stroke is counted, a nonzero iRedo leads to ResetRedo. SelectUndoImageOfFav
        ' runs only when this stroke brings FrameNo to exactly 1.
        If iRedo <> 0 Then
            Call ResetRedo()
        End If
        If FrameNo = 1 Then
            Call SelectUndoImageOfFav()
        End If


    End Sub
    ''' <summary>
    ''' Draws a dashed line as separate two-point strokes, one per dash, kept in strokeDash so the
    ''' next call can remove them all.
    ''' </summary>
    Private Sub DrawDashLine(DashLineStart As Point, DashLineEnd As Point)
        If IgnoreErrors Then
            On Error Resume Next
        End If
        Dim iNoDashes As Integer = strokeDash.Length
        ' Every earlier dash is taken off the canvas and uncounted from FrameNo. ReDim
        ' strokeDash(0) then leaves one empty slot at index 0, so new dashes are stored from index
        ' 1 and the Nothing check skips that slot on the next pass.
        For FirstIndex = 1 To iNoDashes
            If Not strokeDash(FirstIndex - 1) Is Nothing Then
                inkCanvas.Strokes.Remove(strokeDash(FirstIndex - 1))
                FrameNo -= 1
            End If
        Next
        ReDim strokeDash(0)
        Dim r As Integer
        ' r is the length of one dash and of one gap, scaled by ScaleRatioOfInk and rounded to
        ' Integer.
        Select Case InkSize
            Case 1
                r = 5 / ScaleRatioOfInk
            Case 2
                r = 10 / ScaleRatioOfInk
            Case 3
                r = 15 / ScaleRatioOfInk
            Case 4
                r = 20 / ScaleRatioOfInk
            Case 5
                r = 25 / ScaleRatioOfInk
            Case 6
                r = 35 / ScaleRatioOfInk
        End Select
        Dim iAngle As Integer
        ' The Y difference is taken as start minus end, so iAngle is measured with Y pointing up.
        ' The Y offsets below are negated to map back to screen coordinates.
        iAngle = Math.Atan((DashLineStart.Y - DashLineEnd.Y) / (DashLineEnd.X - DashLineStart.X)) / (Math.PI / 180)
        Dim iLength As Integer = Math.Sqrt((DashLineEnd.X - DashLineStart.X) ^ 2 + (DashLineEnd.Y - DashLineStart.Y) ^ 2)
        If DashLineEnd.X >= DashLineStart.X Then
            SecondIndex = 0
            ' Each pass draws a dash from SecondIndex*r to (SecondIndex+1)*r along the line, then
            ' skips a gap of length r, giving about iLength/r/2 dashes. For example, InkSize 2 at
            ' ratio 1 gives r = 10. A line from (0,0) to (100,0) then yields five dashes, over X 0
            ' to 10, 20 to 30, 40 to 50, 60 to 70 and 80 to 90.
            For FirstIndex = 1 To iLength / r / 2
                Dim X1 As Integer = r * SecondIndex * Math.Cos(iAngle * (Math.PI / 180)) + DashLineStart.X
                Dim Y1 As Integer = -r * SecondIndex * Math.Sin(iAngle * (Math.PI / 180)) + DashLineStart.Y
                SecondIndex += 1
                Dim X2 As Integer = r * SecondIndex * Math.Cos(iAngle * (Math.PI / 180)) + DashLineStart.X
                Dim Y2 As Integer = -r * SecondIndex * Math.Sin(iAngle * (Math.PI / 180)) + DashLineStart.Y
                SecondIndex += 1
                'ثبت و رسم خط
                pts = New StylusPointCollection
                pts.Add(New StylusPoint(X1, Y1))
                pts.Add(New StylusPoint(X2, Y2))
                iNoDashes = strokeDash.Length
                ' The array grows by one slot per dash with ReDim Preserve, which keeps the
                ' earlier dash strokes available for later removal.
                ReDim Preserve strokeDash(iNoDashes)
                strokeDash(iNoDashes) = New Stroke(pts)
                strokeDash(iNoDashes).DrawingAttributes.Color = InkColor
                strokeDash(iNoDashes).DrawingAttributes.Width = ShapeSize
                strokeDash(iNoDashes).DrawingAttributes.Height = ShapeSize
                strokeDash(iNoDashes).DrawingAttributes.StylusTip = StylusTip.Ellipse
                inkCanvas.Strokes.Add((strokeDash(iNoDashes)))
                ' Unlike the single-stroke shapes, every dash raises FrameNo by one, so a dashed
                ' line counts as many frames.
                FrameNo += 1
                If iRedo <> 0 Then
                    Call ResetRedo()
                End If
                If FrameNo = 1 Then
                    Call SelectUndoImageOfFav()
                End If
            Next
        Else
            ' For a leftward line Atan gives the same angle as the mirrored rightward line. Both
            ' offsets therefore change sign so the dashes walk from the start toward the left.
            SecondIndex = 0
            For FirstIndex = 1 To iLength / r / 2
                Dim X1 As Integer = -r * SecondIndex * Math.Cos(iAngle * (Math.PI / 180)) + DashLineStart.X
                Dim Y1 As Integer = r * SecondIndex * Math.Sin(iAngle * (Math.PI / 180)) + DashLineStart.Y
                SecondIndex += 1
                Dim X2 As Integer = -r * SecondIndex * Math.Cos(iAngle * (Math.PI / 180)) + DashLineStart.X
                Dim Y2 As Integer = r * SecondIndex * Math.Sin(iAngle * (Math.PI / 180)) + DashLineStart.Y
                SecondIndex += 1
                'ثبت و رسم خط
                pts = New StylusPointCollection
                pts.Add(New StylusPoint(X1, Y1))
                pts.Add(New StylusPoint(X2, Y2))
                iNoDashes = strokeDash.Length
                ReDim Preserve strokeDash(iNoDashes)
                strokeDash(iNoDashes) = New Stroke(pts)
                strokeDash(iNoDashes).DrawingAttributes.Color = InkColor
                strokeDash(iNoDashes).DrawingAttributes.Width = ShapeSize
                strokeDash(iNoDashes).DrawingAttributes.Height = ShapeSize
                strokeDash(iNoDashes).DrawingAttributes.StylusTip = StylusTip.Ellipse
                inkCanvas.Strokes.Add((strokeDash(iNoDashes)))
                FrameNo += 1
                If iRedo <> 0 Then
                    Call ResetRedo()
                End If
                If FrameNo = 1 Then
                    Call SelectUndoImageOfFav()
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Draws an ellipse centred on EllipseStart, with horizontal and vertical radii equal to the X
    ''' and Y distances to ELlipseEnd. The ellipse is one smoothed stroke of 64 segments.
    ''' </summary>
    Private Sub DrawEllipse(EllipseStart As Point, ELlipseEnd As Point)
        If IgnoreErrors Then
            On Error Resume Next
        End If
        Dim X, Y, R_X, R_Y, PrevR_X, PrevR_Y, FirstX, FirstY, Offset, X1, Y1 As Double
        Dim SegmentStartX, SegmentStartY, X2, Y2, STEP_COUNT As Integer
        STEP_COUNT = 64
        ' The -1 applied to X and Y and the 0.99 Offset almost cancel. This places the centre at
        ' the start point minus 0.01, which the Integer coordinates round back to the start point.
        Offset = 0.99
        X = EllipseStart.X - 1
        Y = EllipseStart.Y - 1
        X1 = ELlipseEnd.X - EllipseStart.X
        Y1 = ELlipseEnd.Y - EllipseStart.Y

        pts = New StylusPointCollection
        ' Steps through 65 angles from 0 to 2π, using sin for X and cos for Y, so the first point
        ' is the top of the ellipse. For example, start (100,100) and end (150,130) give radii 50
        ' and 30, and the first point is (100,70). Each step after the first adds both ends of a
        ' segment, so every inner point appears twice.
        For FirstIndex = 0 To STEP_COUNT
            R_X = X1 * Math.Sin(FirstIndex / STEP_COUNT * 2 * Math.PI)
            R_Y = Y1 * Math.Cos(FirstIndex / STEP_COUNT * 2 * Math.PI)
            If FirstIndex > 0 Then
                SegmentStartX = X + PrevR_X + Offset
                SegmentStartY = Y + (-PrevR_Y) + Offset
                X2 = X + R_X + Offset
                Y2 = Y + (-R_Y) + Offset
                pts.Add(New StylusPoint(SegmentStartX, SegmentStartY))
                pts.Add(New StylusPoint(X2, Y2))
            Else
                FirstX = R_X
                FirstY = R_Y
            End If
            PrevR_X = R_X
            PrevR_Y = R_Y
        Next
        ' A closing segment joins the last computed point back to the first. The angle ends at 2π,
        ' so these two points already coincide, and the stroke has 130 points in all.
        SegmentStartX = X + R_X + Offset
        SegmentStartY = Y + (-R_Y) + Offset
        X2 = X + FirstX + Offset
        Y2 = Y + (-FirstY) + Offset
        pts.Add(New StylusPoint(SegmentStartX, SegmentStartY))
        pts.Add(New StylusPoint(X2, Y2))
        If Not st Is Nothing Then
            inkCanvas.Strokes.Remove(st)
            FrameNo -= 1
        End If
        st = New Stroke(pts)
        st.DrawingAttributes.Color = InkColor
        ' Curve fitting smooths the straight segments into a rounded outline.
        st.DrawingAttributes.FitToCurve = True
        st.DrawingAttributes.Width = ShapeSize
        st.DrawingAttributes.Height = ShapeSize
        st.DrawingAttributes.StylusTip = StylusTip.Ellipse
        inkCanvas.Strokes.Add(st)
        FrameNo += 1
        If iRedo <> 0 Then
            Call ResetRedo()
        End If
        If FrameNo = 1 Then
            Call SelectUndoImageOfFav()
        End If
    End Sub
    ''' <summary>
    ''' Draws one straight segment between the two points, replacing the stroke held in st in the
    ''' same way as the other single-stroke shapes.
    ''' </summary>
    Private Sub DrawLine(LineStart As Point, LineEnd As Point)
        If IgnoreErrors Then
            On Error Resume Next
        End If
        pts = New StylusPointCollection
        pts.Add(New StylusPoint(LineStart.X, LineStart.Y))
        pts.Add(New StylusPoint(LineEnd.X, LineEnd.Y))
        If Not st Is Nothing Then
            inkCanvas.Strokes.Remove(st)
            FrameNo -= 1
        End If
        st = New Stroke(pts)
        st.DrawingAttributes.Color = InkColor
        st.DrawingAttributes.Width = ShapeSize
        st.DrawingAttributes.Height = ShapeSize
        st.DrawingAttributes.StylusTip = StylusTip.Ellipse
        inkCanvas.Strokes.Add(st)
        FrameNo += 1
        If iRedo <> 0 Then
            Call ResetRedo()
        End If
        If FrameNo = 1 Then
            Call SelectUndoImageOfFav()
        End If

    End Sub
    ''' <summary>
    ''' Draws an axis-aligned rectangle from two opposite corners as a closed five-point stroke,
    ''' with the last point repeating the first. Either corner may come first.
    ''' </summary>
    Private Sub DrawRectangle(RectangleStart As Point, RectangleEnd As Point)
        If IgnoreErrors Then
            On Error Resume Next
        End If
        pts = New StylusPointCollection
        pts.Add(New StylusPoint(RectangleStart.X, RectangleStart.Y))
        pts.Add(New StylusPoint(RectangleEnd.X, RectangleStart.Y))
        pts.Add(New StylusPoint(RectangleEnd.X, RectangleEnd.Y))
        pts.Add(New StylusPoint(RectangleStart.X, RectangleEnd.Y))
        pts.Add(New StylusPoint(RectangleStart.X, RectangleStart.Y))
        If Not st Is Nothing Then
            inkCanvas.Strokes.Remove(st)
            FrameNo -= 1
        End If
        st = New Stroke(pts)
        st.DrawingAttributes.Color = InkColor
        st.DrawingAttributes.Width = ShapeSize
        st.DrawingAttributes.Height = ShapeSize
        ' The Rectangle tip, unlike the Ellipse tip used by the other shapes, gives square pen
        ' ends at the corners.
        st.DrawingAttributes.StylusTip = StylusTip.Rectangle
        inkCanvas.Strokes.Add(st)
        FrameNo += 1
        If iRedo <> 0 Then
            Call ResetRedo()
        End If
        If FrameNo = 1 Then
            Call SelectUndoImageOfFav()
        End If
    End Sub

End Class
