' Holds the main window's shared state as fields of a partial form class. This includes
' mouse-press timing, the view transform (zoom factor, pan offsets, bounding points), the loaded
' data sets and their dimensions, the undo position, units and settings. Integer constants name
' each editing stage. Class-level fields persist between event calls, so a value set in one
' handler is visible to later handlers. The WithEvents controls tie the designer-created widgets
' to their handlers.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml.Xsl
Imports System.Diagnostics.Eventing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The middle button's press and release times are kept as Long, which is wide enough for
    ''' millisecond tick counts.
    ''' </summary>
    Private millismiddleReleased As Long
    Private millisMiddlePressed As Long
    Private openPopup As PopUpMenu
    ''' <summary>
    ''' Because this is a Const, it is fixed at compile time, and code branching on it cannot be
    ''' switched at run time.
    ''' </summary>
    Const debuging As Boolean = False
    ''' <summary>
    ''' Arrays declared without bounds start as Nothing. They must be sized with ReDim or assigned
    ''' before indexing, or the access throws a NullReferenceException.
    ''' </summary>
    Public Sets() As SetsOfData
    Public DeviationFromWall As Single
    Public TracedLinePoints() As MyPoint
    Public pathLast As String
    Public pmin As MyPoint
    Public pmax As MyPoint
    Public zoomfactor As Single
    Public ax As Integer, ay As Integer
    Public initialax As Integer, initialay As Integer
    Public MiddleClickPosition As Point
    Public leftclick As Point
    Public RightClick As Point
    Dim LocalMousePosition As Point

    Public FactorForCircleRadius As Single
    ''' <summary>
    ''' Fields declared with Dim at class level are Private. Unlike the Public fields, they cannot
    ''' be reached from other forms.
    ''' </summary>
    Dim RectForZoom As Rectangle
    Dim oldrect As Rectangle
    Dim cropx1 As Single
    Dim cropx2 As Single
    Dim cropy1 As Single
    Dim cropy2 As Single
    Dim Lines() As MyLine
    Dim MyMouseDown As Boolean
    Dim lastmiddlepress As Long
    Dim startofprogram As DateTime
    Dim originalSetBefore() As SetsOfData
    Dim originalSelectedBefore() As Integer
    Public CancelPressed As Boolean
    Dim MaxRollOfLoadedFile As Single
    Dim Dimensions() As StDimension
    Dim angleDim() As StAngleDimension
    Public gbUnitsDivision As Single
    Public fordebug As Boolean
    ''' <summary>
    ''' This field is declared without As, so its type is Object and it is late-bound; any value can
    ''' be stored in it.
    ''' </summary>
    Public verticalScan

    Public SelectedLine As MyLine
    Public PointToMoveFrom As MyPoint
    Public pointToMoveTo As MyPoint
    Public Basepoint As MyPoint
    Public DecimalPlaces As Byte
    Public UndoIndex As Integer = 1
    Public MoveStage As Byte
    Public RotateStage As Byte

    Public InitialSettings As AppSettings
    Public UnitsUsed As String

    Dim SelectedsetForPerpMove As Integer
    Public TraceMaxDist As Single
    Public undofolder As String
    Public settingsPath As String
    Public checkboxStates() As Boolean
    ''' <summary>
    ''' The stage holder is a Byte, so it can carry every stage constant below, since the largest
    ''' one, CropArea at 128, still fits the 0 to 255 range. A new constant above 255 would overflow
    ''' when assigned here.
    ''' </summary>
    Public ActionStage As Byte
    Public FirstPointOfDimension As MyPoint
    Public SecondPointOfDimension As MyPoint
    Public PreviousFirstPointOfDimension As MyPoint
    Public PreviousSecondPointOfDimension As MyPoint
    Public ManualDimensions() As StDimension
    Public ManualAngularDimensions() As StAngleDimension
    Dim DXFSettingsForm As DXFSettings
    Private selectedItem As ListViewItem

    ''' <summary>
    ''' Sub-steps are numbered from their parent step. Align 2 splits into 21 to 24, Move_1 3 leads
    ''' to Move_2 31, Rotate 4 splits into 41 to 43, and MovePerpendicular 5 splits into 51 to 53.
    ''' The dimension codes run from 70 up, and the later actions use 60 and above.
    ''' </summary>
    Public Const Idle As Integer = 0
    Public Const Selected_Set As Integer = 1
    Public Const Align As Integer = 2
    Public Const Align_1_fromSet_1 As Integer = 21
    Public Const Align_1_fromSet_2 As Integer = 22
    Public Const Align_2_fromSet_1 As Integer = 23
    Public Const Align_2_fromSet_2 As Integer = 24
    Public Const Move_1 As Integer = 3
    Public Const Move_2 As Integer = 31
    Public Const Rotate As Integer = 4
    Public Const Rotate_BasePoint As Integer = 41
    Public Const Rotate_Start_i_Velakia As Integer = 42
    Public Const Rotate_End As Integer = 43
    Public Const MovePerpendicular As Integer = 5
    Public Const MovePerpendicular_LineSelected As Integer = 51
    Public Const MovePerpendicular_From As Integer = 52
    Public Const MovePerpendicular_To As Integer = 53
    Public Const DimensionStart As Integer = 70
    Public Const DimensionAddHor As Integer = 71
    Public Const DimensionAddVer As Integer = 72
    Public Const DimensionMeasure As Integer = 73
    Public Const DimensionAddAli As Integer = 74
    Public Const DimensionDelete As Integer = 76
    Public Const DimensionEnd As Integer = 76
    Public Const LineToXAxis As Integer = 60
    Public Const LineToYAxis As Integer = 65
    Public Const DeleteNotes As Integer = 120
    Public Const DeletingSet As Integer = 122
    Public Const CropArea As Integer = 128

#Region "Windows Form Designer generated code"
    ''' <summary>
    ''' This is the container for designer components. The WithEvents fields below let methods
    ''' attach to control events through Handles clauses, and reassigning a field moves those
    ''' handlers to the new control.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LabelUnits As Label
    Friend WithEvents DeleteNoteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ListView1 As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents BTN_Analyze As Button
    Friend WithEvents OpenSettingsFolderToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckForUpdayeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DebButton3 As Button
    Friend WithEvents DebButton4 As Button
    Friend WithEvents DebButton5 As Button
    Friend WithEvents NumIncrementMove As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents CropDrawingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CropVisibleToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DebButton6 As Button
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents DXFSettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveProjectAsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NumericCAL0 As NumericUpDown
    Friend WithEvents LabelCAL0 As Label
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents RenameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents RenameToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ColorsToolStripMenuItem As ToolStripMenuItem
#End Region

End Class
