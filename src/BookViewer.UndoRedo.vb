Imports System.IO
Imports System.Windows
Imports System.Windows.Ink
Imports System.Windows.Input

Partial Public Class BookViewer
    Inherits System.Windows.Window

    'handles the change of sizes that belongs to eraser
    Private Sub ChangeEraserSize()
        ' When IgnoreErrors is set, a failing statement is skipped and the following ones still
        ' run, so a step here can be left half done without any error being raised.
        If IgnoreErrors Then On Error Resume Next

        ''when book preview is opened ,
        Dim BookScaleRatio As Double
        If Me.cnvBookPane.Visibility = Visibility.Visible Then
            ' With the book pane shown, every size is divided by ScaleRatioOfBook / 6, so a ratio
            ' of 6 leaves sizes unchanged. For example, a ratio of 12 gives 2, and size 0 becomes
            ' 31 x 51.5.
            BookScaleRatio = ScaleRatioOfBook / 6
        Else
            BookScaleRatio = 1
        End If

        ' Sizes are not in ascending order, since 0 lies between 2 and 3. Any value outside 0 to 4
        ' leaves the current eraser shape untouched. Every shape is rotated by 170 degrees.
        Select Case EraserSize
            Case 0 : inkCanvas.EraserShape = New RectangleStylusShape(62 / BookScaleRatio, 103 / BookScaleRatio, 170)
            Case 1 : inkCanvas.EraserShape = New RectangleStylusShape(20 / BookScaleRatio, 32 / BookScaleRatio, 170)
            Case 2 : inkCanvas.EraserShape = New RectangleStylusShape(50 / BookScaleRatio, 83 / BookScaleRatio, 170)
            Case 3 : inkCanvas.EraserShape = New RectangleStylusShape(100 / BookScaleRatio, 160 / BookScaleRatio, 170)
            Case 4 : inkCanvas.EraserShape = New RectangleStylusShape(180 / BookScaleRatio, 288 / BookScaleRatio, 170)
        End Select
    End Sub

    ''change the cursor to be showen while on drawing mode (pen)
    Private Sub ChangePenImage()
        If IgnoreErrors Then On Error Resume Next

        Select Case PenStyle
            Case PenStyleEnum.Marker
                'Sets markers tip to ellipse
                inkCanvas.DefaultDrawingAttributes.StylusTip = StylusTip.Ellipse
                inkCanvas.DefaultDrawingAttributes.IsHighlighter = False
                'Sets markers rotate angle of transformating(not rotating) such a way it becomes Pen like (Compeler takes sharp tip)
                inkCanvas.DefaultDrawingAttributes.StylusTipTransform = New System.Windows.Media.Matrix()
                ' Values 1 to 6 are fixed colours. Anything else, including the 7 set by the
                ' colour cartela, uses the colorful icon and cursor.
                Select Case ColorNo
                    Case 1 'red
                        imgPen.Source = imgPenRed.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerRed)) 'declares standart cursor
                        End If
                    Case 2 'bue
                        imgPen.Source = imgPenBlue.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerBlue)) 'declares standart cursor                       
                        End If
                    Case 3 'green
                        imgPen.Source = imgPenGreen.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerGreen)) 'declares standart cursor                       
                        End If
                    Case 4 'orange
                        imgPen.Source = imgPenOrange.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerOrange)) 'declares standart cursor                       
                        End If
                    Case 5 'black
                        imgPen.Source = imgPenBlack.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerBlack)) 'declares standart cursor                       
                        End If
                    Case 6 'white
                        imgPen.Source = imgPenWhite.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerWhite)) 'declares standart cursor                       
                        End If
                    Case Else 'colorful
                        imgPen.Source = imgPenColorful.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorMarkerColorful)) 'declares standart cursor                       
                        End If
                End Select
            Case PenStyleEnum.Stylograph
                'Sets markers tip to ellipse
                inkCanvas.DefaultDrawingAttributes.StylusTip = StylusTip.Ellipse
                inkCanvas.DefaultDrawingAttributes.IsHighlighter = False
                'Sets markers rotate angle of transformating(not rotating) such a way it becomes Pen like (Compeler takes sharp tip)
                Dim matrix As New System.Windows.Media.Matrix()
                ' The rotation tilts the ellipse tip, so stroke width depends on drawing
                ' direction.
                matrix.Rotate(45)
                inkCanvas.DefaultDrawingAttributes.StylusTipTransform = matrix
                Select Case ColorNo
                    Case 1 'red
                        imgPen.Source = imgStylographRed.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographRed)) 'declares standart cursor
                        End If
                    Case 2 'bue
                        imgPen.Source = imgStylographBlue.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographBlue)) 'declares standart cursor                       
                        End If
                    Case 3 'green
                        imgPen.Source = imgStylographGreen.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographGreen)) 'declares standart cursor                       
                        End If
                    Case 4 'orange
                        imgPen.Source = imgStylographOrange.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographOrange)) 'declares standart cursor                       
                        End If
                    Case 5 'black
                        imgPen.Source = imgStylographBlack.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographBlack)) 'declares standart cursor                       
                        End If
                    Case 6 'white
                        imgPen.Source = imgStylographWhite.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographWhite)) 'declares standart cursor                       
                        End If
                    Case Else 'colorful
                        imgPen.Source = imgStylographColorful.Source
                        'sets marker cursor to fit standart form
                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorStylographColorful)) 'declares standart cursor                       
                        End If
                End Select
            Case PenStyleEnum.Highlighter
                ' IsHighlighter makes WPF draw these strokes translucent, so the ink underneath
                ' stays readable.
                inkCanvas.DefaultDrawingAttributes.StylusTip = StylusTip.Rectangle
                inkCanvas.DefaultDrawingAttributes.IsHighlighter = True
                inkCanvas.DefaultDrawingAttributes.StylusTipTransform = New System.Windows.Media.Matrix()
                Select Case ColorNo
                    Case 1 'red
                        imgPen.Source = imgHighlighterRed.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterRed))           'declares standart cursor  
                        End If
                    Case 2 'bue
                        imgPen.Source = imgHighlighterBlue.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterBlue))           'declares standart cursor 
                        End If
                    Case 3 'green
                        imgPen.Source = imgHighlighterGreen.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterGreen))           'declares standart cursor 
                        End If
                    Case 4 'yellow
                        imgPen.Source = imgHighlighterOrange.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterYellow))           'declares standart cursor 
                        End If
                    Case 5 'black
                        imgPen.Source = imgHighlighterBlack.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterBlack))           'declares standart cursor 
                        End If
                    Case 6 'white
                        imgPen.Source = imgHighlighterWhite.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterWhite))          'declares standart cursor  
                        End If
                    Case Else 'colorful
                        imgPen.Source = imgHighlighterColorful.Source

                        If FirstStylusDeviceID = -2 Then
                            Me.inkCanvas.Cursor = New Cursor(New MemoryStream(My.Resources.CursorHighlighterColorful))     'declares standart cursor  
                        End If
                End Select
        End Select

    End Sub

    ''Sets Tick onj which Draw type which is currently bein used
    Private Sub ChangeTickOfMode()
        If IgnoreErrors Then On Error Resume Next

        ' Every state other than Pen and Eraser, including Curtain, shows the shape tick.
        Select Case DrawState
            'pen mode
            Case DrawStateEnum.Pen
                imgTickOfPen.Visibility = Visibility.Visible
                AnimationFadeIn(imgTickOfPen, 200, 0, 1)
                imgTickOfEraser.Visibility = Visibility.Collapsed
                imgTickOfShape.Visibility = Visibility.Collapsed
            'erase mode
            Case DrawStateEnum.Eraser
                imgTickOfPen.Visibility = Visibility.Collapsed
                imgTickOfEraser.Visibility = Visibility.Visible
                AnimationFadeIn(imgTickOfEraser, 200, 0, 1)
                imgTickOfShape.Visibility = Visibility.Collapsed
            'shape mode
            Case Else
                imgTickOfPen.Visibility = Visibility.Collapsed
                imgTickOfEraser.Visibility = Visibility.Collapsed
                imgTickOfShape.Visibility = Visibility.Visible

                AnimationFadeIn(imgTickOfShape, 200, 0, 1)
        End Select
    End Sub

    ''show color selector that will allow to select a color other than what is defined for pen.
    Private Sub ShowColorSelector()
        If IgnoreErrors Then On Error Resume Next

        ''opens grid color selector
        ShownSubMenu = GridColorSelector
        ' The selector is placed next to whichever side the edit menu is on.
        If isLeftSubMenu = False Then
            'when menu is on Right
            GridColorSelector.Margin = New Thickness(223, 19, 0, 0)
        Else
            'when menu is on Left
            GridColorSelector.Margin = New Thickness(15, 19, 0, 0)
        End If

        AnimationFadeIn(GridColorSelector, 200, 0, 1)
    End Sub

    ''sets color for currently selected pen style
    Private Sub SelectColorFromCartela(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte)
        If IgnoreErrors Then On Error Resume Next

        ' Alpha is always 255, so custom colours are fully opaque.
        InkColor = System.Windows.Media.Color.FromArgb(255, Red, Green, Blue)
        ''activates color and pen style
        PenStyle = ActiveTab
        ' ColorNo 7 makes ChangePenImage choose the colorful images.
        ColorNo = 7
        inkCanvas.DefaultDrawingAttributes.Color = InkColor

        ''refresh pen cursor
        ActivatePen()

        ''when color screen is not yet closed, close it.
        If Not ShownSubMenu Is Nothing Then
            CollapseSubMenus()
        End If
    End Sub

    '' Handles Undo Request incase of Action/Red/Undo
    Private Sub UndoIt()
        If IgnoreErrors Then On Error Resume Next

        ''operation will not work when there is no register
        If FrameNo = 0 Then Exit Sub

        If Me.cnvLibrary.Visibility = Visibility.Visible Then              'puts library image to back
            PlaceLibraryImageToBack()
        End If

        ''at least a avaible action is detected
        Dim UndoProp As New isUndoneProp
        ''increases redo value and stacks provided action for Redo purposes
        iRedo += 1
        ' iRedo has just been incremented, so this grows Redo by exactly one slot. Redo.Length - 1
        ' therefore always equals iRedo, and RedoIt relies on that.
        ReDim Preserve Redo(iRedo)
        Redo(iRedo) = New isUndoneProp

        ''Undo background process if there is any change about that object.
        If FrameNo = FrameNoOfBackgroundPaperAdded(iAddedBackgroundPapers) Then
            Redo(iRedo).BackgroundPaperAdded = True
            ''there is a background on undo stack of last time
            For FirstIndex = cnvBackgroundPaper.Children.Count - 1 To 0 Step -1
                If cnvBackgroundPaper.Children(FirstIndex).Visibility = Visibility.Visible Then
                    cnvBackgroundPaper.Children(FirstIndex).Visibility = Visibility.Collapsed
                    Exit For
                End If
            Next
            iAddedBackgroundPapers -= 1

            UndoProp.BackgroundPaperAdded = True
        End If

        ''Undo backgrounds collapse if it is
        If FrameNo = FrameNoOfBackgroundCollapsed(iCollapsedBackgrounds) Then
            Redo(iRedo).BackgroundCollapsed = True
            ''collapsed background
            cnvBackgroundPaper.Visibility = Visibility.Visible
            iCollapsedBackgrounds -= 1

            UndoProp.BackgroundCollapsed = True
        End If

        ''Undo library process if there is any change about that object.
        If FrameNo = FrameNoOfLibraryItemAdded(iAddedLibraryItems) Then
            'there is a background on undo stack of last time
            Redo(iRedo).LibraryItemAdded = True
            ' Library images are indexed from 1. Undo hides the highest visible one and brings
            ' back any image it had replaced.
            For FirstIndex = iLibBack To 1 Step -1
                If imgLibBack(FirstIndex).Visibility = Visibility.Visible Then
                    imgLibBack(FirstIndex).Visibility = Visibility.Collapsed

                    ''if it has deleted an image, show back the one that deleted
                    If propImgLibBack(FirstIndex).RemovedImageIndex <> 0 Then
                        AnimationFadeIn(imgLibBack(propImgLibBack(FirstIndex).RemovedImageIndex), 200, 0, 1)
                    End If

                    Exit For
                End If
            Next

            iAddedLibraryItems -= 1
            UndoProp.LibraryItemAdded = True
        End If

        ''Undo backgrounds collapse if it is
        If FrameNo = FrameNoOfLibraryCollapsed(iCollapsedLibraries) Then
            Redo(iRedo).LibraryCollapsed = True
            ''collapsed background
            cnvLibraryBack.Visibility = Visibility.Visible
            iCollapsedLibraries -= 1

            UndoProp.LibraryCollapsed = True
        End If

        ''Undo Added Curtain if there is
        If FrameNo = FrameNoOfCurtainAdded(iAddedCurtains) Then
            Redo(iRedo).CurtainAdded = True

            ' The rectangle is pushed onto the curtain redo stack so that RedoIt can put the
            ' curtain back in the same place.
            ReDim Preserve RedoStackOfAddedCurtains(RedoStackOfAddedCurtains.Length)
            RedoStackOfAddedCurtains(RedoStackOfAddedCurtains.Length - 1) = rectTransparent.Rect

            cnvCurtain.Visibility = Visibility.Collapsed
            rectTransparent.Rect = New Rect(0, 0, 0, 0)

            iAddedCurtains -= 1
            UndoProp.CurtainAdded = True
        End If

        ''Undo removed Curtain if there is
        If FrameNo = FrameNoOfCurtainRemoved(iRemovedCurtains) Then

            Redo(iRedo).CurtainRemoved = True

            ReDim Preserve RedoStackOfRemovedCurtains(RedoStackOfRemovedCurtains.Length)
            ' UndoStackOfRemovedCurtains is not shrunk, only its counter goes down. A later redo
            ' and undo reuse the same entry.
            RedoStackOfRemovedCurtains(RedoStackOfRemovedCurtains.Length - 1) = UndoStackOfRemovedCurtains(iRemovedCurtains)

            cnvCurtain.Visibility = Visibility.Visible
            rectTransparent.Rect = UndoStackOfRemovedCurtains(iRemovedCurtains)

            iRemovedCurtains -= 1
            UndoProp.CurtainRemoved = True
        End If

        ''Undo erases if there is
        If FrameNo = FrameNoOfErase(iErase) Then

            Redo(iRedo).StrokeCollection = True

            ReDim Preserve RedoStrokeCollectionStack(RedoStrokeCollectionStack.Length)
            ' The current strokes are cloned before being replaced, so that redo can restore the
            ' canvas as it was after the erase.
            RedoStrokeCollectionStack(RedoStrokeCollectionStack.Length - 1) = inkCanvas.Strokes.Clone

            inkCanvas.Strokes.Clear()
            ' The canvas is rebuilt from the snapshot saved for this erase. The snapshot stays in
            ' UndoStrokeCollectionStack, and RedoIt only moves iErase back up.
            For FirstIndex = 0 To UndoStrokeCollectionStack(iErase).Count - 1
                inkCanvas.Strokes.Add(UndoStrokeCollectionStack(iErase)(FirstIndex))
            Next


            iErase -= 1
            UndoProp.StrokeCollection = True
        End If

        ''There is something drawed ,removed an item or added some library item
        If inkCanvas.Strokes.Count > 0 And UndoProp.CurtainAdded = False And UndoProp.CurtainRemoved = False And UndoProp.LibraryItemAdded = False And UndoProp.StrokeCollection = False And UndoProp.BackgroundPaperAdded = False And UndoProp.BackgroundCollapsed = False And UndoProp.LibraryCollapsed = False Then

            Redo(Redo.Length - 1).Stroke = True

            ReDim Preserve RedoStrokeStack(RedoStrokeStack.Length)
            RedoStrokeStack(RedoStrokeStack.Length - 1) = inkCanvas.Strokes(inkCanvas.Strokes.Count - 1)
            inkCanvas.Strokes.Remove(inkCanvas.Strokes(inkCanvas.Strokes.Count - 1))
        End If

        ''Treatment is happened , so FrameNo decreases
        FrameNo -= 1

        ' Undo always leaves at least one redo, so the redo button is shown active.
        SelectRedoImageOfFav()

        If isLeftSubMenu = False Then      'edit mode is on right
            imgGrayedRedoRight.Visibility = Visibility.Collapsed
        Else                               'edit mode is on left
            imgGrayedRedoLeft.Visibility = Visibility.Collapsed
        End If

        SelectUndoImageOfFav()

        ''When FrameNo decreases to 0 there is no more undo processes possible.
        If FrameNo = 0 Then
            If isLeftSubMenu = False Then      'edit mode is on right
                imgGrayedUndoRight.Visibility = Visibility.Visible
            Else                               'edit mode is on left
                imgGrayedUndoLeft.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    '' Handles Redo Request incase of Action/Red/redo
    Private Sub RedoIt()
        If IgnoreErrors Then On Error Resume Next

        ''operation will not work when there is no register
        If iRedo = 0 Then Exit Sub

        If Me.cnvLibrary.Visibility = Visibility.Visible Then              'puts library image to back
            PlaceLibraryImageToBack()
        End If

        ''Redo backgrounds collapse if it is
        If Redo(Redo.Length - 1).BackgroundCollapsed Then
            ''collapsed background
            cnvBackgroundPaper.Visibility = Visibility.Collapsed
            iCollapsedBackgrounds += 1
        End If

        ''Redo background process if there is any change about that object.
        If Redo(Redo.Length - 1).BackgroundPaperAdded Then
            ''there is a background on Redo stack of last time
            For FirstIndex = 0 To cnvBackgroundPaper.Children.Count - 1
                If cnvBackgroundPaper.Children(FirstIndex).Visibility = Visibility.Collapsed Then
                    cnvBackgroundPaper.Children(FirstIndex).Visibility = Visibility.Visible
                    cnvBackgroundPaper.Visibility = Visibility.Visible
                    Exit For
                End If
            Next
            iAddedBackgroundPapers += 1
        End If

        ''Redo library process if there is any change about that object.
        If Redo(Redo.Length - 1).LibraryCollapsed Then
            ''collapsed background
            cnvLibraryBack.Visibility = Visibility.Collapsed
            iCollapsedLibraries += 1
        End If

        ''Redo library process if there is any change about that object.
        If Redo(Redo.Length - 1).LibraryItemAdded Then
            ''there is a background on Redo stack of last time
            For FirstIndex = iLibBack To 1 Step -1
                ' This shows the highest library image whose predecessor is visible, or image 1 if
                ' none is visible. It relies on visible images being contiguous from index 1.
                If FirstIndex = 1 Then
                    imgLibBack(FirstIndex).Visibility = Visibility.Visible
                    Exit For
                End If

                If imgLibBack(FirstIndex - 1).Visibility = Visibility.Visible Then
                    imgLibBack(FirstIndex).Visibility = Visibility.Visible

                    ''If it has deleted an imgage , hide deleted one
                    If propImgLibBack(FirstIndex).RemovedImageIndex <> 0 Then
                        imgLibBack(propImgLibBack(FirstIndex).RemovedImageIndex).Visibility = Visibility.Collapsed
                    End If
                    Exit For
                End If
            Next
            iAddedLibraryItems += 1
        End If

        If Redo(Redo.Length - 1).CurtainRemoved Then
            cnvCurtain.Visibility = Visibility.Collapsed
            rectTransparent.Rect = New Rect(0, 0, 0, 0)
            iRemovedCurtains += 1

            ' ReDim to Length - 2 drops the last element, popping the stack. For example, a length
            ' of 3 becomes an upper bound of 1, which leaves 2 elements.
            ReDim Preserve RedoStackOfRemovedCurtains(RedoStackOfRemovedCurtains.Length - 2)
        End If

        If Redo(Redo.Length - 1).CurtainAdded Then
            cnvCurtain.Visibility = Visibility.Visible
            rectTransparent.Rect = RedoStackOfAddedCurtains(RedoStackOfAddedCurtains.Length - 1)
            iAddedCurtains += 1

            ReDim Preserve RedoStackOfAddedCurtains(RedoStackOfAddedCurtains.Length - 2)
        End If

        If Redo(Redo.Length - 1).StrokeCollection Then
            inkCanvas.Strokes.Clear()
            ' The canvas is rebuilt from the stroke set saved when the erase was undone.
            For FirstIndex = 0 To RedoStrokeCollectionStack(RedoStrokeCollectionStack.Length - 1).Count - 1
                inkCanvas.Strokes.Add(RedoStrokeCollectionStack(RedoStrokeCollectionStack.Length - 1)(FirstIndex))
            Next
            iErase += 1
            ReDim Preserve RedoStrokeCollectionStack(RedoStrokeCollectionStack.Length - 2)
        End If

        If Redo(Redo.Length - 1).Stroke Then
            ' The stroke re-added here is the same object that UndoIt removed, so its attributes
            ' are unchanged.
            inkCanvas.Strokes.Add(RedoStrokeStack(RedoStrokeStack.Length - 1))
            ReDim Preserve RedoStrokeStack(RedoStrokeStack.Length - 2)
        End If

        ''redo was done
        iRedo -= 1
        ' This shrinks Redo back so that Redo.Length - 1 again equals iRedo.
        ReDim Preserve Redo(iRedo)

        ''frameNo increases as the picture return one back
        FrameNo += 1

        SelectUndoImageOfFav()

        If isLeftSubMenu = False Then      'edit mode is on right
            imgGrayedUndoRight.Visibility = Visibility.Collapsed
        Else                               'edit mode is on left
            imgGrayedUndoLeft.Visibility = Visibility.Collapsed
        End If

        SelectRedoImageOfFav()


        ''When redo is zero there is no more redo process that is possible
        If iRedo = 0 Then
            If isLeftSubMenu = False Then      'edit mode is on right
                imgGrayedRedoRight.Visibility = Visibility.Visible
            Else                               'edit mode is on left
                imgGrayedRedoLeft.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    '' Handles Redo reset request
    Private Sub ResetRedo()
        If IgnoreErrors Then On Error Resume Next

        ''redos are removed
        iRedo = 0
        ' Redo stacks grow by appending at Length, so slot 0 stays as an empty placeholder after a
        ' reset. Only the redo arrays for strokes and stroke sets are cleared here. The curtain
        ' redo stacks keep their entries.
        ReDim Redo(0)
        ReDim RedoStrokeStack(0)
        ReDim RedoStrokeCollectionStack(0)

        ''Redo button has animated in favorite and it is changed ,
        ''so it is required to be grayed , because there is no available Undo processes after reset Undo
        If IndexOfFavRedo > 0 Then
            imgFav(IndexOfFavRedo).Source = imgFavGrayedRedo.Source
        End If
    End Sub

    '' Handles Undo reset request
    Private Sub ResetUndo()
        If IgnoreErrors Then On Error Resume Next

        ' Only the erase history and FrameNo are cleared here. The curtain, background and library
        ' frame stacks keep their entries.
        ReDim UndoStrokeCollectionStack(0)
        ReDim FrameNoOfErase(0)

        FrameNo = 0
        iErase = 0
        ' Clearing this drops any erase that was waiting for mouse up before it could be recorded.
        WaitForEraserMouseUp = False

        ''Undo button has animated in favorite and it is changed ,
        ''so it is required to be grayed , because there is no available Undo processes after reset Undo
        If IndexOfFavUndo > 0 Then
            imgFav(IndexOfFavUndo).Source = imgFavGrayedUndo.Source
        End If
    End Sub

    ''select undo required image
    Private Sub SelectUndoImageOfFav()
        If IgnoreErrors Then On Error Resume Next

        If IndexOfFavUndo > 0 Then
            ' The favourite undo icon mirrors FrameNo. A value of 0 means the icon is greyed.
            If FrameNo = 0 Then 'no more undo process
                imgFav(IndexOfFavUndo).Source = imgFavGrayedUndo.Source
            Else
                imgFav(IndexOfFavUndo).Source = imgFavUndo.Source
            End If
        End If
    End Sub

    ''select redo required image
    Private Sub SelectRedoImageOfFav()
        If IgnoreErrors Then On Error Resume Next

        If IndexOfFavRedo > 0 Then

            ' The favourite redo icon mirrors iRedo in the same way.
            If iRedo = 0 Then 'no more redo process
                imgFav(IndexOfFavRedo).Source = imgFavGrayedRedo.Source
            Else
                imgFav(IndexOfFavRedo).Source = imgFavRedo.Source
            End If
        End If
    End Sub

    ''show curtain in required area
    Private Sub ShowCurtainSelection()
        If IgnoreErrors Then On Error Resume Next

        ''set curtain size to the screen
        cnvCurtain.Width = Me.Width
        cnvCurtain.Height = Me.Height

        ' Opening the selection while a curtain is already shown removes it instead of counting a
        ' new frame. Only a fresh curtain adds a frame.
        If cnvCurtain.Visibility = Visibility.Visible Then
            RemoveCurtain()
        Else
            ''Increase the framesNumber and clear the Redos since now there is a new action detected
            FrameNo += 1
            ' A new action makes the existing redo entries invalid, so they are dropped.
            If iRedo <> 0 Then
                ResetRedo()
            End If

            ' On the first action the undo icon turns from grey to active.
            If FrameNo = 1 Then   'there was no previous action this situation will be first action
                SelectUndoImageOfFav()
            End If
        End If
        DrawStateBeforeAction = DrawState : DrawState = DrawStateEnum.Curtain                'puts the App into Curtain mode
        ' An empty rectangle means nothing is uncovered until the user drags out an area.
        rectTransparent.Rect = New Rect(0, 0, 0, 0)                                          'makes transparent rect small to determine the area that will be controled
        ' While choosing the area, the curtain is a black preview that fades in only to 0.2
        ' opacity.
        pathCurtain.Fill = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 0))   'sets the filling color of curtain to BLACK
        AnimationFadeIn(cnvCurtain, 200, 0, 0.2)                                             'fades in the Curtain
        ' With editing mode set to None, drags define the curtain instead of leaving ink.
        inkCanvas.EditingMode = System.Windows.Controls.InkCanvasEditingMode.None            'Sets the eraser appropriately
        If Not ShownSubMenu Is Nothing Then
            CollapseSubMenus()
        End If
    End Sub

    ''place curtain
    Private Sub PlaceCurtain()
        If IgnoreErrors Then On Error Resume Next

        ' This releases the mouse capture taken while the area was being dragged.
        Mouse.Capture(Nothing)
        ' Once placed, the curtain turns white and becomes fully opaque.
        pathCurtain.Fill = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 255, 255, 255)) 'sets filling color of the curtain to WHITE
        AnimationFadeIn(cnvCurtain, 1, 0.2, 1)                                                          'fades in the curtain
        ' The editing mode that was active before the curtain is restored, so drawing or erasing
        ' resumes directly.
        Select Case DrawStateBeforeAction     'A switch-case to assing DrawState to original state that was before curtain
            Case DrawStateEnum.Pen
                inkCanvas.EditingMode = System.Windows.Controls.InkCanvasEditingMode.Ink
            Case DrawStateEnum.Eraser
                inkCanvas.EditingMode = System.Windows.Controls.InkCanvasEditingMode.EraseByPoint
            Case Else
                inkCanvas.EditingMode = System.Windows.Controls.InkCanvasEditingMode.None
        End Select

        DrawState = DrawStateBeforeAction 'changes DrawState to what it was before curtain selection
        ''stacks the undo prop
        iAddedCurtains += 1
        ' The frame recorded here is the one counted in ShowCurtainSelection, so undo matches it
        ' against FrameNo.
        ReDim Preserve FrameNoOfCurtainAdded(iAddedCurtains)
        FrameNoOfCurtainAdded(iAddedCurtains) = FrameNo

        ReDim Preserve UndoStackOfAddedCurtains(iAddedCurtains)
        ' The uncovered rectangle is stored under the same index as its frame number.
        UndoStackOfAddedCurtains(iAddedCurtains) = rectTransparent.Rect
    End Sub

End Class
