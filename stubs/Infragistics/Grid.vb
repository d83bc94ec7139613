' Stand-in for the Infragistics grid control (UltraGrid), which no registry serves.
' UltraGrid shows the rows of its DataSource table in a WinForms DataGridView that it holds and
' keeps the per-cell state that the report controls set: text, alignment, colours and activation
' (Disabled and NoEdit cells cannot be edited). A cell with a value list and the DropDownList
' style is edited by choosing from a drop-down; closing it raises AfterCellListCloseUp while the
' choice is still only the cell's Text. Setting a cell's Value raises AfterCellUpdate: from code
' at once, from the user once the DataGridView has committed the edit. A key typed on an active
' cell starts its edit with that key; Enter commits an edit, Escape drops it. A fixed row stays
' in view as the column headers. PerformAction enters and leaves edit mode and copies the
' selected rows to the clipboard as tab-separated text.

Imports System.ComponentModel
Imports System.Data
Imports System.Text

Namespace Infragistics.Win

    ''' <summary>
    ''' Colours and text alignment of one cell or of a column's cells, kept in the DataGridView
    ''' style of that cell or column.
    ''' </summary>
    Public Class Appearance
        Private ReadOnly mStyle As Func(Of DataGridViewCellStyle)

        Friend Sub New(ByVal style As Func(Of DataGridViewCellStyle))
            mStyle = style
        End Sub

        Public Property BackColor() As Color
            Get
                Return mStyle().BackColor
            End Get
            Set(ByVal value As Color)
                mStyle().BackColor = value
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return mStyle().ForeColor
            End Get
            Set(ByVal value As Color)
                mStyle().ForeColor = value
            End Set
        End Property

        Public Property TextHAlign() As HAlign
            Get
                Select Case mStyle().Alignment
                    Case DataGridViewContentAlignment.MiddleRight
                        Return HAlign.Right
                    Case DataGridViewContentAlignment.MiddleCenter
                        Return HAlign.Center
                    Case Else
                        Return HAlign.Left
                End Select
            End Get
            Set(ByVal value As HAlign)
                Select Case value
                    Case HAlign.Right
                        mStyle().Alignment = DataGridViewContentAlignment.MiddleRight
                    Case HAlign.Center
                        mStyle().Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case Else
                        mStyle().Alignment = DataGridViewContentAlignment.MiddleLeft
                End Select
            End Set
        End Property
    End Class

    Public Class ValueList
        Public ReadOnly Property ValueListItems() As New ValueListItemsCollection
    End Class

    Public Class ValueListItem
        Public Property DataValue() As Object
        Public Property DisplayText() As String
    End Class

    Public Class ValueListItemsCollection
        Inherits List(Of ValueListItem)

        Public Overloads Sub Add(ByVal dataValue As Object, ByVal displayText As String)
            Add(New ValueListItem With {.DataValue = dataValue, .DisplayText = displayText})
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Friend WithEvents View As New DataGridView
        ' The drop-down that edits a cell with a value list, over that cell while its list is open.
        Private WithEvents mList As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
        Private mListCell As UltraGridCell
        Private mTable As DataTable
        Private ReadOnly mRows As New RowsCollection
        Private mSettingValue As Boolean
        ' Set when a typed key has started an edit here: the character it types is still to come.
        Private mTypedEdit As Boolean

        Public Event AfterCellUpdate As EventHandler(Of CellEventArgs)
        Public Event AfterCellListCloseUp As EventHandler(Of CellEventArgs)
        Public Event DoubleClickCell As EventHandler(Of DoubleClickCellEventArgs)

        Public Sub New()
            View.Dock = DockStyle.Fill
            View.AllowUserToAddRows = False
            View.AllowUserToDeleteRows = False
            ' Edits start as this class starts them: on a typed key, from PerformAction, or by a
            ' click on a cell with a value list.
            View.EditMode = DataGridViewEditMode.EditProgrammatically
            View.EnableHeadersVisualStyles = False
            Controls.Add(View)
            Controls.Add(mList)
            DisplayLayout = New UltraGridLayout(Me)
            Selected = New SelectedItems(Me)
        End Sub

        Public ReadOnly Property DisplayLayout() As UltraGridLayout
        Public ReadOnly Property Selected() As SelectedItems

        Public ReadOnly Property Rows() As RowsCollection
            Get
                Return mRows
            End Get
        End Property

        ''' <summary>
        ''' The table shown: one grid column per table column, captioned with its name, and one grid
        ''' row per table row. Values set later go back into the table.
        ''' </summary>
        Public Property DataSource() As Object
            Get
                Return mTable
            End Get
            Set(ByVal value As Object)
                If View.IsCurrentCellInEditMode Then View.CancelEdit()
                If mListCell IsNot Nothing Then CloseList(False)
                For Each row As UltraGridRow In mRows
                    row.Detached = True
                Next
                mRows.Clear()
                Selected.Rows.Clear()
                DisplayLayout.Bands(0).Columns.Clear()
                View.Rows.Clear()
                View.Columns.Clear()
                mTable = TryCast(value, DataTable)
                If mTable Is Nothing OrElse mTable.Columns.Count = 0 Then Return

                For Each column As DataColumn In mTable.Columns
                    Dim viewColumn As New DataGridViewTextBoxColumn With {
                        .HeaderText = column.ColumnName,
                        .SortMode = DataGridViewColumnSortMode.NotSortable}
                    View.Columns.Add(viewColumn)
                    DisplayLayout.Bands(0).Columns.Add(New UltraGridColumn(Me, viewColumn.Index, column.ColumnName))
                Next
                UpdateHeaders()
                If mTable.Rows.Count = 0 Then Return
                mSettingValue = True
                Try
                    View.Rows.Add(mTable.Rows.Count)
                    For i As Integer = 0 To mTable.Rows.Count - 1
                        mRows.Add(New UltraGridRow(Me, i))
                        For j As Integer = 0 To mTable.Columns.Count - 1
                            View.Rows(i).Cells(j).Value = mTable.Rows(i)(j)
                        Next
                    Next
                Finally
                    mSettingValue = False
                End Try
                ' No cell is active until the user picks one.
                View.CurrentCell = Nothing
            End Set
        End Property

        ''' <summary>
        ''' The cell that has the focus, if it can be activated (a Disabled cell cannot).
        ''' </summary>
        Public ReadOnly Property ActiveCell() As UltraGridCell
            Get
                Dim address As Point = View.CurrentCellAddress
                If address.Y < 0 OrElse address.X < 0 OrElse address.Y >= mRows.Count Then Return Nothing
                Dim cell As UltraGridCell = mRows(address.Y).Cells(address.X)
                If cell.Activation = Activation.Disabled Then Return Nothing
                Return cell
            End Get
        End Property

        ''' <summary>
        ''' Enters or leaves edit mode on the active cell, or copies the selected rows. An action
        ''' that this grid does not know does nothing and gives False.
        ''' </summary>
        Public Function PerformAction(ByVal action As UltraGridAction) As Boolean
            Select Case action
                Case UltraGridAction.EnterEditMode
                    Dim cell As UltraGridCell = ActiveCell
                    If cell Is Nothing OrElse cell.Activation <> Activation.AllowEdit OrElse cell.IsInEditMode Then Return False
                    If cell.HasList Then Return ShowList(cell)
                    Return View.BeginEdit(True)
                Case UltraGridAction.ExitEditMode
                    If mListCell IsNot Nothing Then Return CloseList(True)
                    Return View.IsCurrentCellInEditMode AndAlso View.EndEdit()
                Case UltraGridAction.Copy, UltraGridAction.CopyWithHeaders
                    Return CopySelectedRows(action = UltraGridAction.CopyWithHeaders)
            End Select
            Return False
        End Function

        Private Function CopySelectedRows(ByVal withHeaders As Boolean) As Boolean
            If Selected.Rows.Count = 0 Then Return False
            Dim text As New StringBuilder
            If withHeaders Then
                For Each column As UltraGridColumn In DisplayLayout.Bands(0).Columns
                    If column.Index > 0 Then text.Append(vbTab)
                    text.Append(column.Header.Caption)
                Next
                text.Append(vbCrLf)
            End If
            For Each row As UltraGridRow In Selected.Rows
                For Each cell As UltraGridCell In row.Cells
                    If cell.Column.Index > 0 Then text.Append(vbTab)
                    text.Append(cell.Text)
                Next
                text.Append(vbCrLf)
            Next
            Clipboard.SetText(text.ToString)
            Return True
        End Function

        ''' <summary>
        ''' A value set from code or chosen from a cell's list: stored and announced at once, so
        ''' that a handler can tell its own changes apart by a flag set around the assignment.
        ''' </summary>
        Friend Sub SetCellValue(ByVal cell As UltraGridCell, ByVal value As Object)
            SetViewValue(cell, value)
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
        End Sub

        Friend Sub SetViewValue(ByVal cell As UltraGridCell, ByVal value As Object)
            mSettingValue = True
            Try
                cell.ViewCell.Value = value
            Finally
                mSettingValue = False
            End Try
            StoreInTable(cell)
            If cell.Row.Fixed Then UpdateHeaders()
        End Sub

        ''' <summary>
        ''' A fixed row is shown in the DataGridView's column headers, which stay in view when it
        ''' scrolls (Mono's DataGridView scrolls frozen rows away); without one, the headers show
        ''' the column captions if the band shows them.
        ''' </summary>
        Friend Sub UpdateHeaders()
            Dim fixedRow As UltraGridRow = mRows.Find(Function(row) row.Fixed)
            View.ColumnHeadersVisible = fixedRow IsNot Nothing OrElse DisplayLayout.Bands(0).ColHeadersVisible
            For Each column As UltraGridColumn In DisplayLayout.Bands(0).Columns
                Dim header As DataGridViewColumnHeaderCell = column.ViewColumn.HeaderCell
                If fixedRow Is Nothing Then
                    header.Value = column.Header.Caption
                Else
                    header.Value = fixedRow.Cells(column.Index).Text
                    header.Style = fixedRow.Cells(column.Index).ViewCell.Style
                End If
            Next
        End Sub

        Private Sub StoreInTable(ByVal cell As UltraGridCell)
            Dim value As Object = cell.Value
            mTable.Rows(cell.Row.Index)(cell.Column.Index) = If(value Is Nothing, DBNull.Value, value)
        End Sub

        Private Function CellAt(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As UltraGridCell
            If rowIndex < 0 OrElse columnIndex < 0 OrElse rowIndex >= mRows.Count Then Return Nothing
            Return mRows(rowIndex).Cells(columnIndex)
        End Function

        ' A user's edit that changed the value is announced after the DataGridView has finished
        ' committing it, because the handlers may rebuild the whole grid.
        Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellValueChanged
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If mSettingValue OrElse cell Is Nothing OrElse Object.Equals(cell.Value, cell.OriginalValue) Then Return
            StoreInTable(cell)
            BeginInvoke(New Action(Sub() AnnounceEdit(cell)))
        End Sub

        ' The user goes on typing in the grid, even if a handler has shown a message meanwhile.
        Private Sub AnnounceEdit(ByVal cell As UltraGridCell)
            If cell.Row.Detached Then Return
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
            View.Focus()
        End Sub

        Private Sub View_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles View.CellBeginEdit
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell IsNot Nothing Then cell.KeepOriginalValue()
        End Sub

        Private Sub View_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles View.DataError
            e.ThrowException = False
        End Sub

        ''' <summary>
        ''' A character key on an active cell that is not being edited starts the edit before the
        ''' grid's KeyDown is raised, so that handlers find the cell in edit mode; the character
        ''' of the KeyPress that follows becomes the cell's new text.
        ''' </summary>
        Private Sub View_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles View.KeyDown
            mTypedEdit = False
            If Not View.IsCurrentCellInEditMode AndAlso IsCharacterKey(e) Then
                mTypedEdit = PerformAction(UltraGridAction.EnterEditMode) AndAlso View.IsCurrentCellInEditMode
            End If
            OnKeyDown(e)
        End Sub

        Private Shared Function IsCharacterKey(ByVal e As KeyEventArgs) As Boolean
            If e.Control OrElse e.Alt Then Return False
            Select Case e.KeyCode
                Case Keys.Space, Keys.D0 To Keys.D9, Keys.A To Keys.Z, Keys.NumPad0 To Keys.Divide,
                     Keys.OemSemicolon To Keys.Oemtilde, Keys.OemOpenBrackets To Keys.OemQuotes, Keys.OemBackslash
                    Return True
            End Select
            Return False
        End Function

        ' Where the DataGridView starts an edit on a keystroke itself (Mono's does, whatever its
        ' EditMode), it has already handed the character to the editor and mTypedEdit is not set.
        Private Sub View_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles View.KeyPress
            If Not mTypedEdit Then Return
            mTypedEdit = False
            Dim editor As TextBox = TryCast(View.EditingControl, TextBox)
            If editor Is Nothing OrElse Char.IsControl(e.KeyChar) Then Return
            editor.SelectedText = e.KeyChar
            e.Handled = True
        End Sub

        ' While a cell is edited, Enter commits the edit and Escape drops it; either way the cell
        ' stays active and the grid gets the focus back (Mono's DataGridView would leave it with
        ' the editor it discards on Escape).
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If View.IsCurrentCellInEditMode AndAlso (keyData = Keys.Enter OrElse keyData = Keys.Escape) Then
                If keyData = Keys.Enter Then View.EndEdit() Else View.CancelEdit()
                View.Focus()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Sub View_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellClick
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell IsNot Nothing AndAlso cell.HasList Then PerformAction(UltraGridAction.EnterEditMode)
        End Sub

        Private Sub View_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellDoubleClick
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell IsNot Nothing Then RaiseEvent DoubleClickCell(Me, New DoubleClickCellEventArgs(cell))
        End Sub

        ''' <summary>Opens the drop-down of the cell's value list over the cell.</summary>
        Private Function ShowList(ByVal cell As UltraGridCell) As Boolean
            cell.KeepOriginalValue()
            mList.Items.Clear()
            For Each item As ValueListItem In cell.ValueList.ValueListItems
                mList.Items.Add(item.DisplayText)
            Next
            mList.SelectedIndex = mList.Items.IndexOf(cell.Text)
            mList.Bounds = View.GetCellDisplayRectangle(cell.Column.Index, cell.Row.Index, False)
            mListCell = cell
            mList.Visible = True
            mList.BringToFront()
            mList.Focus()
            mList.DroppedDown = True
            Return True
        End Function

        Friend ReadOnly Property ListCell() As UltraGridCell
            Get
                Return mListCell
            End Get
        End Property

        Friend ReadOnly Property ListText() As String
            Get
                Return mList.Text
            End Get
        End Property

        Private Sub mList_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles mList.DropDownClosed
            Dim cell As UltraGridCell = mListCell
            If cell IsNot Nothing Then BeginInvoke(New Action(Sub() ListClosed(cell)))
        End Sub

        ''' <summary>
        ''' Raised while the choice is only in the list, so the cell's Text is the choice and its
        ''' Value and OriginalValue the value before; the choice then becomes the value unless a
        ''' handler cancelled it or gave the grid another table.
        ''' </summary>
        Private Sub ListClosed(ByVal cell As UltraGridCell)
            If mListCell IsNot cell Then Return
            RaiseEvent AfterCellListCloseUp(Me, New CellEventArgs(cell))
            If mListCell Is cell Then CloseList(True)
        End Sub

        ''' <summary>Hides the list, storing its choice as a user's edit when asked to.</summary>
        Friend Function CloseList(ByVal commit As Boolean) As Boolean
            Dim cell As UltraGridCell = mListCell
            mListCell = Nothing
            mList.Visible = False
            View.Focus()
            If commit AndAlso Not cell.Row.Detached AndAlso mList.Text <> cell.Text Then
                SetCellValue(cell, mList.Text)
            End If
            Return True
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraGridLayout
        Friend Sub New(ByVal grid As UltraGrid)
            Bands.Add(New UltraGridBand(grid))
            Override = New UltraGridOverride(grid)
        End Sub

        Public ReadOnly Property Bands() As New List(Of UltraGridBand)
        Public ReadOnly Property ValueLists() As New ValueListsCollection
        Public ReadOnly Property Override() As UltraGridOverride
        Public Property UseFixedHeaders() As Boolean
    End Class

    Public Class UltraGridOverride
        Private ReadOnly mGrid As UltraGrid
        Private mCellClickAction As CellClickAction
        Private mRowSelectors As DefaultableBoolean

        Friend Sub New(ByVal grid As UltraGrid)
            mGrid = grid
        End Sub

        Public Property AllowMultiCellOperations() As AllowMultiCellOperation

        Public Property CellClickAction() As CellClickAction
            Get
                Return mCellClickAction
            End Get
            Set(ByVal value As CellClickAction)
                mCellClickAction = value
                mGrid.View.SelectionMode = DataGridViewSelectionMode.CellSelect
            End Set
        End Property

        Public Property RowSelectors() As DefaultableBoolean
            Get
                Return mRowSelectors
            End Get
            Set(ByVal value As DefaultableBoolean)
                mRowSelectors = value
                mGrid.View.RowHeadersVisible = False
            End Set
        End Property
    End Class

    Public Class ValueListsCollection
        Private ReadOnly mLists As New Dictionary(Of String, ValueList)

        Public Function Exists(ByVal key As String) As Boolean
            Return mLists.ContainsKey(key)
        End Function

        Default Public ReadOnly Property Item(ByVal key As String) As ValueList
            Get
                Return mLists(key)
            End Get
        End Property

        Public Function Add(ByVal key As String) As ValueList
            Dim list As New ValueList
            mLists.Add(key, list)
            Return list
        End Function
    End Class

    Public Class UltraGridBand
        Private ReadOnly mGrid As UltraGrid
        Private mColHeadersVisible As Boolean = True

        Friend Sub New(ByVal grid As UltraGrid)
            mGrid = grid
        End Sub

        Public ReadOnly Property Columns() As New List(Of UltraGridColumn)

        Public Property ColHeadersVisible() As Boolean
            Get
                Return mColHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                mColHeadersVisible = value
                mGrid.UpdateHeaders()
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Private ReadOnly mGrid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid, ByVal index As Integer, ByVal caption As String)
            mGrid = grid
            Me.Index = index
            Header = New ColumnHeader(Me, caption)
            CellAppearance = New Appearance(Function() ViewColumn.DefaultCellStyle)
        End Sub

        Public ReadOnly Property Index() As Integer
        Public ReadOnly Property Header() As ColumnHeader
        Public ReadOnly Property CellAppearance() As Appearance
        Public Property ButtonDisplayStyle() As ButtonDisplayStyle

        Friend ReadOnly Property ViewColumn() As DataGridViewColumn
            Get
                Return mGrid.View.Columns(Index)
            End Get
        End Property

        Public Property Width() As Integer
            Get
                Return ViewColumn.Width
            End Get
            Set(ByVal value As Integer)
                ViewColumn.Width = value
            End Set
        End Property

        ''' <summary>
        ''' The width that shows the longest text of this column's cells (and its caption too when
        ''' asked), with the cell padding.
        ''' </summary>
        Public Function CalculateAutoResizeWidth(ByVal type As PerformAutoSizeType, ByVal includeHeader As Boolean) As Integer
            Dim font As Font = mGrid.View.DefaultCellStyle.Font
            Dim width As Integer = 0
            If includeHeader Then width = TextRenderer.MeasureText(Header.Caption, font).Width
            For Each row As UltraGridRow In mGrid.Rows
                width = Math.Max(width, TextRenderer.MeasureText(row.Cells(Index).Text, font).Width)
            Next
            Return width + 8
        End Function
    End Class

    Public Class ColumnHeader
        Private ReadOnly mColumn As UltraGridColumn

        Friend Sub New(ByVal column As UltraGridColumn, ByVal caption As String)
            mColumn = column
            Me.Caption = caption
        End Sub

        ''' <summary>The name of the table column shown.</summary>
        Public ReadOnly Property Caption() As String

        ''' <summary>A fixed column stays in view when the grid scrolls sideways.</summary>
        Public Property Fixed() As Boolean
            Get
                Return mColumn.ViewColumn.Frozen
            End Get
            Set(ByVal value As Boolean)
                mColumn.ViewColumn.Frozen = value
            End Set
        End Property
    End Class

    Public Class RowsCollection
        Inherits List(Of UltraGridRow)

        Public ReadOnly Property All() As UltraGridRow()
            Get
                Return ToArray()
            End Get
        End Property
    End Class

    Public Class UltraGridRow
        Friend ReadOnly Grid As UltraGrid
        ' Set when the grid is given another table: the row and its cells no longer show anything.
        Friend Detached As Boolean
        Private mFixed As Boolean

        Friend Sub New(ByVal grid As UltraGrid, ByVal index As Integer)
            Me.Grid = grid
            Me.Index = index
            Dim columns As List(Of UltraGridColumn) = grid.DisplayLayout.Bands(0).Columns
            Dim cells(columns.Count - 1) As UltraGridCell
            For i As Integer = 0 To columns.Count - 1
                cells(i) = New UltraGridCell(Me, columns(i))
            Next
            Me.Cells = cells
        End Sub

        Public ReadOnly Property Index() As Integer
        Public ReadOnly Property Cells() As UltraGridCell()

        ''' <summary>A fixed row stays in view when the grid scrolls down: see UltraGrid.UpdateHeaders.</summary>
        Public Property Fixed() As Boolean
            Get
                Return mFixed
            End Get
            Set(ByVal value As Boolean)
                mFixed = value
                Grid.View.Rows(Index).Visible = Not value
                Grid.UpdateHeaders()
            End Set
        End Property
    End Class

    Public Class UltraGridCell
        Private mActivation As Activation
        Private mValueList As ValueList
        Private mStyle As ColumnStyle
        Private mOriginalValue As Object
        Private mHasOriginalValue As Boolean

        Friend Sub New(ByVal row As UltraGridRow, ByVal column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
            Appearance = New Appearance(Function() ViewCell.Style)
        End Sub

        Public ReadOnly Property Row() As UltraGridRow
        Public ReadOnly Property Column() As UltraGridColumn
        Public ReadOnly Property Appearance() As Appearance

        Friend ReadOnly Property ViewCell() As DataGridViewCell
            Get
                Return Row.Grid.View.Rows(Row.Index).Cells(Column.Index)
            End Get
        End Property

        Public Property Value() As Object
            Get
                Return ViewCell.Value
            End Get
            Set(ByVal value As Object)
                Row.Grid.SetCellValue(Me, value)
            End Set
        End Property

        ''' <summary>The text shown: the editor's or the list's text while the cell is being edited.</summary>
        Public ReadOnly Property Text() As String
            Get
                If Row.Grid.ListCell Is Me Then Return Row.Grid.ListText
                If IsInEditMode AndAlso Row.Grid.View.EditingControl IsNot Nothing Then Return Row.Grid.View.EditingControl.Text
                Return Convert.ToString(Value)
            End Get
        End Property

        ''' <summary>The value the cell had when its last edit began.</summary>
        Public ReadOnly Property OriginalValue() As Object
            Get
                Return If(mHasOriginalValue, mOriginalValue, Value)
            End Get
        End Property

        Friend Sub KeepOriginalValue()
            mOriginalValue = Value
            mHasOriginalValue = True
        End Sub

        ''' <summary>Drops the edit in progress and puts the original value back.</summary>
        Public Sub CancelUpdate()
            If Row.Grid.ListCell Is Me Then Row.Grid.CloseList(False)
            If IsInEditMode Then Row.Grid.View.CancelEdit()
            If Not Object.Equals(Value, OriginalValue) Then Row.Grid.SetViewValue(Me, OriginalValue)
        End Sub

        Public ReadOnly Property IsInEditMode() As Boolean
            Get
                Dim view As DataGridView = Row.Grid.View
                If Row.Grid.ListCell Is Me Then Return True
                Return Not Row.Detached AndAlso view.IsCurrentCellInEditMode AndAlso
                    view.CurrentCellAddress = New Point(Column.Index, Row.Index)
            End Get
        End Property

        Public Property Activation() As Activation
            Get
                Return mActivation
            End Get
            Set(ByVal value As Activation)
                mActivation = value
                UpdateReadOnly()
            End Set
        End Property

        ''' <summary>A cell with a value list and the DropDownList style is edited through its list.</summary>
        Public Property ValueList() As ValueList
            Get
                Return mValueList
            End Get
            Set(ByVal value As ValueList)
                mValueList = value
                UpdateReadOnly()
            End Set
        End Property

        Public Property Style() As ColumnStyle
            Get
                Return mStyle
            End Get
            Set(ByVal value As ColumnStyle)
                mStyle = value
                UpdateReadOnly()
            End Set
        End Property

        Friend ReadOnly Property HasList() As Boolean
            Get
                Return mValueList IsNot Nothing AndAlso mStyle = ColumnStyle.DropDownList
            End Get
        End Property

        ' The DataGridView's own text editor serves only editable cells without a list.
        Private Sub UpdateReadOnly()
            ViewCell.ReadOnly = mActivation <> Activation.AllowEdit OrElse HasList
        End Sub
    End Class

    Public Class SelectedItems
        Private ReadOnly mGrid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            mGrid = grid
        End Sub

        ''' <summary>The rows that Copy and CopyWithHeaders put on the clipboard, in this order.</summary>
        Public ReadOnly Property Rows() As New List(Of UltraGridRow)

        ''' <summary>The cells selected in the grid.</summary>
        Public ReadOnly Property Cells() As List(Of UltraGridCell)
            Get
                Dim selection As New List(Of UltraGridCell)
                For Each viewCell As DataGridViewCell In mGrid.View.SelectedCells
                    If viewCell.RowIndex >= 0 AndAlso viewCell.RowIndex < mGrid.Rows.Count Then
                        selection.Add(mGrid.Rows(viewCell.RowIndex).Cells(viewCell.ColumnIndex))
                    End If
                Next
                Return selection
            End Get
        End Property
    End Class

    Public Class CellEventArgs
        Inherits EventArgs

        Public Sub New(ByVal cell As UltraGridCell)
            Me.Cell = cell
        End Sub

        Public ReadOnly Property Cell() As UltraGridCell
    End Class

    Public Class DoubleClickCellEventArgs
        Inherits CellEventArgs

        Public Sub New(ByVal cell As UltraGridCell)
            MyBase.New(cell)
        End Sub
    End Class

End Namespace
