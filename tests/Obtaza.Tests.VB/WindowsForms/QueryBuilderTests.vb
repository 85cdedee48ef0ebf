Namespace WindowsForms

    ''' <summary>
    ''' Same xUnit collection as the other form tests, so they never run in parallel.
    ''' </summary>
    <Collection("WindowsForms")>
    Public Class QueryBuilderTests

        <Fact>
        Public Sub BuildsTheClausesFromTheFieldsOperatorsAndValuesPicked()
            Dim form As New Obtaza.Windows.Forms.QueryBuilder
            form.QueryFields = New Obtaza.Data.Core.QueryFieldsCollection From {
                New Obtaza.Data.Core.QueryField("Name", "Customer Name", GetType(String)),
                New Obtaza.Data.Core.QueryField("Age", "Age", GetType(Integer))}
            ' QueryFields is set before InitializeForm, and the index picks below follow the
            ' collection's order: 0 is Name, 1 is Age.
            form.InitializeForm()
            Using driver As New FormDriver(form)
                Dim fields = driver.Find(Of System.Windows.Forms.ComboBox)("cboFields")
                Dim operators = driver.Find(Of System.Windows.Forms.ComboBox)("cboOperator")
                Dim value1 = driver.Find(Of System.Windows.Forms.ComboBox)("cboValue1")
                Dim value2 = driver.Find(Of System.Windows.Forms.ComboBox)("cboValue2")

                fields.SelectedIndex = 0
                operators.SelectedIndex = 0
                ' The apostrophe is doubled in WhereClause ('O''Neil') but shown as typed in
                ' DisplayCriteria.
                value1.Text = "O'Neil"
                ' Leave tabs out of the box so the value is validated before btnAND adds the
                ' clause.
                driver.Leave(value1)
                driver.Find(Of System.Windows.Forms.Button)("btnAND").PerformClick()
                fields.SelectedIndex = 1
                ' Operator 7 gives BETWEEN, which uses both value boxes: 30 and 40 become BETWEEN
                ' 30 AND 40.
                operators.SelectedIndex = 7
                value1.Text = "30"
                value2.Text = "40"
                driver.Leave(value1)
                driver.Leave(value2)
                ' Order index 1 is Age and sort index 1 is DESC, giving ORDER BY Age DESC.
                driver.Find(Of System.Windows.Forms.ComboBox)("cboOrderFields").SelectedIndex = 1
                Dim sortType = driver.Find(Of System.Windows.Forms.ComboBox)("cboSortType")
                sortType.SelectedIndex = 1
                driver.Leave(sortType)
                driver.Find(Of System.Windows.Forms.Button)("btnOK").PerformClick()

                Assert.True(form.HasFilter)
                Assert.Equal("WHERE (Name = 'O''Neil') AND (Age BETWEEN 30 AND 40)", form.WhereClause)
                Assert.Equal("ORDER BY Age DESC", form.OrderClause)
                Assert.Equal("(Customer Name = O'Neil) AND (Age BETWEEN (30 AND 40))", form.DisplayCriteria)
            End Using
        End Sub

    End Class

End Namespace
