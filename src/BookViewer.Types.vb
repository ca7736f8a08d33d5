' Declares private nested types for the BookViewer window. There are four Byte-backed enums for
' gesture directions, pen styles, drawing modes and undo/redo entry kinds, and two property-only
' classes that hold flags and per-item values. Because the types are nested and Private, only code
' inside BookViewer can use them.
Imports System.Windows.Ink
Imports Microsoft.Win32


Partial Public Class BookViewer
    Inherits System.Windows.Window


    Private Enum GestureEnum As Byte
        Abcent = 0
        Left
        Right
        Up
        Down
    End Enum

    Private Enum PenStyleEnum As Byte
        Marker = 0
        Stylograph
        Highlighter
    End Enum

    Private Enum DrawStateEnum As Byte
        Pen = 0
        Eraser
        ''' <summary>
        ''' The explicit &amp;H3 leaves value 2 unused, so the members after it count on from 3:
        ''' DashLine is 4 and Curtain is 10.
        ''' </summary>
        Line = &H3
        DashLine
        Arrow
        Rectangle
        Ellipse
        Triangle
        NoPen
        Curtain
    End Enum

    Private Enum RedoEnum As Byte
        Stroke = 0
        StrokeCollection
        CurtainAdded
        CurtainRemoved
        CurtainRemovedAndAddedNew
        CLS
        LibraryItemAdded
        LibraryCollapsed
    End Enum

    Private Class isUndoneProp
        Public Property Stroke As Boolean
        Public Property StrokeCollection As Boolean

        Public Property CurtainAdded As Boolean
        Public Property CurtainRemoved As Boolean

        Public Property LibraryItemAdded As Boolean

        Public Property LibraryCollapsed As Boolean

        Public Property BackgroundPaperAdded As Boolean

        Public Property BackgroundCollapsed As Boolean

    End Class

    Private Class LibraryItemProp
        Public Property Index As Integer
        Public Property LastScaleRatio As Double
        Public Property ActiveRotationAngle As Double
        Public Property RemovedImageIndex As Integer
    End Class

End Class
