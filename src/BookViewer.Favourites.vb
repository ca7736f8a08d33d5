' Makes the favourite toolbar buttons do what the pen, eraser and shape submenus do, and restores
' the saved favourites when the window loads. A click on a favourite reads the button's Tag and
' replays one or two clicks on a submenu handler at fixed points inside that submenu. Because of
' this, each favourite stays tied to whatever those handlers do at the given coordinates.
' LoadFavourites reads the saved slots Fav1 to Fav20 from My.Settings, up to the saved count iFav.
' It turns each stored value into an image with SelectFavImg and passes both to SetFavIcon. Both
' methods skip errors when IgnoreErrors is set.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Ink
Imports System.Windows

Partial Public Class BookViewer
    Inherits System.Windows.Window

    ''' <summary>
    ''' Handles a release on any favourite button, where the button's Tag names the action. Because
    ''' sender is Object, .tag is resolved late-bound at run time. Each case calls a submenu handler
    ''' with Nothing for sender and event args and a Point giving the spot inside that submenu the
    ''' user would otherwise click, so moving buttons in a submenu means changing the points here. A
    ''' Tag with no matching case does nothing beyond closing an open submenu.
    ''' </summary>
    Private Sub Fav_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' When IgnoreErrors is True, a failing step is skipped and the next line runs, so if the
        ' first of a pair of calls fails the second is still made; when False, errors are raised
        ' normally.
        If IgnoreErrors Then On Error Resume Next
        ' Any submenu already showing is collapsed before the favourite's action is replayed.
        If Not ShownSubMenu Is Nothing Then CollapseSubMenus()
        Select Case sender.tag
            ' Undo and Redo sit on the eraser submenu's top row at Y=30, at X=45 and X=84.
            Case "Undo"
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 45, .Y = 30})
            Case "Redo"
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 84, .Y = 30})
                '///// PEN\\\\\
            Case "MarkerRed"
                ' Pen favourites take two calls in a fixed order: first the tool on the row at
                ' Y=20 (X=40 marker, 85 stylograph, 130 highlighter), then a colour cell. For
                ' MarkerRed that is (40,20) followed by (35,50).
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 50})
            Case "StylographRed"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 50})
            Case "HighlighterRed"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 50})
            ' The colour cells step across X=35, 65, 105 and 135: on row Y=50 they are red, blue,
            ' green and orange or yellow; on row Y=85 they are black, white, colourful and the
            ' no-pen cell.
            Case "MarkerBlue"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 65, .Y = 50})
            Case "StylographBlue"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 65, .Y = 50})
            Case "HighlighterBlue"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 65, .Y = 50})
            Case "MarkerGreen"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 50})
            Case "StylographGreen"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 50})
            Case "HighlighterGreen"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 50})
            Case "MarkerOrange"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 50})
            Case "StylographOrange"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 50})
            ' HighlighterYellow uses the same colour cell (135,50) as the two orange favourites;
            ' only the tool picked first differs.
            Case "HighlighterYellow"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 50})
            Case "MarkerBlack"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 85})
            Case "StylographBlack"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 85})
            Case "HighlighterBlack"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 85})
            Case "MarkerWhite"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 65, .Y = 85})
            Case "StylographWhite"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 65, .Y = 85})
            Case "HighlighterWhite"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 65, .Y = 85})
            Case "MarkerColorFul"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 85})
            Case "StylographColorFul"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 85})
            Case "HighlighterColorFul"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 20})
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 85})
            ' All three NoPen tags make a single call to the same cell (135,85), with no tool-row
            ' call first, so the three cases act identically here.
            Case "MarkerNoPen"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 85})
            Case "StylographNoPen"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 85})
            Case "HighlighterNoPen"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 85})
            ' Sizes lie on the row Y=120, with X growing from 22 for Size1 to 135 for Size6. Each
            ' makes one call, so no tool or colour is picked along with it.
            Case "Size1"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 22, .Y = 120})
            Case "Size2"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 120})
            Case "Size3"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 57, .Y = 120})
            Case "Size4"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 82, .Y = 120})
            Case "Size5"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 105, .Y = 120})
            Case "Size6"
                SubMenuPen_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 135, .Y = 120})
                '///// ERASER AND RECTANGLE\\\\\
            Case "Curtain"
                ' Curtain shares the eraser submenu's top row with Undo and Redo, at X=130;
                ' Eraser1 to Eraser4 lie on the row Y=65.
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 130, .Y = 30})
            Case "Eraser1"
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 35, .Y = 65})
            Case "Eraser2"
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 60, .Y = 65})
            Case "Eraser3"
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 93, .Y = 65})
            Case "Eraser4"
                SubMenuEraser_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 129, .Y = 65})
                '///// SHAPE\\\\\
            Case "Line"
                ' The shape submenu has three rows. At Y=30 are line, dash line and arrow, and at
                ' Y=60 are rectangle, ellipse and triangle, both rows at X=40, 80 and 125. At Y=95
                ' are book, library and background.
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 30})
            Case "DashLine"
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 80, .Y = 30})
            Case "Arrow"
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 125, .Y = 30})
            Case "Rectangle"
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 40, .Y = 60})
            Case "Ellipse"
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 80, .Y = 60})
            Case "Triangle"
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 125, .Y = 60})
            Case "Book"
                SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 42, .Y = 95})
            Case "Library"
                ' The points for Library and Background shift with isBookAllowed: 55 and 110 when
                ' it is False, 85 and 125 when it is True, while Book is sent to X=42 in both
                ' cases.
                If Not isBookAllowed Then
                    SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 55, .Y = 95})
                Else
                    SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 85, .Y = 95})
                End If
            Case "Background"
                If Not isBookAllowed Then
                    SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 110, .Y = 95})
                Else
                    SubMenuShape_MouseLeftButtonUp(Nothing, Nothing, New Point With {.X = 125, .Y = 95})
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds the favourite icons from the settings slots in slot order. Each slot's stored value
    ''' goes through SelectFavImg to get the image, and the same value is passed with it to
    ''' SetFavIcon.
    ''' </summary>
    Private Sub LoadFavourites()
        ' With IgnoreErrors set, a slot whose load fails is skipped and the remaining slots are
        ' still tried.
        If IgnoreErrors Then On Error Resume Next
        ' Loads favourite slots 1 to N in order, where N is the saved count in iFav. For example,
        ' a count of 3 sets icons from Fav1, Fav2 and Fav3 and leaves the others untouched. Zero
        ' loads nothing.
        If iFav > 0 Then
            ' Assigning Nothing to a Byte stores 0, so iFav starts again from 0 and SetFavIcon
            ' counts each icon it adds.
            Dim F As Byte = iFav : iFav = Nothing
            ' The tests use the local F, because iFav was cleared just above and no longer holds
            ' the saved count.
            If F >= 1 Then SetFavIcon(SelectFavImg(My.Settings.Fav1), My.Settings.Fav1)
            If F >= 2 Then SetFavIcon(SelectFavImg(My.Settings.Fav2), My.Settings.Fav2)
            If F >= 3 Then SetFavIcon(SelectFavImg(My.Settings.Fav3), My.Settings.Fav3)
            If F >= 4 Then SetFavIcon(SelectFavImg(My.Settings.Fav4), My.Settings.Fav4)
            If F >= 5 Then SetFavIcon(SelectFavImg(My.Settings.Fav5), My.Settings.Fav5)
            If F >= 6 Then SetFavIcon(SelectFavImg(My.Settings.Fav6), My.Settings.Fav6)
            If F >= 7 Then SetFavIcon(SelectFavImg(My.Settings.Fav7), My.Settings.Fav7)
            If F >= 8 Then SetFavIcon(SelectFavImg(My.Settings.Fav8), My.Settings.Fav8)
            If F >= 9 Then SetFavIcon(SelectFavImg(My.Settings.Fav9), My.Settings.Fav9)
            If F >= 10 Then SetFavIcon(SelectFavImg(My.Settings.Fav10), My.Settings.Fav10)
            If F >= 11 Then SetFavIcon(SelectFavImg(My.Settings.Fav11), My.Settings.Fav11)
            If F >= 12 Then SetFavIcon(SelectFavImg(My.Settings.Fav12), My.Settings.Fav12)
            If F >= 13 Then SetFavIcon(SelectFavImg(My.Settings.Fav13), My.Settings.Fav13)
            If F >= 14 Then SetFavIcon(SelectFavImg(My.Settings.Fav14), My.Settings.Fav14)
            If F >= 15 Then SetFavIcon(SelectFavImg(My.Settings.Fav15), My.Settings.Fav15)
            If F >= 16 Then SetFavIcon(SelectFavImg(My.Settings.Fav16), My.Settings.Fav16)
            If F >= 17 Then SetFavIcon(SelectFavImg(My.Settings.Fav17), My.Settings.Fav17)
            If F >= 18 Then SetFavIcon(SelectFavImg(My.Settings.Fav18), My.Settings.Fav18)
            If F >= 19 Then SetFavIcon(SelectFavImg(My.Settings.Fav19), My.Settings.Fav19)
            ' The last slot tests F = 20 rather than F >= 20. So a count of exactly 20 loads all
            ' twenty slots, while a count above 20 loads slots 1 to 19 only.
            If F = 20 Then SetFavIcon(SelectFavImg(My.Settings.Fav20), My.Settings.Fav20)
        End If
    End Sub
End Class
