Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports Infragistics.Win
Imports Infragistics.Win.Printing
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles
Imports Microsoft.Win32
Imports ChromRepCore

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Drawing.ToolboxBitmap(GetType(ChromRepIonX), "ChromRepIonX.ToolboxBitmap"), Global.System.Runtime.InteropServices.ProgId("ChromRep380.ChromRepIonX")> _
Partial Public Class ChromRepIonX
    Inherits System.Windows.Forms.UserControl

    '-------------------------------------------------------------------------------------
    '  ChromRepIonX.ctl     ChromRep Component Graphical
    '                       Results Based on Ion Exchange Model
    '-------------------------------------------------------------------------------------

    'IonX ChromRep Modifications:
    '
    '  * Change from frmCurves to frmCurvesX along with other dependencies
    '
    '  * Change Column variable and UOM to Mat Conn variable and UOM, as indicated by the 
    '    '.UOM' prefixes added to these variables
    '
    '  * Relabel Column to Material Connection (as label and column header of mat conn grid)
    '
    '  * Mat Conn names, rather than column type names, display in material connection cells
    '
    '    In the Mat Conn Column Class button, change to ionx_Material_Connection property from
    '    cl_column_type_name, as part of the multilayer model adaption 
    '    Also change object from properties to ColumnClass
    '    Add ColumnTypeOp directive for ColumnClass object
    '
    '-------------------------------------------------------------------------------------------------

    'VB6 to VB.NET changes not already covered above:
    '
    '  * Move From resource file form frmChromRep (NOTE THAT BUTTON BITMAPS ARE IN A SEPARATE
    '    RESOURCE FILE)
    '
    '  * Use .NET error handling
    '
    '-------------------------------------------------------------------------------------------------

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Controls declared WithEvents can have handlers bound through Handles clauses. Removing
    ''' WithEvents from a field would detach every such handler.
    ''' </summary>
    Friend WithEvents cboStream As System.Windows.Forms.ComboBox
    Friend WithEvents cboMain As System.Windows.Forms.ComboBox
    Friend WithEvents lblStream As System.Windows.Forms.Label
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents fraMain As System.Windows.Forms.GroupBox
    Friend WithEvents _stbMain_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbMain_Time As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents _stbMain_Panel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbMain_Conc As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents _stbMain_Panel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbMain As System.Windows.Forms.StatusStrip
    Friend WithEvents AllVar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Copy As System.Windows.Forms.ToolStripButton
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents Options As System.Windows.Forms.ToolStripButton
    Friend WithEvents Help As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ilsToolbar As System.Windows.Forms.ImageList
    Friend WithEvents grdMain As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

    'Variables passed from the server to ChromRep
    Private sHelpFile As String = "Chmref"
    ''' <summary>
    ''' Help defaults that apply until the server passes other values.
    ''' </summary>
    Private lHelpID As Integer = 630
    Private sHelpWin As String = "ref"
    ''' <summary>
    ''' Kept as Object, so its members are resolved at run time.
    ''' </summary>
    Private m_ControlContext As Object

    Private sCounterIon As String

    'Top-level objects
    Private oSim As Object
    ''' <summary>
    ''' Like oSim, these are typed as Object and used late-bound under Option Strict Off. A misspelt
    ''' member name compiles and only fails at run time.
    ''' </summary>
    Private oApp As Object
    Private oFlow As Object

    'To avoid repeatedly prompting user to save file
    Private bUpdate As Boolean

    'Window display modes
    Private bSplit As Integer                       'Split graph and spreadsheet windows
    ''' <summary>
    ''' These five vertical positions set the layout for each display mode: split view, spreadsheet
    ''' only or graph only.
    ''' </summary>
    Private lYT As Integer                          'Window top
    Private lYB As Integer                          'Window bottom
    Private lYSplit As Integer                      'Split window
    Private lYTO As Integer                         'Spreadsheet only
    Private lYBO As Integer                         'Graph only

    'Feed and Output streams where any stream can serve in both capacities (one per column)
    Private oStrmIn As Object
    ''' <summary>
    ''' Typed as Object, so any stream object is accepted here without a compile-time type check.
    ''' </summary>
    Private oStrmOut As Object

    'Booleans indicating various states of graph display
    Private bIsZoomed As Boolean
    Private bIsPlotted As Boolean
    Private bIsSelecting As Boolean

    'Variables for drawing rubber band box
    Private MaxTime As Double
    Private MinTime As Double
    Private bPureEscape As Boolean
    Private iPenStyle As Short
    ''' <summary>
    ''' Handles and device contexts are held as 32-bit Integers, like the other GDI values below.
    ''' </summary>
    Private lChartDc As Integer
    Private lResult As Integer
    Private lPicDc As Integer
    Private lPenHandle As Integer
    Private hBrush As Integer
    Private lOldPenHandle As Integer

    Private lXPixel As Integer
    Private lYPixel As Integer
    Private lPoint As Integer
    Private lSeries As Integer
    Private lDistance As Integer

    Private sColumnIndex As String
    Private lNumColumns As Integer

    Private lSigFigs As Integer
    Private dZoomConcStart As Double
    Private dZoomTimeStart As Double
    Private dViewRatio As Double                    'Ratio (Conc axis to Time axis)
    Private dCEndTime As Double                     'X Final time
    Private dCStartTime As Double                   'X Initial time
    Private dComInt As Double                       'X Component data interval

    'Variables for units
    Private sVolUnits As String                     'Volume units
    Private sConcUnits As String                    'Concentration units
    Private sTimeUnits As String                    'Time units
    Private sEqUnits As String                      'IonX Equivalents
    Private sFlowUnits As String                    'Mass/Volumetric Flow units

    Private dZeroConc As Double                     'Very small X concentration
    Private lNumPoints As Integer                   'X Number of data time points
    Private lNumComps As Integer                    'Number of components
    Private lNumStreams As Integer                  'Number of material streams
    Private sStreamIndex As String                  'Stream
    Private sarrCompNames() As String               'Array of component names
    Private darrCompPurity() As Double              'Array of component purities

    'Multidimensional arrays
    Private darrData(,,) As Double                  'Concentration, flow rate and enthalpy data
    Private darrPurity(,,) As Double                'Purity data
    Private darrPeak(,,) As Double                  'Peak composition data
    Private darrArea(,,) As Double                  'Peak width data
    Private darrMomAnal(,,) As Double               'Moment analysis data
    Private lMaxNumPurity As Integer                'Maximum number of purities
    Private lMaxNumPeak As Integer                  'Maximum number of peaks
    Private lMaxNumArea As Integer                  'Maximum number of peaks

    'Variables for results
    Private dSolTol As Double                       'Solution convergence tolerance
    Private dPerturb As Double                      'Secant method perturbation factor
    Private lDispOrder As Integer                   'Ion display order
    Private lMaxIter As Integer                     'Maximum number of iterations
    Private lNumIntStrips As Integer                'Number of integration strips
    Private bIntegralPurity As Boolean              'Integral purity boolean

    'Active Status of Components
    Private barrExComp() As Boolean

    'Miscellaneous
    Private mOCXhWnd As Integer
    ''' <summary>
    ''' Row and column positions start at zero.
    ''' </summary>
    Private iRow As Integer = 0
    Private iCol As Integer = 0

    'Whether form class has been initialised
    Private bInitialised As Boolean = False

    'DLL imports
    Private Declare Unicode Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    'Constants

    'Constructor
    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call UserControl_Initialize()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Terminate code and component disposal run only on an explicit Dispose call. When the
        ' finalizer calls with Disposing False, other managed objects may already be finalized, so
        ' they must not be touched.
        If Disposing Then
            ' This runs before the designer components are disposed, so the control's own cleanup
            ' can still reach them.
            Call UserControl_Terminate()
            ' The designer field can be Nothing when no component needing disposal was created, so
            ' it is checked first.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is always disposed, whatever the value of Disposing, so the window handle
        ' is released on both paths.
        MyBase.Dispose(Disposing)
    End Sub
End Class
