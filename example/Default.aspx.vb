' Default.aspx: one grid with a column of each kind, over a table kept in the session.
Public Class DefaultPage
    Inherits Page

    Protected WithEvents Grid As DataGrid
    Protected WithEvents Save As Button

    ''' <summary>
    ''' The table is created on first use and kept in Session, so each later request returns the
    ''' same DataTable and the values written by UpdateRow or UpdateDataSource stay in it across
    ''' postbacks.
    ''' </summary>
    Private ReadOnly Property Table() As DataTable
        Get
            If Session("Table") Is Nothing Then
                Dim rows As New DataTable
                rows.Columns.Add("Name")
                rows.Columns.Add("When", GetType(DateTime))
                rows.Columns.Add("Amount", GetType(Double))
                rows.Columns.Add("Code")
                rows.Columns.Add("Colour")
                rows.Columns.Add("City")
                rows.Rows.Add("Anna", New DateTime(2006, 12, 25), 12.5, "AB-123", "Red", "1")
                ' Boris has DBNull for Amount, so one row starts with an empty numeric cell.
                rows.Rows.Add("Boris", New DateTime(2007, 1, 2), DBNull.Value, "CD-456", "Green", "2")
                rows.Rows.Add("Chen", New DateTime(2007, 3, 14), 3, "EF-789", "Blue", "3")
                Session("Table") = rows
            End If
            Return CType(Session("Table"), DataTable)
        End Get
    End Property

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        ' Columns are taken by index, so the markup must put the TextFractionsColumn at 3, the
        ' DropDownColumn at 4 and the ComboBoxColumn at 5, or these casts throw.
        Dim code As TextFractionsColumn = CType(Grid.Columns(3), TextFractionsColumn)
        code.FractionsCode(0, 0) = "L"
        code.FractionsCode(0, 1) = 2
        code.FractionsCode(1, 0) = "N"
        code.FractionsCode(1, 1) = 3
        CType(Grid.Columns(4), DropDownColumn).DataSource = New String() {"Red", "Green", "Blue"}
        Dim cities As New DataTable
        cities.Columns.Add("Id")
        cities.Columns.Add("Name")
        ' The cities are copied from PickPage.Cities, so the combo box and the popup offer the
        ' same pairs and the stored City values "1" to "3" match the Id column.
        For Each city As ListItem In PickPage.Cities
            cities.Rows.Add(city.Value, city.Text)
        Next
        CType(Grid.Columns(5), ComboBoxColumn).DataSource = cities
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Binding only on the first request keeps the posted editor values in the grid, so
        ' Save_Click reads what the user typed rather than the table's values.
        If Not IsPostBack Then Bind()
    End Sub

    Private Sub Bind()
        Grid.DataSource = Table
        Grid.DataBind()
    End Sub

    Private Sub Grid_EditCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles Grid.EditCommand
        Grid.EditItemIndex = e.Item.ItemIndex
        Bind()
    End Sub

    Private Sub Grid_CancelCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles Grid.CancelCommand
        Grid.EditItemIndex = -1
        Bind()
    End Sub

    Private Sub Grid_UpdateCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles Grid.UpdateCommand
        Call New DataGridCommands().UpdateRow(Table, e)
        Grid.EditItemIndex = -1
        Bind()
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Save.Click
        ' UpdateDataSource pairs grid items with table rows by position, which holds here because
        ' the grid is bound straight to Table.
        Call New DataGridCommands().UpdateDataSource(Table, Grid)
        Bind()
    End Sub

End Class
