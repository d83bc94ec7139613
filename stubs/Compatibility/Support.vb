' Stand-in for Microsoft.VisualBasic.Compatibility (the VB6 compatibility library), which is not to
' be had here: only the support members that ChromRep calls, done with plain WinForms.
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Private Const TwipsPerInch As Double = 1440

        ''' <summary>
        ''' The text of the item at index of a list or combo box; "" for an index that names no
        ''' item, such as the -1 of a list with nothing selected.
        ''' </summary>
        Public Function GetItemString(ByVal list As ListControl, ByVal index As Integer) As String
            Dim items As IList
            If TypeOf list Is ComboBox Then items = CType(list, ComboBox).Items Else items = CType(list, ListBox).Items
            If index < 0 Or index >= items.Count Then Return ""
            Return list.GetItemText(items(index))
        End Function

        ''' <summary>A copy of the array, of the same type and bounds.</summary>
        Public Function CopyArray(ByVal source As Array) As Array
            If source Is Nothing Then Return Nothing
            Return CType(source.Clone(), Array)
        End Function

        Public Function TwipsToPixelsX(ByVal twips As Double) As Double
            Return twips * DpiX() / TwipsPerInch
        End Function

        Public Function TwipsToPixelsY(ByVal twips As Double) As Double
            Return twips * DpiY() / TwipsPerInch
        End Function

        Public Function PixelsToTwipsX(ByVal pixels As Double) As Double
            Return pixels * TwipsPerInch / DpiX()
        End Function

        Public Function PixelsToTwipsY(ByVal pixels As Double) As Double
            Return pixels * TwipsPerInch / DpiY()
        End Function

        Private Function DpiX() As Double
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return g.DpiX
            End Using
        End Function

        Private Function DpiY() As Double
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return g.DpiY
            End Using
        End Function

    End Module

    ''' <summary>
    ''' A control array of radio buttons: each button is given its index, CheckedChanged of any of
    ''' them is raised as the array's, and For Each visits them in index order.
    ''' </summary>
    Public Class RadioButtonArray
        Inherits Component
        Implements ISupportInitialize, IEnumerable

        Private ReadOnly buttons As New SortedList(Of Short, RadioButton)

        Public Event CheckedChanged As EventHandler

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal button As RadioButton, ByVal index As Short)
            buttons(index) = button
            AddHandler button.CheckedChanged, AddressOf OnButtonCheckedChanged
        End Sub

        Public Function GetIndex(ByVal button As RadioButton) As Short
            Return buttons.Keys(buttons.IndexOfValue(button))
        End Function

        Private Sub OnButtonCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CheckedChanged(sender, e)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return buttons.Values.GetEnumerator()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
