' A plain stand-in for the process simulator host: the context it hands to a report control, with
' the application and simulation behind it, all read from a flowsheet file. Every request the
' control makes of the host is written to standard output, one line each.
Imports System.Globalization

''' <summary>
''' The context of the block the report is opened from.
''' </summary>
Public Class HostContext
    Private ReadOnly m_oApplication As HostApplication
    Private ReadOnly m_sPath As String
    Private ReadOnly m_oPurity As New Dictionary(Of String, HostValue)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_oExComp As New Dictionary(Of String, HostValue)(StringComparer.OrdinalIgnoreCase)

    Private Sub New(ByVal oApplication As HostApplication, ByVal sPath As String)
        m_oApplication = oApplication
        m_sPath = sPath
    End Sub

    Public ReadOnly Property Application() As HostApplication
        Get
            Return m_oApplication
        End Get
    End Property

    Public Function GetPath() As String
        Return m_sPath
    End Function

    ''' <summary>The required purity of a component, in %.</summary>
    Public ReadOnly Property ReportPurity(ByVal sComponent As String) As HostValue
        Get
            Return m_oPurity(sComponent)
        End Get
    End Property

    ''' <summary>Whether a component is left out of the report.</summary>
    Public ReadOnly Property ReportExComp(ByVal sComponent As String) As HostValue
        Get
            Return m_oExComp(sComponent)
        End Get
    End Property

    ''' <summary>
    ''' Writes one request to the host on standard output.
    ''' </summary>
    Friend Shared Sub Log(ByVal sLine As String)
        Console.Out.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' Reads a flowsheet file (format in README.md: one keyword and its values a line, # starts a
    ''' comment, a history's rows follow its keyword up to a blank line or the next keyword) and
    ''' returns the context the host would hand to a report opened on it.
    ''' </summary>
    Public Shared Function FromFile(ByVal sFile As String) As HostContext
        Dim sVersion As String = "", sContext As String = "", sStrategy As String = ""
        Dim dTime, dInterval, dCycleTime As Double
        Dim bCyclic As Boolean
        Dim sComponents() As String = {}
        Dim oBlocks As New List(Of String())
        Dim oStreams As New List(Of String())
        Dim oPurity As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
        Dim oExclude As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Dim oHistories As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
        Dim oRows As List(Of String()) = Nothing
        Dim sLine As String, s() As String
        Dim lLine As Integer = 0

        For Each sLine In File.ReadAllLines(sFile)
            lLine = lLine + 1
            If sLine.IndexOf("#"c) >= 0 Then sLine = sLine.Substring(0, sLine.IndexOf("#"c))
            s = sLine.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If s.Length = 0 Then
                oRows = Nothing
            ElseIf oRows IsNot Nothing AndAlso Double.TryParse(s(0), NumberStyles.Float, CultureInfo.InvariantCulture, Nothing) Then
                oRows.Add(s)
            Else
                oRows = Nothing
                Select Case s(0).ToLowerInvariant()
                    Case "version" : sVersion = s(1)
                    Case "time" : dTime = Number(s(1))
                    Case "interval" : dInterval = Number(s(1))
                    Case "strategy" : sStrategy = s(1)
                    Case "cyclic" : bCyclic = YesNo(s(1))
                    Case "cycle_time" : dCycleTime = Number(s(1))
                    Case "components" : sComponents = s.Skip(1).ToArray()
                    Case "block" : oBlocks.Add(s)
                    Case "stream" : oStreams.Add(s)
                    Case "context" : sContext = s(1)
                    Case "purity" : oPurity(s(1)) = Number(s(2))
                    Case "exclude" : oExclude(s(1)) = YesNo(s(2))
                    Case "history"
                        ' The header row (variable names) comes first, the value rows after it.
                        oRows = New List(Of String()) From {s.Skip(2).ToArray()}
                        oHistories(s(1)) = oRows
                    Case Else
                        Throw New FormatException(sFile & " line " & lLine & ": unknown keyword " & s(0))
                End Select
            End If
        Next

        Dim oFlow As New Flowsheet(sComponents, bCyclic, dCycleTime, sStrategy)
        For Each s In oBlocks
            oFlow.Blocks.Add(New FlowsheetBlock(s(1), s(2), If(s.Length > 3, s(3), "")))
        Next
        For Each s In oStreams
            oRows = Nothing
            oHistories.TryGetValue(s(1), oRows)
            oFlow.Streams.Add(New FlowsheetStream(s(1), s(2), If(s(3) = "-", Nothing, oFlow.Blocks(s(3))), _
                                         If(s(4) = "-", Nothing, oFlow.Blocks(s(4))), sComponents, oRows))
        Next

        Dim oContext As New HostContext(New HostApplication(sVersion, New HostSimulation(oFlow, dTime, dInterval)), sContext)
        For Each sComponent As String In sComponents
            oContext.m_oPurity(sComponent) = New HostValue("ReportPurity(" & sComponent & ").Value", If(oPurity.ContainsKey(sComponent), oPurity(sComponent), 0.0))
            oContext.m_oExComp(sComponent) = New HostValue("ReportExComp(" & sComponent & ").Value", oExclude.ContainsKey(sComponent) AndAlso oExclude(sComponent))
        Next
        Return oContext
    End Function

    Friend Shared Function Number(ByVal sText As String) As Double
        Return Double.Parse(sText, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function YesNo(ByVal sText As String) As Boolean
        Return sText.ToLowerInvariant() = "yes"
    End Function
End Class

Public Class HostApplication
    Private ReadOnly m_sVersion As String
    Private ReadOnly m_oSimulation As HostSimulation

    Friend Sub New(ByVal sVersion As String, ByVal oSimulation As HostSimulation)
        m_sVersion = sVersion
        m_oSimulation = oSimulation
    End Sub

    Public ReadOnly Property Version() As String
        Get
            Return m_sVersion
        End Get
    End Property

    Public ReadOnly Property Simulation() As HostSimulation
        Get
            Return m_oSimulation
        End Get
    End Property

    ''' <summary>A line for the host's message window.</summary>
    Public Sub MSG(ByVal sText As String)
        HostContext.Log("MSG " & sText)
    End Sub
End Class

Public Class HostSimulation
    Private ReadOnly m_oFlowsheet As Flowsheet
    Private ReadOnly m_dTime As Double
    Private ReadOnly m_dInterval As Double

    Friend Sub New(ByVal oFlowsheet As Flowsheet, ByVal dTime As Double, ByVal dInterval As Double)
        m_oFlowsheet = oFlowsheet
        m_dTime = dTime
        m_dInterval = dInterval
    End Sub

    Public ReadOnly Property Flowsheet() As Flowsheet
        Get
            Return m_oFlowsheet
        End Get
    End Property

    ''' <summary>The end of the run (min).</summary>
    Public ReadOnly Property Time() As Double
        Get
            Return m_dTime
        End Get
    End Property

    ''' <summary>The interval at which the run recorded its histories (min).</summary>
    Public ReadOnly Property CommunicationInterval() As Double
        Get
            Return m_dInterval
        End Get
    End Property

    ''' <summary>Asks the host to open a form, e.g. "S1.Results".</summary>
    Public Sub LaunchFormView(ByVal sForm As String)
        HostContext.Log("LaunchFormView " & sForm)
    End Sub

    ''' <summary>Asks the host to show a help topic.</summary>
    Public Sub ShowContextHelp(ByVal sHelpFile As String, ByVal lHelpID As Integer)
        HostContext.Log("ShowContextHelp " & sHelpFile & " " & lHelpID)
    End Sub
End Class

''' <summary>
''' A single value of the host (a global setting, a block parameter, a report setting); a value
''' the control writes is written to standard output.
''' </summary>
Public Class HostValue
    Private ReadOnly m_sName As String
    Private m_oValue As Object

    Friend Sub New(ByVal sName As String, ByVal oValue As Object)
        m_sName = sName
        m_oValue = oValue
    End Sub

    Public Property Value() As Object
        Get
            Return m_oValue
        End Get
        Set(ByVal oValue As Object)
            m_oValue = oValue
            HostContext.Log(m_sName & " = " & Convert.ToString(oValue, CultureInfo.InvariantCulture))
        End Set
    End Property
End Class
