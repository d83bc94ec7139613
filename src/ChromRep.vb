Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.ComponentModel
<System.Runtime.InteropServices.ProgId("ChromRep380.ChromRep"),
   ComClass("98DF07E6-9078-417a-883F-F1CC64A45834", "6E660E67-6133-457c-B9AD-2C9AFA177207", "C970B246-17CC-4746-9E12-852F726D358B"),
   ToolboxBitmap(GetType(ChromRep), "ChromRep.ToolboxBitmap"),
   Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ChromRep
    Inherits System.Windows.Forms.UserControl
    'Required by the Plug-In Wizard
    '*** Must be changed for plug-in controls. GUIDS must be unique for each unit ***
    Public Const ClassId As String = "98DF07E6-9078-417a-883F-F1CC64A45834"
    ''' <summary>
    ''' These IDs must match the ComClass attribute arguments on the class. COM clients registered
    ''' against them stop resolving if one changes without the others.
    ''' </summary>
    Public Const InterfaceId As String = "6E660E67-6133-457c-B9AD-2C9AFA177207"
    Public Const EventsId As String = "C970B246-17CC-4746-9E12-852F726D358B"
    'End of Required by the Plug-In Wizard

    '*** Add valid stream names in the order required ***
    Private Const sValidColumns As String = "chrom_column|chrom_r_column"
    ''' <summary>
    ''' This is a "|"-separated list of names, in the same format as sValidColumns.
    ''' </summary>
    Private Const sValidStreams As String = "chrom_Material_Connection|chrom_r_Material_Connection"

    Private Const sNoKey As String = "[Key not found]"
    Private Const sErrorKey As String = "[Error]"
    Private Const sRegKey As String = "Software\BelneLia\Aspen Chromatography\34.0\ChromRep\"

    Private Const YES As String = "Yes"
    Private Const NO As String = "No"

    ''' <summary>
    ''' ExactSpelling stops the marshaller from looking for a W-suffixed variant. user32 exports
    ''' keybd_event under this name only, so the Unicode CharSet affects nothing here.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Sub keybd_event(ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    End Sub
    Private sHelpFile As String = "Chmref"
    Private lHelpID As Integer = 630
    Private sHelpWin As String = "ref"
    Private m_ControlContext As Object

    '''''ChromRep objects
    Private oSim As Object
    Private oApp As Object
    Private oFlow As Object
    Private bUpdate As Boolean
    Private bSplit As Integer
    Private lYT As Integer 'chart dimensions
    Private lYB As Integer 'chart dimensions
    Private lYSplit As Integer 'chart dimensions
    Private lYTO As Integer 'chart dimensions
    Private lYBO As Integer 'chart dimensions
    Private oStrmIn As Object
    Private oStrmOut As Object
    Private bIsZoomed As Boolean
    Private bIsPlotted As Boolean
    Private bIsSelecting As Boolean
    Private bPureEscape As Boolean
    Private iPenStyle As Short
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
    Private dViewRatio As Double 'Sets limit for component deviation for automatic zoom
    Private dCEndTime As Double
    Private dCStartTime As Double
    Private dComInt As Double
    Private sVolUnits As String
    Private sConcUnits As String
    Private sTimeUnits As String
    Private sMassUnits As String
    Private sFlowUnits As String
    Private dZeroConc As Double 'Variable to set zero concentrations
    Private lNumPoints As Integer
    Private lNumComps As Integer
    Private lNumStreams As Integer
    Private sStreamIndex As String
    Private sarrCompNames() As String
    Private darrCompPurity() As Double
    Private darrData(,,) As Double
    Private darrPurity(,,) As Double
    Private darrPeak(,,) As Double
    Private darrArea(,,) As Double
    Private darrMomAnal(,,) As Double
    Private lMaxNumPurity As Integer
    Private lMaxNumPeak As Integer
    Private lMaxNumArea As Integer
    Private dSolTol As Double 'Needed for adjust purity integration - Maybe add to masterblock calcs instead
    Private dPerturb As Double 'Needed for adjust purity integration - Maybe add to masterblock calcs instead
    Private lDispOrder As Integer 'Needed for adjust purity integration - Maybe add to masterblock calcs instead
    Private lMaxIter As Integer 'Needed for adjust purity integration - Maybe add to masterblock calcs instead
    Private lNumIntStrips As Integer
    Private bIntegralPurity As Boolean
    Private barrExComp() As Boolean
    Private mOCXhWnd As Integer 'handle to this control
    Private iRow As Integer = 0
    Private iCol As Integer = 0
    ''' <summary>
    ''' Both names are Double. In VB.NET an As clause applies to every name in the list.
    ''' </summary>
    Private MaxTime, MinTime As Double
    Private bInitialised As Boolean = False

    Friend WithEvents cboStream As System.Windows.Forms.ComboBox
    Friend WithEvents cboMain As System.Windows.Forms.ComboBox
    Friend WithEvents lblStream As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents fraMain As System.Windows.Forms.GroupBox
    Public ToolTip1 As System.Windows.Forms.ToolTip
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
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The designer calls this first so the UserControl base is set up before any child
        ' controls are created or added.
        MyBase.New()
        InitializeComponent()
        ' This runs after InitializeComponent, so the combo boxes, grid, chart and toolbar already
        ' exist when it runs.
        UserControl_Initialize()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        'Cleanup terminate code
        If Disposing Then
            ' The terminate code runs only on an explicit Dispose, never from the finalizer path.
            ' It runs before the components are disposed, so the child controls and designer
            ' components are still usable inside it.
            UserControl_Terminate()
            ' Not negates the whole Is test, because comparison operators bind tighter than Not in
            ' VB.
            If Not (components) Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class must be disposed whether Disposing is True or False, so this call stays
        ' outside the If block.
        MyBase.Dispose(Disposing)
    End Sub
End Class
