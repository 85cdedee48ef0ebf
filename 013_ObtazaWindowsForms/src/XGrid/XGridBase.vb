Imports Xceed.Grid
Imports Obtaza.Windows.Forms.XGrid.Builder

Namespace XGrid

    ''' <summary>
    ''' The base of the application's list grids: bound once to a collection, with a fill column,
    ''' an optional summary row and a double-click hook.
    ''' </summary>
    Public Class XGridBase
        Inherits XGridControl

        Private _isReadOnly As Boolean = True
        Private _summaryRow As Xceed.Grid.SummaryRow
        Private _summaryFormat As String = String.Empty
        Private _cellDoubleClick As CellDoubleClickEventHandler

        ''' <summary>
        ''' The column that takes the width the other visible columns leave.
        ''' </summary>
        Protected _fillColumnName As String = String.Empty

        ''' <summary>
        ''' Set by a grid that sizes its columns itself: the fill column is then left alone.
        ''' </summary>
        Protected _disableAutoResize As Boolean

#Region " Properties "

        ''' <summary>
        ''' Gets or sets whether the user may edit the rows; set it before InitializeGrid.
        ''' </summary>
        Public Property IsReadOnly() As Boolean
            Get
                Return _isReadOnly
            End Get
            Set(ByVal value As Boolean)
                _isReadOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the current row when it is a data row, otherwise Nothing.
        ''' </summary>
        Public ReadOnly Property CurrentDataRow() As Xceed.Grid.DataRow
            Get
                Return TryCast(Me.CurrentRow, Xceed.Grid.DataRow)
            End Get
        End Property

        ''' <summary>
        ''' Gets the summary row made by InitializeSummaryRow.
        ''' </summary>
        Public ReadOnly Property SummaryRow() As Xceed.Grid.SummaryRow
            Get
                Return _summaryRow
            End Get
        End Property

#End Region

#Region " Building "

        ''' <summary>
        ''' Binds the grid to a (possibly empty) collection whose columns all start hidden and
        ''' take IsReadOnly, so a grid can open single columns for editing afterwards.
        ''' </summary>
        Public Sub InitializeGrid(ByVal dataSource As Object, ByVal fillColumnName As String)
            Me.BeginInit()
            Me.AutoCreateColumns = True
            Me.SetDataBinding(dataSource, String.Empty)
            Me.EndInit()
            HideAllColumns()
            For Each col As Column In Me.Columns
                col.ReadOnly = _isReadOnly
            Next
            ApplyVisualStyleSheet1()
            _fillColumnName = fillColumnName
        End Sub

        ''' <summary>
        ''' Adds a summary row at the foot of the grid; its cells take the given format.
        ''' </summary>
        Public Sub InitializeSummaryRow(ByVal formatSpecifier As String)
            _summaryRow = New Xceed.Grid.SummaryRow
            _summaryFormat = formatSpecifier
            Me.FixedFooterRows.Add(_summaryRow)
        End Sub

        ''' <summary>
        ''' Sets the statistic a summary cell shows: a total in the summary row's format unless
        ''' told otherwise.
        ''' </summary>
        Public Function FormatSummaryCell(ByVal fieldName As String, Optional ByVal formatSpecifier As String = "", Optional ByVal statFunction As StatFunction = StatFunction.Sum) As SummaryCell
            Dim cell As SummaryCell = CType(_summaryRow.Cells(fieldName), SummaryCell)
            cell.StatFunction = statFunction
            cell.FormatSpecifier = If(String.IsNullOrEmpty(formatSpecifier), _summaryFormat, formatSpecifier)
            Return cell
        End Function

        ''' <summary>
        ''' Calls the handler when the user double-clicks a data cell.
        ''' </summary>
        Public Sub SubscribeToCellDoubleClickEvent(ByVal handler As CellDoubleClickEventHandler)
            _cellDoubleClick = handler
            For Each cell As Cell In Me.DataRowTemplate.Cells
                RemoveHandler cell.DoubleClick, AddressOf DataCell_DoubleClick
                AddHandler cell.DoubleClick, AddressOf DataCell_DoubleClick
            Next
        End Sub

        Private Sub DataCell_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            If _cellDoubleClick IsNot Nothing Then _cellDoubleClick(sender, e)
        End Sub

#End Region

#Region " Refreshing "

        ''' <summary>
        ''' Shows another collection, keeping the current row where the key field allows it.
        ''' </summary>
        Public Sub RefreshGrid(ByVal dataSource As Object, ByVal keyFieldName As String)
            RefreshGrid(dataSource, keyFieldName, False)
        End Sub

        ''' <summary>
        ''' Shows another collection; selectFirstRow makes the first row current, otherwise the
        ''' row with the key of the current row stays current (none where the rows lack the key
        ''' field).
        ''' </summary>
        Public Sub RefreshGrid(ByVal dataSource As Object, ByVal keyFieldName As String, ByVal selectFirstRow As Boolean)
            Dim currentKey As Object = Nothing
            If Not selectFirstRow AndAlso keyFieldName <> String.Empty AndAlso IsCurrentRowDataRow() Then
                Dim keyCell As Cell = CurrentDataRow.Cells(keyFieldName)
                If keyCell IsNot Nothing Then currentKey = keyCell.Value
            End If

            Me.DataSource = dataSource
            If Not _disableAutoResize Then FillColumn(Me, _fillColumnName)

            If Me.DataRows.Count = 0 Then Exit Sub
            Me.CurrentRow = Me.DataRows(0)
            If currentKey Is Nothing Then Exit Sub
            For Each row As Xceed.Grid.DataRow In Me.DataRows
                If currentKey.Equals(row.Cells(keyFieldName).Value) Then
                    Me.CurrentRow = row
                    Exit For
                End If
            Next
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If Not _disableAutoResize Then FillColumn(Me, _fillColumnName)
        End Sub

#End Region

#Region " Helpers "

        Protected Sub CursorBusy()
            Me.Cursor = Cursors.WaitCursor
        End Sub

        Protected Sub CursorDefault()
            Me.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Shows the error to the user.
        ''' </summary>
        Protected Sub HandleError(ByVal ex As Exception)
            MyMessageBox.ErrorBox(ex.Message)
        End Sub

#End Region

    End Class

End Namespace
