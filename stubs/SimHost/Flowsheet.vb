' A plain stand-in for the process simulator host: the flowsheet of a finished run (blocks,
' streams, components, global settings) and the histories of the stream variables, computed from
' the histories of a flowsheet file by linear interpolation and running integrals.
Imports System.Collections.ObjectModel

Public Class Flowsheet
    Private ReadOnly m_oBlocks As New PathCollection(Of FlowsheetBlock)
    Private ReadOnly m_oStreams As New PathCollection(Of FlowsheetStream)
    Private ReadOnly m_oComponentList As ComponentList
    Private ReadOnly m_oGlobal As GlobalSettings

    Friend Sub New(ByVal sComponents() As String, ByVal bCyclic As Boolean, ByVal dCycleTime As Double, ByVal sStrategy As String)
        m_oComponentList = New ComponentList(sComponents)
        m_oGlobal = New GlobalSettings(bCyclic, dCycleTime, sStrategy)
    End Sub

    Public ReadOnly Property Blocks() As PathCollection(Of FlowsheetBlock)
        Get
            Return m_oBlocks
        End Get
    End Property

    Public ReadOnly Property Streams() As PathCollection(Of FlowsheetStream)
        Get
            Return m_oStreams
        End Get
    End Property

    Public ReadOnly Property ComponentList() As ComponentList
        Get
            Return m_oComponentList
        End Get
    End Property

    Public ReadOnly Property [Global]() As GlobalSettings
        Get
            Return m_oGlobal
        End Get
    End Property
End Class

''' <summary>
''' Blocks or streams in the flowsheet's order, each also found by its path.
''' </summary>
Public Class PathCollection(Of T As FlowsheetItem)
    Inherits KeyedCollection(Of String, T)

    Friend Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal oItem As T) As String
        Return oItem.GetPath()
    End Function
End Class

Public Class ComponentList
    Private ReadOnly m_oComponents As List(Of String)

    Friend Sub New(ByVal sComponents() As String)
        m_oComponents = New List(Of String)(sComponents)
    End Sub

    ''' <summary>The component names, in the flowsheet's order.</summary>
    Public ReadOnly Property Components() As List(Of String)
        Get
            Return m_oComponents
        End Get
    End Property
End Class

Public Class GlobalSettings
    Private ReadOnly m_oCyclic As HostValue
    Private ReadOnly m_oCycleTime As HostValue
    Private ReadOnly m_oStrategy As HostValue

    Friend Sub New(ByVal bCyclic As Boolean, ByVal dCycleTime As Double, ByVal sStrategy As String)
        m_oCyclic = New HostValue("Global.Cyclic.Value", bCyclic)
        m_oCycleTime = New HostValue("Global.Cycle_Time.Value", dCycleTime)
        m_oStrategy = New HostValue("Global.Simulation_Strategy.Value", sStrategy)
    End Sub

    Public ReadOnly Property Cyclic() As HostValue
        Get
            Return m_oCyclic
        End Get
    End Property

    Public ReadOnly Property Cycle_Time() As HostValue
        Get
            Return m_oCycleTime
        End Get
    End Property

    Public ReadOnly Property Simulation_Strategy() As HostValue
        Get
            Return m_oStrategy
        End Get
    End Property
End Class

Public MustInherit Class FlowsheetItem
    Private ReadOnly m_sPath As String
    Private ReadOnly m_sTypeName As String

    Protected Sub New(ByVal sPath As String, ByVal sTypeName As String)
        m_sPath = sPath
        m_sTypeName = sTypeName
    End Sub

    Public ReadOnly Property TypeName() As String
        Get
            Return m_sTypeName
        End Get
    End Property

    Public Function GetPath() As String
        Return m_sPath
    End Function
End Class

Public Class FlowsheetBlock
    Inherits FlowsheetItem
    Private ReadOnly m_oCounterIon As HostValue

    ''' <summary>sCounterIon: the counter ion of an ion-exchange column, else empty.</summary>
    Friend Sub New(ByVal sPath As String, ByVal sTypeName As String, ByVal sCounterIon As String)
        MyBase.New(sPath, sTypeName)
        m_oCounterIon = New HostValue(sPath & ".Counter_Ion.Value", sCounterIon)
    End Sub

    Public ReadOnly Property Counter_Ion() As HostValue
        Get
            Return m_oCounterIon
        End Get
    End Property
End Class

Public Class BlockPort
    Private ReadOnly m_oParent As FlowsheetBlock

    Friend Sub New(ByVal oParent As FlowsheetBlock)
        m_oParent = oParent
    End Sub

    Public ReadOnly Property Parent() As FlowsheetBlock
        Get
            Return m_oParent
        End Get
    End Property
End Class

''' <summary>
''' A material connection. Its history gives, at each time, the flow F (l/min) and the
''' concentration of each named component (g/l, or eq/l on an ion-exchange stream); from them come
''' the totals and the running integrals of the quantities (g or eq) and of the volume (l).
''' </summary>
Public Class FlowsheetStream
    Inherits FlowsheetItem
    Private Shared ReadOnly sMassUnits() As String = {"g", "kg", "mg"}
    Private Shared ReadOnly dMassFactors() As Double = {1, 1000, 0.001}
    Private Shared ReadOnly sEqUnits() As String = {"eq", "meq"}
    Private Shared ReadOnly dEqFactors() As Double = {1, 0.001}
    Private Shared ReadOnly sVolumeUnits() As String = {"l", "ml", "m3"}
    Private Shared ReadOnly dVolumeFactors() As Double = {1, 0.001, 1000}
    Private Shared ReadOnly sMassConcUnits() As String = {"g/l", "kg/m3", "mg/l"}
    Private Shared ReadOnly dMassConcFactors() As Double = {1, 1, 0.001}
    Private Shared ReadOnly sEqConcUnits() As String = {"eq/l", "meq/l"}
    Private Shared ReadOnly dEqConcFactors() As Double = {1, 0.001}
    Private Shared ReadOnly sFlowUnits() As String = {"l/min", "ml/min", "m3/h"}
    Private Shared ReadOnly dFlowFactors() As Double = {1, 0.001, 1000 / 60}

    Private ReadOnly m_oInPort As BlockPort
    Private ReadOnly m_oOutPort As BlockPort
    Private ReadOnly m_oC As New Dictionary(Of String, StreamVariable)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_oTotalComponent As New Dictionary(Of String, StreamVariable)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_oF As StreamVariable
    Private ReadOnly m_oTotalConcentration As StreamVariable
    Private ReadOnly m_oTotalQuantity As StreamVariable
    Private ReadOnly m_oTotalMaterial As StreamVariable

    ''' <summary>
    ''' oFrom: the block the stream leaves, oTo: the block it enters (Nothing when none).
    ''' oRows: the history's header (F and component names) and then its rows (time first), or
    ''' Nothing for a stream without history.
    ''' </summary>
    Friend Sub New(ByVal sPath As String, ByVal sTypeName As String, ByVal oFrom As FlowsheetBlock, ByVal oTo As FlowsheetBlock, _
                   ByVal sComponents() As String, ByVal oRows As List(Of String()))
        MyBase.New(sPath, sTypeName)
        If oFrom IsNot Nothing Then m_oInPort = New BlockPort(oFrom)
        If oTo IsNot Nothing Then m_oOutPort = New BlockPort(oTo)

        Dim n As Integer = If(oRows Is Nothing, 0, oRows.Count - 1)
        Dim i, j, k As Integer
        Dim dTime(n - 1), dF(n - 1), dTotalConc(n - 1), dTotalQuantity(n - 1), dVolume(n - 1) As Double
        Dim dC(sComponents.Length - 1)() As Double
        For k = 0 To sComponents.Length - 1
            dC(k) = New Double(n - 1) {}
        Next
        For i = 0 To n - 1
            dTime(i) = HostContext.Number(oRows(i + 1)(0))
        Next
        ' Column j + 1 of a row holds the variable named j-th in the header: F or a component.
        For j = 0 To If(n = 0, -1, oRows(0).Length - 1)
            k = Array.IndexOf(sComponents, oRows(0)(j))
            For i = 0 To n - 1
                If k >= 0 Then
                    dC(k)(i) = HostContext.Number(oRows(i + 1)(j + 1))
                    dTotalConc(i) = dTotalConc(i) + dC(k)(i)
                ElseIf oRows(0)(j) = "F" Then
                    dF(i) = HostContext.Number(oRows(i + 1)(j + 1))
                End If
            Next
        Next
        For i = 1 To n - 1
            dVolume(i) = dVolume(i - 1) + (dTime(i) - dTime(i - 1)) * (dF(i) + dF(i - 1)) / 2
        Next

        Dim bEq As Boolean = sTypeName Like "ionx*"
        Dim sQuantityUnits() As String = If(bEq, sEqUnits, sMassUnits)
        Dim dQuantityFactors() As Double = If(bEq, dEqFactors, dMassFactors)
        Dim sConcUnits() As String = If(bEq, sEqConcUnits, sMassConcUnits)
        Dim dConcFactors() As Double = If(bEq, dEqConcFactors, dMassConcFactors)
        For k = 0 To sComponents.Length - 1
            Dim dQuantity(n - 1) As Double
            For i = 1 To n - 1
                dQuantity(i) = dQuantity(i - 1) + (dTime(i) - dTime(i - 1)) * (dF(i) * dC(k)(i) + dF(i - 1) * dC(k)(i - 1)) / 2
                dTotalQuantity(i) = dTotalQuantity(i) + dQuantity(i)
            Next
            m_oC(sComponents(k)) = New StreamVariable(dTime, dC(k), sConcUnits, dConcFactors)
            m_oTotalComponent(sComponents(k)) = New StreamVariable(dTime, dQuantity, sQuantityUnits, dQuantityFactors)
        Next
        m_oF = New StreamVariable(dTime, dF, sFlowUnits, dFlowFactors)
        m_oTotalConcentration = New StreamVariable(dTime, dTotalConc, sConcUnits, dConcFactors)
        m_oTotalQuantity = New StreamVariable(dTime, dTotalQuantity, sQuantityUnits, dQuantityFactors)
        m_oTotalMaterial = New StreamVariable(dTime, dVolume, sVolumeUnits, dVolumeFactors)
    End Sub

    ''' <summary>Whether the stream leaves a block.</summary>
    Public ReadOnly Property InputConnected() As Boolean
        Get
            Return m_oInPort IsNot Nothing
        End Get
    End Property

    ''' <summary>Whether the stream enters a block.</summary>
    Public ReadOnly Property OutputConnected() As Boolean
        Get
            Return m_oOutPort IsNot Nothing
        End Get
    End Property

    ''' <summary>The port of the block the stream leaves.</summary>
    Public ReadOnly Property InputBlockPort() As BlockPort
        Get
            Return m_oInPort
        End Get
    End Property

    ''' <summary>The port of the block the stream enters.</summary>
    Public ReadOnly Property OutputBlockPort() As BlockPort
        Get
            Return m_oOutPort
        End Get
    End Property

    ''' <summary>The histories are read whole from the file, so there is nothing to update.</summary>
    Public Sub UpdateVariables()
    End Sub

    Public ReadOnly Property F() As StreamVariable
        Get
            Return m_oF
        End Get
    End Property

    Public ReadOnly Property C(ByVal sComponent As String) As StreamVariable
        Get
            Return m_oC(sComponent)
        End Get
    End Property

    Public ReadOnly Property Total_Concentration() As StreamVariable
        Get
            Return m_oTotalConcentration
        End Get
    End Property

    ''' <summary>The quantity of a component that has passed so far.</summary>
    Public ReadOnly Property Total_Component(ByVal sComponent As String) As StreamVariable
        Get
            Return m_oTotalComponent(sComponent)
        End Get
    End Property

    ''' <summary>
    ''' The quantity of all components that has passed so far (in g, in eq on an ion-exchange
    ''' stream); Total_Eq is the same.
    ''' </summary>
    Public ReadOnly Property Total_Mass() As StreamVariable
        Get
            Return m_oTotalQuantity
        End Get
    End Property

    Public ReadOnly Property Total_Eq() As StreamVariable
        Get
            Return m_oTotalQuantity
        End Get
    End Property

    ''' <summary>The volume that has passed so far.</summary>
    Public ReadOnly Property Total_Material() As StreamVariable
        Get
            Return m_oTotalMaterial
        End Get
    End Property
End Class

''' <summary>
''' A stream variable: its values in the base unit (the first of ValidUnits) at the history's
''' times, and the units it accepts with their factors to the base unit.
''' </summary>
Public Class StreamVariable
    Friend ReadOnly m_dTime() As Double
    Friend ReadOnly m_dValue() As Double
    Friend ReadOnly m_dFactor() As Double
    Private ReadOnly m_sUnits() As String
    Private ReadOnly m_oHistory As VariableHistory

    Friend Sub New(ByVal dTime() As Double, ByVal dValue() As Double, ByVal sUnits() As String, ByVal dFactor() As Double)
        m_dTime = dTime
        m_dValue = dValue
        m_sUnits = sUnits
        m_dFactor = dFactor
        m_oHistory = New VariableHistory(Me)
    End Sub

    Public ReadOnly Property ValidUnits() As String()
        Get
            Return m_sUnits
        End Get
    End Property

    Public ReadOnly Property History() As VariableHistory
        Get
            Return m_oHistory
        End Get
    End Property
End Class

Public Class VariableHistory
    ''' <summary>What the host returns where a history has no value: above 9.9E+27.</summary>
    Private Const NotAvailable As Double = 1.0E+30
    Private ReadOnly m_oVariable As StreamVariable
    Private m_lUnit As Integer

    Friend Sub New(ByVal oVariable As StreamVariable)
        m_oVariable = oVariable
    End Sub

    ''' <summary>The units AtTime answers in; only one of the variable's ValidUnits is taken.</summary>
    Public Property Units() As String
        Get
            Return m_oVariable.ValidUnits(m_lUnit)
        End Get
        Set(ByVal sUnits As String)
            Dim lUnit As Integer = Array.IndexOf(m_oVariable.ValidUnits, sUnits)
            If lUnit < 0 Then Throw New ArgumentException("Units " & sUnits & " are not valid here: " & String.Join(", ", m_oVariable.ValidUnits))
            m_lUnit = lUnit
        End Set
    End Property

    ''' <summary>
    ''' The value at a time of the run (min), interpolated linearly between the history's rows;
    ''' not available outside them.
    ''' </summary>
    Public Function AtTime(ByVal dTime As Double) As Double
        Dim t() As Double = m_oVariable.m_dTime
        Dim v() As Double = m_oVariable.m_dValue
        Dim n As Integer = t.Length
        Dim i As Integer
        If n = 0 OrElse dTime < t(0) - 0.000001 OrElse dTime > t(n - 1) + 0.000001 Then Return NotAvailable
        i = Array.BinarySearch(t, dTime)
        If i < 0 Then i = (Not i) - 1
        If i < 0 Then i = 0
        If i >= n - 1 Then Return v(n - 1) / m_oVariable.m_dFactor(m_lUnit)
        Return (v(i) + (v(i + 1) - v(i)) * (dTime - t(i)) / (t(i + 1) - t(i))) / m_oVariable.m_dFactor(m_lUnit)
    End Function
End Class
