' Builds a SQL WHERE clause and ORDER BY clause from a set of QueryField definitions that the
' caller supplies through QueryFields before the form loads. The user picks a field, an operator
' and one or two values, and leaving a value box adds a copied QueryField to an ordered list. Each
' addition rebuilds the SQL text and a readable display text from the whole list. The AND and OR
' buttons set the join word on the last criterion and reopen the inputs, and the sort side works
' the same way with a sort direction. After the dialog closes, the caller reads WhereClause,
' OrderClause, HasFilter and DisplayCriteria; InitializeForm builds the True/False list that
' boolean fields bind to.
Imports Obtaza.Data.Core
Imports System.Data.SqlClient
Imports System.Globalization
Public Class QueryBuilder
    Inherits Obtaza.Windows.Forms.BaseForm

    Public Event ValueItemsRequired(ByVal sender As Object, _
                                     ByVal e As QueryFieldSelectedEventArgs)
    ''' <summary>
    ''' SQL text beginning with "WHERE", rebuilt in full from _oSelectedFields by RefreshCriteria;
    ''' it stays empty until the first criterion and becomes "WHERE 1=1" on OK if still empty.
    ''' </summary>
    Private _whereClause As String = String.Empty
    ''' <summary>
    ''' "ORDER BY ..." text rebuilt in full from _oOrderFields by RefreshSortClause; it stays empty
    ''' when no sort column was added.
    ''' </summary>
    Private _orderClause As String = String.Empty
    ''' <summary>
    ''' Set only in btnOK_Click: True when the user built at least one criterion, False when OK
    ''' substituted "WHERE 1=1".
    ''' </summary>
    Private _hasFilter As Boolean = False
    ''' <summary>
    ''' Criteria in the order they were added; each item's FilterCondition is the AND/OR placed
    ''' between it and the next item, so order matters.
    ''' </summary>
    Private _oSelectedFields As New ArrayList
    ''' <summary>
    ''' Sort columns in the order they were added, each a copy carrying its own SortType.
    ''' </summary>
    Private _oOrderFields As New ArrayList
    ''' <summary>
    ''' Field definitions supplied by the caller; they must be set before Load, because
    ''' PopulateOrderCombo enumerates them.
    ''' </summary>
    Private _fields As Obtaza.Data.Core.QueryFieldsCollection
    ''' <summary>
    ''' Fixed list for boolean fields, with True keyed "1" and False keyed "0"; it is Nothing until
    ''' InitializeForm runs.
    ''' </summary>
    Private _booleanValueItems As Obtaza.Data.Core.DataValueItemsCollection

    Public Property QueryFields() As QueryFieldsCollection
        Get
            Return _fields
        End Get
        Set(ByVal Value As QueryFieldsCollection)
            _fields = Value
        End Set
    End Property
    Public ReadOnly Property WhereClause() As String
        Get
            Return _whereClause
        End Get
    End Property
    Public ReadOnly Property HasFilter() As Boolean
        Get
            Return _hasFilter
        End Get
    End Property

    Public ReadOnly Property OrderClause() As String
        Get
            Return _orderClause
        End Get
    End Property

    ''' <summary>
    ''' Returns the readable version built with display names and raw value text, not the SQL in
    ''' WhereClause.
    ''' </summary>
    Public ReadOnly Property DisplayCriteria() As String
        Get
            Return txtWhereClause.Text
        End Get
    End Property
    ''' <summary>
    ''' Nothing in this class calls this, so the owner must call it before a boolean field can be
    ''' chosen, because cboFields_SelectedIndexChanged reads _booleanValueItems.
    ''' </summary>
    Public Sub InitializeForm()

        MyBase.InitializeForm(True)
        Me.FormMode = FormDisplayMode.View

        _booleanValueItems = New Obtaza.Data.Core.DataValueItemsCollection
        _booleanValueItems.Add(New Obtaza.Data.Core.DataValueItem("True", "1", True))
        _booleanValueItems.Add(New Obtaza.Data.Core.DataValueItem("False", "0"))

    End Sub
    ''' <summary>
    ''' Returns a new collection on each call, holding the criteria in the order they were added; it
    ''' is empty when none exist or after Clear.
    ''' </summary>
    Public ReadOnly Property SelectedQueryFields() As QueryFieldsCollection
        Get
            Dim foundfields As New QueryFieldsCollection
            If _oSelectedFields.Count > 0 Then
                For Each qrField As QueryField In _oSelectedFields
                    foundfields.Add(qrField)
                Next
            End If
            Return foundfields
        End Get
    End Property
    ''' <summary>
    ''' Fills the four combos, then disables the join buttons because no criterion or sort column
    ''' exists yet; only ApplicationException is caught, and Finally restores the cursor either way.
    ''' </summary>
    Private Sub QueryBuilder_Load(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor

        Try

            PopulateFieldsCombo()
            PopulateOperatorCombo()
            PopulateOrderCombo()
            PopulateSortTypeCombo()
            Me.cboFields.Focus()
            Me.btnAND.Enabled = False
            Me.btnOR.Enabled = False
            Me.btnANDOrderClause.Enabled = False

        Catch ae As ApplicationException
            Me.HandleError(ae)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Binds copies rather than _fields itself, because two combos bound to the same list on one
    ''' form share a binding position, and picking a sort field would then also change cboFields.
    ''' </summary>
    Private Sub PopulateOrderCombo()
        Dim fields As New QueryFieldsCollection
        For Each field As QueryField In _fields
            fields.Add(field.Copy())
        Next
        ' Clearing DataSource first drops any earlier binding before the new list is attached.
        Me.cboOrderFields.DataSource = Nothing
        Me.cboOrderFields.DataSource = fields
        Me.cboOrderFields.DisplayMember = "DisplayName"
        Me.cboOrderFields.ValueMember = "FieldName"
        Me.cboOrderFields.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Each entry's FieldName ("ASC" or "DESC") is what cboSortType_Validated reads through
    ''' SelectedValue and writes into the ORDER BY text.
    ''' </summary>
    Private Sub PopulateSortTypeCombo()
        Dim fields As New QueryFieldsCollection
        fields.Add(New QueryField("ASC", "ASCENDING", GetType(System.String)))
        fields.Add(New QueryField("DESC", "DESCENDING", GetType(System.String)))
        Me.cboSortType.DataSource = fields
        Me.cboSortType.DisplayMember = "DisplayName"
        Me.cboSortType.ValueMember = "FieldName"
        Me.cboSortType.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Index -1 leaves no field selected, so the selection handler sees Nothing and returns without
    ''' binding values.
    ''' </summary>
    Private Sub PopulateFieldsCombo()
        Me.cboFields.DataSource = Nothing
        Me.cboFields.DataSource = _fields
        Me.cboFields.DisplayMember = "DisplayName"
        Me.cboFields.ValueMember = "FieldName"
        Me.cboFields.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' FieldName holds the SQL operator text that is copied into each criterion; setting index 0
    ''' makes "=" the default and fires cboOperator_SelectedIndexChanged, which hides the BETWEEN
    ''' panel.
    ''' </summary>
    Private Sub PopulateOperatorCombo()
        Dim fields As New QueryFieldsCollection
        fields.Add(New QueryField("=", "=", GetType(System.String)))
        fields.Add(New QueryField("<", "<", GetType(System.String)))
        fields.Add(New QueryField("<=", "<=", GetType(System.String)))
        fields.Add(New QueryField(">", ">", GetType(System.String)))
        fields.Add(New QueryField(">=", ">=", GetType(System.String)))
        fields.Add(New QueryField("<>", "<>", GetType(System.String)))
        fields.Add(New QueryField("LIKE", "LIKE", GetType(System.String)))
        fields.Add(New QueryField("BETWEEN", "BETWEEN", GetType(System.String)))
        Me.cboOperator.Items.Clear()
        Me.cboOperator.DataSource = fields
        Me.cboOperator.DisplayMember = "DisplayName"
        Me.cboOperator.ValueMember = "FieldName"
        Me.cboOperator.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Rebinds the value boxes for the chosen field: boolean fields get the fixed True/False list,
    ''' fields with value items get a list read from the database, and all other fields get free
    ''' text.
    ''' </summary>
    Private Sub cboFields_SelectedIndexChanged(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles cboFields.SelectedIndexChanged
        Dim qf As QueryField
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.cboValue1.DataSource = Nothing
            Me.cboValue2.DataSource = Nothing
            Me.cboValue1.DropDownStyle = ComboBoxStyle.DropDown
            qf = CType(Me.cboFields.SelectedItem, QueryField)
            ' Exit Sub inside Try still runs Finally, so the cursor is restored even when the
            ' selection is cleared.
            If qf Is Nothing Then Exit Sub

            'Bind values here, if needed
            If qf.DataType Is GetType(System.Boolean) Then
                Me.cboValue1.DataSource = _booleanValueItems
                Me.cboValue1.DisplayMember = "ItemText"
                Me.cboValue1.ValueMember = "ItemKey"

                ' Preselects True (key "1") so a boolean criterion has a value without the user
                ' opening the list.
                Me.cboValue1.SelectedValue = _booleanValueItems.Item(0).ItemKey
                Me.cboValue1.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                If qf.HasValueItems Then
                    ' DropDownList limits input to listed items, which TranslateFieldValue depends
                    ' on, because it reads SelectedItem as a DataValueItem for these fields.
                    Me.cboValue1.DropDownStyle = ComboBoxStyle.DropDownList
                    ' Runs the field's query each time this field is picked; nothing is cached.
                    Me.cboValue1.DataSource = Me.GetValueItems(qf)
                    Me.cboValue1.DisplayMember = "ItemText"
                    Me.cboValue1.ValueMember = "ItemKey"
                End If
            End If

        Catch ae As ApplicationException
            Me.HandleError(ae)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Runs field.ValueItemSql as plain text and turns each row into a DataValueItem. The query
    ''' must return columns named ItemText and ItemKey: ItemText is converted with CStr and ItemKey
    ''' is kept as returned. A query with no rows gives an empty collection.
    ''' </summary>
    Private Function GetValueItems(ByVal field As QueryField) As DataValueItemsCollection
        Dim cmd As SqlCommand
        Dim items As New DataValueItemsCollection
        Dim reader As SqlDataReader

        Dim cn As New SqlConnection(Application.DataServer.ConnectionString)
        cn.Open()

        cmd = New SqlCommand
        cmd.CommandText = field.ValueItemSql
        cmd.Connection = cn
        cmd.CommandType = CommandType.Text

        reader = cmd.ExecuteReader

        If reader.HasRows Then
            While reader.Read
                items.Add(New DataValueItem(CStr(reader.Item("ItemText")), reader.Item("ItemKey")))
            End While
        End If

        reader.Close()
        cn.Close()
        Return items
    End Function
    ''' <summary>
    ''' Shows panelBetween only for BETWEEN and hides it for every other operator, including when
    ''' the operator resets to "=".
    ''' </summary>
    Private Sub cboOperator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOperator.SelectedIndexChanged
        Dim field As QueryField
        Me.Cursor = Cursors.WaitCursor
        Try
            field = CType(Me.cboOperator.SelectedItem, QueryField)
            If field Is Nothing Then Exit Sub

            Me.panelBetween.Visible = False

            If field.FieldName = "BETWEEN" Then
                Me.panelBetween.Visible = True
            End If

        Catch ae As ApplicationException
            Me.HandleError(ae)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Runs the Clear logic first so WhereClause, OrderClause and DisplayCriteria read empty after
    ''' a cancel; HasFilter keeps its earlier value.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click
        btnClear_Click(btnClear, e)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    ''' <summary>
    ''' Discards all criteria and sort columns by replacing the lists, empties both texts, and
    ''' reopens both input groups, which also disables the AND, OR and sort-join buttons.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles btnClear.Click
        _whereClause = String.Empty
        _orderClause = String.Empty
        _oOrderFields = New ArrayList
        _oSelectedFields = New ArrayList
        Me.txtOrder.Text = String.Empty
        Me.txtWhereClause.Text = String.Empty
        ResetSelection()
        ResetSortSelection()
        EnableDisableSortCriteria(True)
        EnableDisableCriteria(True)
        Me.cboFields.Focus()

    End Sub
    ''' <summary>
    ''' Setting cboFields to -1 fires its handler, which clears the value bindings and exits on
    ''' Nothing; resetting the operator to index 0 hides the BETWEEN panel.
    ''' </summary>
    Private Sub ResetSelection()
        Me.cboFields.Focus()
        Me.cboFields.SelectedIndex = -1
        Me.cboOperator.SelectedIndex = 0
        Me.cboValue1.DataSource = Nothing
        Me.cboValue2.DataSource = Nothing
        Me.cboValue1.Text = ""
        Me.cboValue2.Text = ""
    End Sub
    Private Sub ResetSortSelection()
        Me.cboOrderFields.Focus()
        Me.cboOrderFields.SelectedIndex = -1
        Me.cboSortType.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Rebuilds both texts from scratch on every call. fv carries the previous criterion's
    ''' FilterCondition, so a join word appears only once another criterion follows it. Example: Age
    ''' &gt; 30 marked "AND", then Name = 'Bob', gives "WHERE (Age &gt; 30) AND (Name = 'Bob')".
    ''' </summary>
    Private Sub RefreshCriteria()
        Dim i As Integer
        Dim fv As String = String.Empty
        Me.txtWhereClause.Text = String.Empty
        _whereClause = String.Empty
        i = 0

        For Each field As QueryField In _oSelectedFields
            If i = 0 Then
                ' An empty SecondValue marks a single-value criterion; otherwise the BETWEEN form
                ' is used, and the display text wraps the pair in extra parentheses that the SQL
                ' omits, as in "(Price BETWEEN 10 AND 20)".
                If field.SecondValue.ToString = String.Empty Then
                    Me.txtWhereClause.Text = String.Format("({0} {1} {2})", _
                                                           field.DisplayName, _
                                                            field.SelectedOperator, _
                                                            field.FirstValue.ToString)
                    _whereClause = String.Format("WHERE ({0} {1} {2})", _
                                                 field.FieldName, _
                                                 field.SelectedOperator, _
                                                 field.FirstValue.FormattedValue)
                Else
                    Me.txtWhereClause.Text = String.Format("({0} {1} ({2} AND {3}))", _
                                               field.DisplayName, _
                                               field.SelectedOperator, _
                                               field.FirstValue.ToString, _
                                               field.SecondValue.ToString)
                    _whereClause = String.Format("WHERE ({0} {1} {2} AND {3})", _
                                               field.FieldName, _
                                               field.SelectedOperator, _
                                               field.FirstValue.FormattedValue, _
                                               field.SecondValue.FormattedValue)
                End If
                ' Kept as the join word for the next criterion; the last criterion's
                ' FilterCondition is never written.
                fv = field.FilterCondition
            Else
                If field.SecondValue.ToString = String.Empty Then
                    Me.txtWhereClause.Text = String.Format("{0} {1} ({2} {3} {4})", _
                                                Me.txtWhereClause.Text, _
                                                fv, _
                                                field.DisplayName, _
                                                field.SelectedOperator, _
                                                field.FirstValue.ToString)
                    _whereClause = String.Format("{0} {1} ({2} {3} {4})", _
                                                _whereClause, _
                                                fv, _
                                                field.FieldName, _
                                                field.SelectedOperator, _
                                                field.FirstValue.FormattedValue)
                Else
                    Me.txtWhereClause.Text = String.Format("{0} {1} ({2} {3} ({4} AND {5}))", _
                                                Me.txtWhereClause.Text, _
                                                fv, _
                                                field.DisplayName, _
                                                field.SelectedOperator, _
                                                field.FirstValue.ToString, _
                                                field.SecondValue.ToString)
                    _whereClause = String.Format("{0} {1} ({2} {3} {4} AND {5})", _
                                                _whereClause, _
                                                fv, _
                                                field.FieldName, _
                                                field.SelectedOperator, _
                                                field.FirstValue.FormattedValue, _
                                                field.SecondValue.FormattedValue)
                End If
                fv = field.FilterCondition
            End If
            i += 1
        Next
        ' Locks the criterion inputs and enables AND/OR, so the user must pick a join word before
        ' entering another criterion.
        EnableDisableCriteria(False)
    End Sub
    ''' <summary>
    ''' Joins the sort columns with commas in the order they were added; Name ASC then Age DESC
    ''' gives "ORDER BY Name ASC,Age DESC" and the display text "(Name ASC),(Age DESC)".
    ''' </summary>
    Private Sub RefreshSortClause()
        Dim i As Integer
        Me.txtOrder.Text = String.Empty
        _orderClause = String.Empty
        i = 0

        For Each field As QueryField In _oOrderFields
            If i = 0 Then
                Me.txtOrder.Text = String.Format("({0} {1})", _
                                                 field.DisplayName, _
                                                  field.SortType)
                _orderClause = String.Format("ORDER BY {0} {1}", _
                                           field.FieldName, _
                                           field.SortType)
            Else
                Me.txtOrder.Text = String.Format("{0},({1} {2})", _
                                           Me.txtOrder.Text, _
                                           field.DisplayName, _
                                           field.SortType)
                _orderClause = String.Format("{0},{1} {2}", _
                                           _orderClause, _
                                           field.FieldName, _
                                           field.SortType)
            End If
            i += 1
        Next

        ' Locks the sort inputs and enables the button that reopens them for another column.
        EnableDisableSortCriteria(False)
    End Sub
    ''' <summary>
    ''' Reads the key of the selected list item; string fields get it wrapped in single quotes, and
    ''' other types return it unchanged. With nothing selected, valueItem is Nothing and the ItemKey
    ''' access throws, which the Validated handlers turn into a message box.
    ''' </summary>
    Private Function GetValueItemKey(ByVal field As QueryField, _
                                        ByVal valueCombo As ComboBox) As Object

        Dim valueItem As DataValueItem = CType(valueCombo.SelectedItem, DataValueItem)
        ' String values get quotes wrapped around the item key, without doubling embedded
        ' quotes.
        If field.DataType Is GetType(System.String) Then
            Return String.Format("'{0}'", valueItem.ItemKey)
        Else
            Return valueItem.ItemKey
        End If

    End Function
    ''' <summary>
    ''' Turns the text or item in a value box into a SQL literal according to the field's type. The
    ''' boolean check comes first, so boolean fields use the "1"/"0" key even if they also have
    ''' value items. Parse failures throw, and the calling handlers report them without adding a
    ''' criterion.
    ''' </summary>
    Private Function TranslateFieldValue(ByVal field As QueryField, ByVal valueCombo As ComboBox) As Object

        If field.DataType Is GetType(System.Boolean) Then
            Dim valueItem As DataValueItem = CType(valueCombo.SelectedItem, DataValueItem)
            Dim k As String = valueItem.ItemKey
            Return k
        End If
        If field.HasValueItems Then
            TranslateFieldValue = GetValueItemKey(field, valueCombo)
        ElseIf field.DataType Is GetType(System.String) Then


            If field.SelectedOperator = "LIKE" Then
                ' Embedded quotes are doubled, so O'Brien becomes 'O''Brien'.
                TranslateFieldValue = String.Format("'{0}'", valueCombo.Text.Replace("'", "''"))
            Else
                TranslateFieldValue = String.Format("'{0}'", valueCombo.Text.Replace("'", "''"))
            End If

        ElseIf field.DataType Is GetType(System.DateTime) Then
            'Renderer with quotes.
            Dim d As DateTime = DateTime.Parse(valueCombo.Text)
            ' Parsed with the current culture and written as a quoted year-month-day value with
            ' the time of day dropped.
            TranslateFieldValue = String.Format("'{0}'", d.ToString("yyyy-MM-dd"))
        Else
            ' Accepts current-culture separators and writes invariant output; under de-DE the
            ' input "1.234,5" becomes 1234.5.
            Dim number As Decimal = Decimal.Parse(valueCombo.Text.Trim(), _
                                                  NumberStyles.Float Or NumberStyles.AllowThousands, _
                                                  CultureInfo.CurrentCulture)
            TranslateFieldValue = number.ToString(CultureInfo.InvariantCulture)
        End If

    End Function
    ''' <summary>
    ''' Keeps the criterion inputs and the AND/OR buttons in opposite states, so the form is either
    ''' taking a criterion or waiting for a join word.
    ''' </summary>
    Private Sub EnableDisableCriteria(ByVal enable As Boolean)

        Me.cboFields.Enabled = enable
        Me.cboOperator.Enabled = enable
        Me.cboValue1.Enabled = enable
        Me.cboValue2.Enabled = enable
        Me.btnAND.Enabled = Not enable
        Me.btnOR.Enabled = Not enable

        Me.btnAND.Focus()

    End Sub
    ''' <summary>
    ''' The sort inputs and the sort-join button are likewise kept in opposite states.
    ''' </summary>
    Private Sub EnableDisableSortCriteria(ByVal enable As Boolean)

        Me.cboSortType.Enabled = enable
        Me.cboOrderFields.Enabled = enable
        Me.btnANDOrderClause.Enabled = Not enable

        Me.btnANDOrderClause.Focus()

    End Sub
    ''' <summary>
    ''' The button is enabled only after RefreshCriteria adds a criterion, so the list has at least
    ''' one item here. The "AND" shows in the text only once the next criterion is added.
    ''' </summary>
    Private Sub btnAND_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnAND.Click
        Dim qf As QueryField = CType(_oSelectedFields(_oSelectedFields.Count - 1), QueryField)
        qf.FilterCondition = "AND"
        EnableDisableCriteria(True)
        ResetSelection()
    End Sub
    ''' <summary>
    ''' Mirrors btnAND_Click with "OR" as the join to the next criterion.
    ''' </summary>
    Private Sub btnOR_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnOR.Click
        Dim qf As QueryField = CType(_oSelectedFields(_oSelectedFields.Count - 1), QueryField)
        qf.FilterCondition = "OR"
        EnableDisableCriteria(True)
        ResetSelection()
    End Sub

    ''' <summary>
    ''' Fires when focus leaves the first value box and adds a single-value criterion; BETWEEN is
    ''' left to cboValue2_Validated, and a blank box adds nothing. Copying the field leaves the
    ''' entry in _fields untouched, so one field can appear in several criteria.
    ''' </summary>
    Private Sub cboValue1_Validated(ByVal sender As Object, _
                         ByVal e As System.EventArgs) Handles cboValue1.Validated

        Dim newField As QueryField
        Try
            Dim selectedField As QueryField = CType(Me.cboFields.SelectedItem, QueryField) 'The selected field used to build the criteria
            Dim selectedOperator As QueryField = CType(Me.cboOperator.SelectedItem, QueryField) 'The operator to use for the selected field
            If selectedField Is Nothing Then Exit Sub
            If selectedOperator.FieldName = "BETWEEN" Then Exit Sub
            If Me.cboValue1.Text.Trim = String.Empty Then Exit Sub
            newField = CType(selectedField.Copy, QueryField)
            newField.SelectedOperator = selectedOperator.FieldName
            ' ValueAsText keeps the raw input, while FormattedValue holds the SQL literal used in
            ' _whereClause.
            newField.FirstValue.ValueAsText = Me.cboValue1.Text
            newField.FirstValue.FormattedValue = Me.TranslateFieldValue(selectedField, Me.cboValue1)

            _oSelectedFields.Add(newField)
            RefreshCriteria()
            ResetSelection()
        Catch ex As Exception
            ' Any failure, including a value that will not parse, shows a message box, and the
            ' list is left unchanged.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, My.Application.Info.ProductName)
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Fires when focus leaves the second value box and adds a two-value criterion, translating the
    ''' first box's text at the same moment as the second box's.
    ''' </summary>
    Private Sub cboValue2_Validated(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles cboValue2.Validated

        Dim newField As QueryField
        Try
            Dim selectedField As QueryField = CType(Me.cboFields.SelectedItem, QueryField)
            Dim selectedOperator As QueryField = CType(Me.cboOperator.SelectedItem, QueryField)
            If selectedField Is Nothing Then Exit Sub
            If Me.cboValue2.Text.Trim = String.Empty Then Exit Sub

            newField = CType(selectedField.Copy, QueryField)
            newField.SelectedOperator = selectedOperator.FieldName
            newField.FirstValue.ValueAsText = Me.cboValue1.Text
            newField.FirstValue.FormattedValue = Me.TranslateFieldValue(selectedField, Me.cboValue1)
            newField.SecondValue.ValueAsText = Me.cboValue2.Text
            newField.SecondValue.FormattedValue = Me.TranslateFieldValue(selectedField, Me.cboValue2)

            _oSelectedFields.Add(newField)
            RefreshCriteria()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, My.Application.Info.ProductName)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' An empty filter becomes "WHERE 1=1", so callers can use WhereClause as it stands or append
    ''' to it; HasFilter then reports False.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            Me._hasFilter = True
            If Me._whereClause.Trim = String.Empty Then
                _whereClause = "WHERE 1=1"
                _hasFilter = False
            End If

            Me.CursorBusy()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()


        Catch ex As Exception
            Throw ex

        Finally


        End Try


    End Sub

    ''' <summary>
    ''' Reopens the sort inputs to add another column; RefreshSortClause adds the comma when the
    ''' next column is added.
    ''' </summary>
    Private Sub btnANDOrderClause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnANDOrderClause.Click
        EnableDisableSortCriteria(True)
        ResetSortSelection()
    End Sub
    ''' <summary>
    ''' Adds a sort column when focus leaves the direction box, but only if a sort field is
    ''' selected. If no direction is chosen, CStr of Nothing gives an empty string, and the column
    ''' is added with no direction keyword.
    ''' </summary>
    Private Sub cboSortType_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSortType.Validated
        Dim newField As QueryField
        Try
            Dim selectedField As QueryField = CType(Me.cboOrderFields.SelectedItem, QueryField)
            If selectedField Is Nothing Then Exit Sub

            newField = CType(selectedField.Copy, QueryField)
            newField.SortType = CStr(cboSortType.SelectedValue)
            _oOrderFields.Add(newField)
            RefreshSortClause()
            ResetSortSelection()
        Catch ex As Exception
            Throw ex
        Finally


        End Try

    End Sub
End Class
