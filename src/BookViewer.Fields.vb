' Holds the instance state of the BookViewer window. This includes dispatcher timers, ink and
' shape-drawing settings, gesture and menu flags, the loaded book's XmlDocument and folder path,
' and WithEvents references to images, keypad buttons and a canvas. Every member of the class
' reads and writes these fields directly, so they act as the window's shared state. Until
' assigned, they hold VB defaults: False, 0, Nothing, or the first enum value.
Imports System.Xml
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Net
Imports System.Xml.Serialization
Imports System.Timers

Partial Public Class BookViewer
    Inherits System.Windows.Window


    Private isBookPaneVisibleBeforeWebBrowser As Boolean
    ''' <summary>
    ''' A single WebClient instance is kept. WebClient rejects a new asynchronous request while one
    ''' is still in progress, so downloads through this field must not overlap.
    ''' </summary>
    Private webclient1 As System.Net.WebClient
    ''' <summary>
    ''' Both bounds start at 0 until assigned, so a range built from them covers only page 0 before
    ''' then.
    ''' </summary>
    Private PageNoMin As Integer
    Private PageNoMax As Integer


#Region "PenDrawing Globals"


    Private SecondIndex As Integer

    ''' <summary>
    ''' Each DispatcherTimer is Nothing until constructed, so it must be created before Start or
    ''' before its Tick is wired. Tick runs on the dispatcher thread that created the timer, so
    ''' handlers on the UI thread can touch controls directly.
    ''' </summary>
    Private tmrDebug As DispatcherTimer
    Private tmrOperationsAfterLoading As DispatcherTimer

    Private tmrVelocity As DispatcherTimer
    Private tmrAcceleration As DispatcherTimer

    Private tFirst As Double
    Private pOldPos As Point
    Private vX As Double
    Private vY As Double
    Private tStart As Double
    Private InkColor As Color
    ''' <summary>
    ''' These Byte fields accept only 0 to 255. With VB's default overflow checking, assigning 256
    ''' or -1 throws an OverflowException rather than wrapping around.
    ''' </summary>
    Private InkSize As Byte
    Private EraserSize As Byte
    Private ColorNo As Byte
    ''' <summary>
    ''' Enum fields start at the member whose value is 0 until set.
    ''' </summary>
    Private DrawState As DrawStateEnum
    Private PenStyle As PenStyleEnum
    Private DrawStateBeforeEraserMenu As DrawStateEnum
    Private ActiveTab As PenStyleEnum

    Private DragMainControl As Boolean

    Private DrawStateBeforeAction As DrawStateEnum
    Private isLeftSubMenu As Boolean
    Private isMinimized As Boolean
    ''' <summary>
    ''' Declared As Object, so any element can be stored here and member calls on it are late-bound,
    ''' resolved only at run time.
    ''' </summary>
    Private FadeOutObject As Object
    Private FadeInObject As Object

    Private iErase As Integer


    Private WaitForEraserMouseUp As Boolean


#End Region


#Region "Counter Globals"

    Private iAddedCurtains As Integer
    Private tmrCounter As DispatcherTimer
    Private tmrStopWatch As DispatcherTimer
    Private tmrClock As DispatcherTimer
#End Region



    Private FolderPathOfBook As String
    Private xmlBook As XmlDocument

#Region "Library Globals"

    Private tmrMPVideo As DispatcherTimer
    Private tmrMPSound As DispatcherTimer
#End Region

#Region "LibraryBack Globals"

#End Region


#Region "LibraryAddition"
    Private iCollapsedLibraries As Integer

    ''' <summary>
    ''' This is the one plain field declared Public, so code outside the class can read and change
    ''' it.
    ''' </summary>
    Public isManipulatedGesture As Boolean
#End Region


#Region "GestureRecognitionGlobals"


    Private pTouch2End As Point
    Private isGestureNewlyClosed As Boolean
    Private isGestureVisible As Boolean

    Private tmrShortGesture As DispatcherTimer

    Private isGestureEnabled As Boolean
    Private isShortGestureEnabled As Boolean

    Private SelectedGesture As GestureEnum

#End Region

#Region "BackroundAddition"
    Private pTouch2Start As Point
    Private iCollapsedBackgrounds As Integer

    Private iAddedBackgroundPapers As Integer
#End Region

#Region "PostItAddition"
    ''' <summary>
    ''' A Date starts at Date.MinValue. A time difference measured against it before the first
    ''' assignment is therefore very large.
    ''' </summary>
    Private tLastClick As Date
    Private tmrReShowSideArrowLeft As DispatcherTimer
    Private tmrReShowSideArrowRight As DispatcherTimer
    Private tmrSideArrows As DispatcherTimer
    Private isSideArrowsEnabled As Boolean
#End Region

#Region "ShapeDrawingGlobals"

    Private ShapeSize As Double
    Private isDraw As Boolean
    Private isTrianglesSecondStep As Boolean
    ''' <summary>
    ''' The array is Nothing until created or ReDim'd, so indexing it earlier throws a
    ''' NullReferenceException.
    ''' </summary>
    Private TrianglePoints() As Point

    Private pStart As Point
    Private pStartOfMe As Point
    Private pts As StylusPointCollection
    Private st As Stroke
    Private st2 As Stroke
    ''' <summary>
    ''' Like TrianglePoints, this Stroke array is Nothing until allocated.
    ''' </summary>
    Private strokeDash() As Stroke

#End Region

#Region "BrowserInteractions"
    Private isBrowserVisible As Boolean
    Private winBrowser As EbaBrowserWindow
#End Region

#Region "BookControlPad"
    Private ScaleRatioOfInk As Double
    Private LastSbDownTime As DateTime

  Private isBookControlPad As Boolean

    Private tutIsMinimized As Boolean

    Private RotateTransformOfLoading As RotateTransform
#End Region

#Region "BookEditor"
  Private PathOfXmlBookForEditor As String
  Private FileNameOfBook As String
    Private isRestarting As Boolean
    Private tmrEditor As DispatcherTimer
    Private isPostItEditingEnabled As Boolean
#End Region


    ''' <summary>
    ''' With WithEvents, assigning a new control detaches any Handles-clause handlers from the old
    ''' instance and attaches them to the new one. Setting the field to Nothing leaves the handlers
    ''' unattached.
    ''' </summary>
    Friend WithEvents imgGradient As System.Windows.Controls.Image
    Friend WithEvents imgNumber0 As System.Windows.Controls.Image
    Friend WithEvents imgNumber1 As System.Windows.Controls.Image
    Friend WithEvents imgNumber2 As System.Windows.Controls.Image
    Friend WithEvents imgNumber3 As System.Windows.Controls.Image
    Friend WithEvents imgNumber4 As System.Windows.Controls.Image
    Friend WithEvents imgNumber5 As System.Windows.Controls.Image
    Friend WithEvents imgNumber6 As System.Windows.Controls.Image
    Friend WithEvents imgNumber7 As System.Windows.Controls.Image
    Friend WithEvents imgNumber8 As System.Windows.Controls.Image
    Friend WithEvents imgNumber9 As System.Windows.Controls.Image
    Friend WithEvents imgSeperator As System.Windows.Controls.Image
    Friend WithEvents imgSeperator2 As System.Windows.Controls.Image
    Friend WithEvents imgBlankPage As System.Windows.Controls.Image
    Friend WithEvents imgGestureEraser As System.Windows.Controls.Image
    Friend WithEvents imgGestureMarkerGreen As System.Windows.Controls.Image
    Friend WithEvents imgGestureStylographGreen As System.Windows.Controls.Image
    Friend WithEvents imgGestureHighlighterGreen As System.Windows.Controls.Image
    Friend WithEvents rectScreen2 As System.Windows.Shapes.Rectangle
    Friend WithEvents imgsettingsGestureEllipse As System.Windows.Controls.Image
    Friend WithEvents imgsettingsGestureHand2Finger As System.Windows.Controls.Image
    Friend WithEvents gridMessage As System.Windows.Controls.Grid
    Friend WithEvents borderMessage As System.Windows.Controls.Border

    Friend WithEvents imgQuatenoPen As Image

    ''' <summary>
    ''' Each keypad button is a separate WithEvents field, so each needs its own Handles clause or a
    ''' handler listing several buttons.
    ''' </summary>
    Friend WithEvents btn7 As Button
    Friend WithEvents btnOKOfKeyPad As Button
    Friend WithEvents btn0 As Button
    Friend WithEvents btn3 As Button
    Friend WithEvents btn2 As Button
    Friend WithEvents btn6 As Button
    Friend WithEvents btn5 As Button
    Friend WithEvents btn9 As Button
    Friend WithEvents btn8 As Button
    Friend WithEvents btn1 As Button
    Friend WithEvents btn4 As Button
    Friend WithEvents btnBackSpace As Button
    Friend WithEvents imgCloseKeyPad As Image

    Friend WithEvents cnvLibraryFront As System.Windows.Controls.Canvas

#Region "Properties"
#End Region

End Class
