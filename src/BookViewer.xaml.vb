Imports System.Xml
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Net

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BookViewer
    Inherits System.Windows.Window


    ''' <summary>
    ''' False until assigned, like every Boolean field here.
    ''' </summary>
    Private isBookPaneVisibleBeforeWebBrowser As Boolean
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to its events; handlers must be
    ''' attached with AddHandler. WebClient is IDisposable.
    ''' </summary>
    Private webclient1 As System.Net.WebClient
    ''' <summary>
    ''' 0 until assigned, as is PageNoMax, so any range check against the pair is meaningless before
    ''' both are set.
    ''' </summary>
    Private PageNoMin As Integer
    Private PageNoMax As Integer


#Region "PenDrawing Globals"


    Private SecondIndex As Integer

    ''' <summary>
    ''' Every DispatcherTimer field is Nothing until created, and calling Start on Nothing throws
    ''' NullReferenceException. Their Tick handlers run on this window's dispatcher thread, so they
    ''' can touch the controls below directly.
    ''' </summary>
    Private tmrDebug As DispatcherTimer
    Private tmrOperationsAfterLoading As DispatcherTimer

    Private tmrVelocity As DispatcherTimer
    Private tmrAcceleration As DispatcherTimer

    ''' <summary>
    ''' Doubles start at 0, so dividing by vX, vY or an elapsed time before it is assigned gives
    ''' Infinity or NaN rather than an exception.
    ''' </summary>
    Private tFirst As Double
    Private pOldPos As Point
    Private vX As Double
    Private vY As Double
    Private tStart As Double
    Private InkColor As Color
    ''' <summary>
    ''' Byte holds 0 to 255. With the default integer overflow checks, incrementing past 255 or
    ''' decrementing below 0 throws OverflowException. The same applies to EraserSize and ColorNo.
    ''' </summary>
    Private InkSize As Byte
    Private EraserSize As Byte
    Private ColorNo As Byte
    ''' <summary>
    ''' An enum field starts at the member whose value is 0, whether or not that member is meant as
    ''' a starting state.
    ''' </summary>
    Private DrawState As DrawStateEnum
    Private PenStyle As PenStyleEnum
    Private DrawStateBeforeEraserMenu As DrawStateEnum
    Private ActiveTab As PenStyleEnum

    Private DragMainControl As Boolean

    Private DrawStateBeforeAction As DrawStateEnum
    Private isLeftSubMenu As Boolean
    Private isMinimized As Boolean
    Private FadeOutObject As Object
    Private FadeInObject As Object

    Private iErase As Integer


    Private WaitForEraserMouseUp As Boolean


#End Region


#Region "Counter Globals"

    ''' <summary>
    ''' Integer counter; 0 until incremented.
    ''' </summary>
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
    ''' Public, so code outside this class can set it at any time.
    ''' </summary>
    Public isManipulatedGesture As Boolean
#End Region


#Region "GestureRecognitionGlobals"


    ''' <summary>
    ''' Point is a structure, so this and pTouch2Start hold copies taken at the moment of
    ''' assignment.
    ''' </summary>
    Private pTouch2End As Point
    Private isGestureNewlyClosed As Boolean
    Private isGestureVisible As Boolean

    Private tmrShortGesture As DispatcherTimer

    Private isGestureEnabled As Boolean
    Private isShortGestureEnabled As Boolean

    ''' <summary>
    ''' Starts at the GestureEnum member whose value is 0.
    ''' </summary>
    Private SelectedGesture As GestureEnum

#End Region

#Region "BackroundAddition"
    Private pTouch2Start As Point
    Private iCollapsedBackgrounds As Integer

    Private iAddedBackgroundPapers As Integer
#End Region

#Region "PostItAddition"
    ''' <summary>
    ''' A Date starts at Date.MinValue (midnight, 1 January of year 1). An interval measured from it
    ''' before the first assignment is therefore very large.
    ''' </summary>
    Private tLastClick As Date
    Private tmrReShowSideArrowLeft As DispatcherTimer
    Private tmrReShowSideArrowRight As DispatcherTimer
    Private tmrSideArrows As DispatcherTimer
    Private isSideArrowsEnabled As Boolean
#End Region

#Region "ShapeDrawingGlobals"

    ''' <summary>
    ''' 0 until assigned.
    ''' </summary>
    Private ShapeSize As Double
    Private isDraw As Boolean
    Private isTrianglesSecondStep As Boolean
    ''' <summary>
    ''' Point is a structure, so the array holds copies of the points. It is Nothing until ReDim.
    ''' </summary>
    Private TrianglePoints() As Point

    Private pStart As Point
    Private pStartOfMe As Point
    ''' <summary>
    ''' A Stroke cannot be built from an empty StylusPointCollection; its constructor throws
    ''' ArgumentException. This collection needs at least one point before st or st2 is created from
    ''' it.
    ''' </summary>
    Private pts As StylusPointCollection
    Private st As Stroke
    Private st2 As Stroke
    ''' <summary>
    ''' Nothing until ReDim. The elements are Stroke references, and each is Nothing until assigned.
    ''' </summary>
    Private strokeDash() As Stroke

#End Region

#Region "BrowserInteractions"
    Private isBrowserVisible As Boolean
    Private winBrowser As EbaBrowserWindow
#End Region

#Region "BookControlPad"
    Private ScaleRatioOfInk As Double
    ''' <summary>
    ''' A DateTime starts at DateTime.MinValue. The first time difference taken against it, before
    ''' any assignment, is therefore very large.
    ''' </summary>
    Private LastSbDownTime As DateTime

  Private isBookControlPad As Boolean

    Private tutIsMinimized As Boolean

    ''' <summary>
    ''' Nothing until created. RotateTransform.Angle is in degrees.
    ''' </summary>
    Private RotateTransformOfLoading As RotateTransform
#End Region

#Region "BookEditor"
  ''' <summary>
  ''' Nothing until assigned, as are FileNameOfBook and FolderPathOfBook. Path.Combine throws
  ''' ArgumentNullException if any of these is still Nothing.
  ''' </summary>
  Private PathOfXmlBookForEditor As String
  Private FileNameOfBook As String
    Private isRestarting As Boolean
    Private tmrEditor As DispatcherTimer
    Private isPostItEditingEnabled As Boolean
#End Region

    ''' <summary>
    ''' A WithEvents field of this window's own type. Handles MainWindow clauses fire only for the
    ''' instance assigned here, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents MainWindow As BookViewer

    ''' <summary>
    ''' For every WithEvents control field below, reassigning the field moves its Handles-bound
    ''' handlers to the new object and detaches them from the old one. A control stored in a
    ''' non-WithEvents variable gets no such handlers.
    ''' </summary>
    Friend WithEvents borderImages As System.Windows.Controls.Border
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
    Friend WithEvents imgEditPostIt As System.Windows.Controls.Image
    Friend WithEvents imgPostItBlue As System.Windows.Controls.Image
    Friend WithEvents imgPostItGreen As System.Windows.Controls.Image
    Friend WithEvents imgPostItYellow As System.Windows.Controls.Image
    Friend WithEvents imgHandRes As System.Windows.Controls.Image
    Friend WithEvents imgPenDrawing As System.Windows.Controls.Image
    Friend WithEvents imgPenRed As System.Windows.Controls.Image
    Friend WithEvents imgPenBlue As System.Windows.Controls.Image
    Friend WithEvents imgPenGreen As System.Windows.Controls.Image
    Friend WithEvents imgPenOrange As System.Windows.Controls.Image
    Friend WithEvents imgPenBlack As System.Windows.Controls.Image
    Friend WithEvents imgPenWhite As System.Windows.Controls.Image
    Friend WithEvents imgPenColorful As System.Windows.Controls.Image
    Friend WithEvents imgNoPen As System.Windows.Controls.Image
    Friend WithEvents imgStylographRed As System.Windows.Controls.Image
    Friend WithEvents imgStylographBlue As System.Windows.Controls.Image
    Friend WithEvents imgStylographGreen As System.Windows.Controls.Image
    Friend WithEvents imgStylographOrange As System.Windows.Controls.Image
    Friend WithEvents imgStylographBlack As System.Windows.Controls.Image
    Friend WithEvents imgStylographWhite As System.Windows.Controls.Image
    Friend WithEvents imgStylographColorful As System.Windows.Controls.Image
    Friend WithEvents imgStylographNoPen As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterRed As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterBlue As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterGreen As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterOrange As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterBlack As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterWhite As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterColorful As System.Windows.Controls.Image
    Friend WithEvents imgHighlighterNoPen As System.Windows.Controls.Image
    Friend WithEvents imgSubMenuMarkerRight As System.Windows.Controls.Image
    Friend WithEvents imgSubMenuMarkerLeft As System.Windows.Controls.Image
    Friend WithEvents imgSubMenuStylographRight As System.Windows.Controls.Image
    Friend WithEvents imgSubMenuStylographLeft As System.Windows.Controls.Image
    Friend WithEvents imgSubMenuHighlighterRight As System.Windows.Controls.Image
    Friend WithEvents imgSubMenuHighlighterLeft As System.Windows.Controls.Image
    Friend WithEvents imgGestureEraser As System.Windows.Controls.Image
    Friend WithEvents imgGestureMarkerRed As System.Windows.Controls.Image
    Friend WithEvents imgGestureMarkerBlue As System.Windows.Controls.Image
    Friend WithEvents imgGestureMarkerGreen As System.Windows.Controls.Image
    Friend WithEvents imgGestureMarkerBlack As System.Windows.Controls.Image
    Friend WithEvents imgGestureStylographRed As System.Windows.Controls.Image
    Friend WithEvents imgGestureStylographBlue As System.Windows.Controls.Image
    Friend WithEvents imgGestureStylographGreen As System.Windows.Controls.Image
    Friend WithEvents imgGestureStylographBlack As System.Windows.Controls.Image
    Friend WithEvents imgGestureHighlighterRed As System.Windows.Controls.Image
    Friend WithEvents imgGestureHighlighterBlue As System.Windows.Controls.Image
    Friend WithEvents imgGestureHighlighterGreen As System.Windows.Controls.Image
    Friend WithEvents imgGestureHighlighterYellow As System.Windows.Controls.Image
    Friend WithEvents imgFavBook As System.Windows.Controls.Image
    Friend WithEvents imgFavArrow As System.Windows.Controls.Image
    Friend WithEvents imgFavBackground As System.Windows.Controls.Image
    Friend WithEvents imgFavCurtain As System.Windows.Controls.Image
    Friend WithEvents imgFavDashLine As System.Windows.Controls.Image
    Friend WithEvents imgFavEllipse As System.Windows.Controls.Image
    Friend WithEvents imgFavEraser1 As System.Windows.Controls.Image
    Friend WithEvents imgFavEraser2 As System.Windows.Controls.Image
    Friend WithEvents imgFavEraser3 As System.Windows.Controls.Image
    Friend WithEvents imgFavEraser4 As System.Windows.Controls.Image
    Friend WithEvents imgFavGrayedRedo As System.Windows.Controls.Image
    Friend WithEvents imgFavGrayedUndo As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterBlack As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterBlue As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterColorful As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterGreen As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterNoPen As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterRed As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterWhite As System.Windows.Controls.Image
    Friend WithEvents imgFavHighlighterYellow As System.Windows.Controls.Image
    Friend WithEvents imgFavLibrary As System.Windows.Controls.Image
    Friend WithEvents imgFavLine As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerBlack As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerBlue As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerColorFul As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerGreen As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerNoPen As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerOrange As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerRed As System.Windows.Controls.Image
    Friend WithEvents imgFavMarkerWhite As System.Windows.Controls.Image
    Friend WithEvents imgFavRectangle As System.Windows.Controls.Image
    Friend WithEvents imgFavRedo As System.Windows.Controls.Image
    Friend WithEvents imgFavSize1 As System.Windows.Controls.Image
    Friend WithEvents imgFavSize2 As System.Windows.Controls.Image
    Friend WithEvents imgFavSize3 As System.Windows.Controls.Image
    Friend WithEvents imgFavSize4 As System.Windows.Controls.Image
    Friend WithEvents imgFavSize5 As System.Windows.Controls.Image
    Friend WithEvents imgFavSize6 As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographBlack As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographBlue As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographColorful As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographGreen As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographNoPen As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographOrange As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographRed As System.Windows.Controls.Image
    Friend WithEvents imgFavStylographWhite As System.Windows.Controls.Image
    Friend WithEvents imgFavTriangle As System.Windows.Controls.Image
    Friend WithEvents imgFavUndo As System.Windows.Controls.Image
    Friend WithEvents cnvPostIt1 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt1 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent1 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt1 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt1 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt2 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt2 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent2 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt2 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt2 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt3 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt3 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent3 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt3 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt3 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt4 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt4 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent4 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt4 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt4 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt5 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt5 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent5 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt5 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt5 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt6 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt6 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent6 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt6 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt6 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt7 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt7 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent7 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt7 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt7 As System.Windows.Controls.Label
    Friend WithEvents cnvPostIt8 As System.Windows.Controls.Canvas
    Friend WithEvents imgPostIt8 As System.Windows.Controls.Image
    Friend WithEvents imgPostItContent8 As System.Windows.Controls.Image
    Friend WithEvents textBlockPostIt8 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPostIt8 As System.Windows.Controls.Label
    Friend WithEvents lblBookPageNumber2 As System.Windows.Controls.Label
    Friend WithEvents GridSubMenuPenRight As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuPenRight As System.Windows.Controls.Image
    Friend WithEvents imgSize1SelectionR As System.Windows.Controls.Image
    Friend WithEvents imgSize2SelectionR As System.Windows.Controls.Image
    Friend WithEvents imgSize3SelectionR As System.Windows.Controls.Image
    Friend WithEvents imgSize4SelectionR As System.Windows.Controls.Image
    Friend WithEvents imgSize5SelectionR As System.Windows.Controls.Image
    Friend WithEvents imgSize6SelectionR As System.Windows.Controls.Image
    Friend WithEvents GridSubMenuPenLeft As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuPenLeft As System.Windows.Controls.Image
    Friend WithEvents imgSize1SelectionL As System.Windows.Controls.Image
    Friend WithEvents imgSize2SelectionL As System.Windows.Controls.Image
    Friend WithEvents imgSize3SelectionL As System.Windows.Controls.Image
    Friend WithEvents imgSize4SelectionL As System.Windows.Controls.Image
    Friend WithEvents imgSize5SelectionL As System.Windows.Controls.Image
    Friend WithEvents imgSize6SelectionL As System.Windows.Controls.Image
    Friend WithEvents GridSubMenuEraserRight As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuEraserRight As System.Windows.Controls.Image
    Friend WithEvents imgGrayedUndoRight As System.Windows.Controls.Image
    Friend WithEvents imgGrayedRedoRight As System.Windows.Controls.Image
    Friend WithEvents GridSubMenuEraserLeft As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuEraserLeft As System.Windows.Controls.Image
    Friend WithEvents imgGrayedUndoLeft As System.Windows.Controls.Image
    Friend WithEvents imgGrayedRedoLeft As System.Windows.Controls.Image
    Friend WithEvents GridSubMenuShapeRight As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuShapeRight As System.Windows.Controls.Image
    Friend WithEvents GridSubMenuShapeLeft As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuShapeLeft As System.Windows.Controls.Image
    Friend WithEvents GridSubMenuCloseRight As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuCloseRight As System.Windows.Controls.Image
    Friend WithEvents lblCloseRight As System.Windows.Controls.Label
    Friend WithEvents GridSubMenuCloseLeft As System.Windows.Controls.Grid
    Friend WithEvents imgSubMenuCloseLeft As System.Windows.Controls.Image
    Friend WithEvents lblCloseLeft As System.Windows.Controls.Label
    Friend WithEvents GridColorSelector As System.Windows.Controls.Grid
    Friend WithEvents imgColorSelector As System.Windows.Controls.Image
    Friend WithEvents borderSettings As System.Windows.Controls.Border
    Friend WithEvents imgCloseSettings As System.Windows.Controls.Image
    Friend WithEvents lblSettings As System.Windows.Controls.Label
    Friend WithEvents lblSettingsStartingPen As System.Windows.Controls.Label
    Friend WithEvents lblSettingsStartingPosition As System.Windows.Controls.Label
    Friend WithEvents lblSettingsFavourites As System.Windows.Controls.Label
    Friend WithEvents lblSettingsSpeedAccess As System.Windows.Controls.Label
    Friend WithEvents lblSettingsCloseConfirmation As System.Windows.Controls.Label
    Friend WithEvents lblSettingsAutoStart As System.Windows.Controls.Label
    Friend WithEvents lblSettingsBookControl As System.Windows.Controls.Label
    Friend WithEvents lblAbout As System.Windows.Controls.Label
    Friend WithEvents GridLogo As System.Windows.Controls.Grid
    Friend WithEvents imgFatihPen As System.Windows.Controls.Image
    Friend WithEvents lblVersion As System.Windows.Controls.Label
    Friend WithEvents GridStartingPen As System.Windows.Controls.Grid
    Friend WithEvents lblPenType As System.Windows.Controls.Label
    Friend WithEvents lblInkSize As System.Windows.Controls.Label
    Friend WithEvents lblInkColor As System.Windows.Controls.Label
    Friend WithEvents ellipseInkColor As System.Windows.Shapes.Ellipse
    Friend WithEvents lblSetCurrentPenState As System.Windows.Controls.Label
    Friend WithEvents lblSetDefaultPen As System.Windows.Controls.Label
    Friend WithEvents GridStartingPosition As System.Windows.Controls.Grid
    Friend WithEvents rectScreen As System.Windows.Shapes.Rectangle
    Friend WithEvents imgMiniMainMenu As System.Windows.Controls.Image
    Friend WithEvents lblSetCurrentPosition As System.Windows.Controls.Label
    Friend WithEvents lblSetDefaultPosition As System.Windows.Controls.Label
    Friend WithEvents GridFavourites As System.Windows.Controls.Grid
    Friend WithEvents textBlockFovourites As System.Windows.Controls.TextBlock
    Friend WithEvents lblSaveFavourites As System.Windows.Controls.Label
    Friend WithEvents lblSetDefaultFavourites As System.Windows.Controls.Label
    Friend WithEvents GridSpeedAccess As System.Windows.Controls.Grid
    Friend WithEvents rectScreen2 As System.Windows.Shapes.Rectangle
    Friend WithEvents imgsettingsGestureEllipse As System.Windows.Controls.Image
    Friend WithEvents imgsettingsGestureHand2Finger As System.Windows.Controls.Image
    Friend WithEvents chkGesture As System.Windows.Controls.CheckBox
    Friend WithEvents chkShortGesture As System.Windows.Controls.CheckBox
    Friend WithEvents chkSideArrows As System.Windows.Controls.CheckBox
    Friend WithEvents GridCloseConfirmation As System.Windows.Controls.Grid
    Friend WithEvents chkCloseConfirmation As System.Windows.Controls.CheckBox
    Friend WithEvents GridAutoStart As System.Windows.Controls.Grid
    Friend WithEvents chkAutoStart As System.Windows.Controls.CheckBox
    Friend WithEvents chkPreLoad As System.Windows.Controls.CheckBox
    Friend WithEvents textChkPreLoad As System.Windows.Controls.AccessText
    Friend WithEvents GridBookControl As System.Windows.Controls.Grid
    Friend WithEvents imgControlPad As System.Windows.Controls.Image
    Friend WithEvents imgManipulation As System.Windows.Controls.Image
    Friend WithEvents rbControlPad As System.Windows.Controls.RadioButton
    Friend WithEvents rbManipulation As System.Windows.Controls.RadioButton
    Friend WithEvents GridAbout As System.Windows.Controls.Grid
    Friend WithEvents textBlockAbout As System.Windows.Controls.TextBlock
    Friend WithEvents lblWebLink As System.Windows.Controls.Label
    Friend WithEvents borderSideArrowRight As System.Windows.Controls.Border
    Friend WithEvents imgSideArrowRight As System.Windows.Controls.Image
    Friend WithEvents borderSideArrowLeft As System.Windows.Controls.Border
    Friend WithEvents imgSideArrowLeft As System.Windows.Controls.Image
    Friend WithEvents borderBrowserControls As System.Windows.Controls.Border
    Friend WithEvents imgCloseBrowser1 As System.Windows.Controls.Image
    Friend WithEvents imgCloseBrowser2 As System.Windows.Controls.Image
    Friend WithEvents imgLoading As System.Windows.Controls.Image
    Friend WithEvents gridMessage As System.Windows.Controls.Grid
    Friend WithEvents borderMessage As System.Windows.Controls.Border

End Class
