''' <summary>
''' Checks the markup and client script that each custom DataGrid column writes when a GridPage
''' binds SampleTable, by rendering a whole request through Render and searching the output. Most
''' tests build one column, render it, and pass AssertInOrder fragments in the order they must
''' appear: first row's script and attributes, then the second row's value. Some tests keep the
''' GridPage from the factory lambda so that the bound grid's cells can be read after Render
''' returns. Lookup supplies list sources whose Id values match the Name values of SampleTable's two
''' rows.
''' </summary>
Public Class ColumnTests

    ''' <summary>
    ''' The notice counted in the rendered output by EveryColumnKeepsItsEvaluationNotice.
    ''' </summary>
    Private Const Expired As String = "evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired"

    ''' <summary>
    ''' The Ids "alpha" and "beta" equal the Name values of SampleTable's rows, so row 0 should
    ''' select the first item and row 1 the second.
    ''' </summary>
    Private Shared Function Lookup() As DataTable
        Dim table As New DataTable
        table.Columns.Add("Id")
        table.Columns.Add("Label")
        table.Rows.Add("alpha", "Alpha label")
        table.Rows.Add("beta", "Beta label")
        Return table
    End Function

    ''' <summary>
    ''' Fails on the first part not found after the end of the previous match, so both presence and
    ''' order are checked.
    ''' </summary>
    Private Shared Sub AssertInOrder(ByVal html As String, ByVal ParamArray parts() As String)
        Dim position As Integer = 0
        For Each part As String In parts
            ' The search starts at position, so a part that occurs only before the previous match
            ' counts as missing.
            Dim found As Integer = html.IndexOf(part, position, StringComparison.Ordinal)
            Assert.True(found >= 0, "missing, or out of order: " & part)
            ' The next search starts past the whole match, so two identical parts need two
            ' separate occurrences.
            position = found + part.Length
        Next
    End Sub

    <Fact>
    Public Sub TextEditShowsEachRowsTextWithAButtonThatOpensItsPage()
        Dim column As New TextEditColumn With {.DataField = "Name", .InterfacePageName = "Pick.aspx", .InterfacePageWidth = 300, .InterfacePageHeight = 150, .InterfacePageScroll = True}
        Dim html As String = Render(Function() New GridPage(SampleTable(), column))

        ' In these ids, ctl01 belongs to the first data row and ctl02 to the second. The dialog
        ' size and scroll flag come from InterfacePageWidth, InterfacePageHeight and
        ' InterfacePageScroll, and the first element of the returned array is written into the
        ' row's box.
        AssertInOrder(html, "function grid_ctl01_ctl00setfocusonclick()", "var l0l1011l = document.all('grid$ctl01$ctl00",
            "var RetArgs = window.showModalDialog('Pick.aspx', l0l1011l, 'dialogWidth:300px;dialogHeight:150px;scroll:yes');",
            "if (!(RetArgs == null)) {", "').value=RetArgs[0].toString(); }",
            "value=""alpha""", "<button id='grid_ctl01_ctl00btn'", "onclick='grid_ctl01_ctl00setfocusonclick()'", "value=""beta""")
    End Sub

    <Fact>
    Public Sub DatePickerShowsEachRowsDateInItsFormatAndPicksANewOne()
        Dim column As New DatePickerColumn With {.DataField = "When", .Format = DatePickerColumn.DateFormats.DDMMYYYY, .DelimiterChar = ".", .MaxLength = 10, .ReadOnlyBox = True}
        Dim page As GridPage = Nothing
        ' The lambda keeps the page so that the grid's first cell can be read after rendering.
        Dim html As String = Render(Function()
                                        page = New GridPage(SampleTable(), column)
                                        Return page
                                    End Function)

        ' The calendar returns dates as MM/dd/yyyy. From '12/25/2006', substr(3,2) gives 25,
        ' substr(0,2) gives 12 and substr(6) gives 2006, so the box gets 25.12.2006. MaxLength and
        ' ReadOnlyBox show up as the maxlength and readonly attributes.
        AssertInOrder(html, "function grid_ctl01_ctl00l01101l1(",
            "var RetArgs = window.showModalDialog('DatePickerObject.aspx', l0l1011l, 'dialogWidth:205px;dialogHeight:220px;scroll:no');",
            "').value=RetArgs.substr(3,2)+'.'+RetArgs.substr(0,2)+'.'+RetArgs.substr(6);",
            "value=""25.12.2006"" maxlength=""10"" readonly=""ReadOnly""", "onKeyUp=""grid_ctl01_ctl00l01101l1(this,this.value,event,false)""", "value=""02.01.2007""")
        ' The first control in the first row's cell is the date box, and its tag attribute is
        ' expected to end with the format's name.
        Dim picker As WebControl = CType(page.Grid.Items(0).Cells(0).Controls(0), WebControl)
        Assert.Equal("30DDMMYYYY", picker.Attributes("tag"))
    End Sub

    ''' <summary>
    ''' With '12/25/2006' returned, substr(8) is the two-digit year 06, and for YYYYMMDD substr(6)
    ''' comes first, giving 2006-12-25.
    ''' </summary>
    <Theory>
    <InlineData(DatePickerColumn.DateFormats.MMDDYYYY, "/", "12/25/2006", "RetArgs.substr(0,2)+'/'+RetArgs.substr(3,2)+'/'+RetArgs.substr(6);")>
    <InlineData(DatePickerColumn.DateFormats.MMDDYY, "-", "12-25-06", "RetArgs.substr(0,2)+'-'+RetArgs.substr(3,2)+'-'+RetArgs.substr(8);")>
    <InlineData(DatePickerColumn.DateFormats.DDMMYY, ".", "25.12.06", "RetArgs.substr(3,2)+'.'+RetArgs.substr(0,2)+'.'+RetArgs.substr(8);")>
    <InlineData(DatePickerColumn.DateFormats.YYYYMMDD, "-", "2006-12-25", "RetArgs.substr(6)+'-'+RetArgs.substr(0,2)+'-'+RetArgs.substr(3,2);")>
    Public Sub EachDateFormatShowsAndWritesBackItsOwnOrder(ByVal format As DatePickerColumn.DateFormats, ByVal delimiter As String, ByVal shown As String, ByVal writeBack As String)
        ' DelimiterChar is used both in the shown value and between the parts of the write-back
        ' script.
        Dim column As New DatePickerColumn With {.DataField = "When", .Format = format, .DelimiterChar = delimiter}
        Dim html As String = Render(Function() New GridPage(SampleTable(), column))

        Assert.Contains("').value=" & writeBack, html)
        Assert.Contains("value=""" & shown & """", html)
    End Sub

    <Fact>
    Public Sub NumericShowsTheNumberOrItsDefaultWithItsCheckScript()
        ' The second row's Amount is DBNull, so that row should show DefaultValue 7 instead of a
        ' number.
        Dim column As New NumericColumn With {.DataField = "Amount", .DefaultValue = 7}
        Dim html As String = Render(Function() New GridPage(SampleTable(), column))

        ' The numeric check is wired to onBlur with true as its last argument, not to onKeyUp with
        ' false. Each row gets its own function, named after its row id.
        AssertInOrder(html, "function grid_ctl01_ctl00l01101l1(", "alert('Invalid Number! Please reenter.');",
            "value=""42""", "onBlur=""grid_ctl01_ctl00l01101l1(this,this.value,event,true)""",
            "function grid_ctl02_ctl00l01101l1(", "value=""7""")
    End Sub

    <Fact>
    Public Sub TextFractionsMasksTheTextAsItsFractionsCodeSays()
        Dim column As New TextFractionsColumn With {.DataField = "Name"}
        ' Row i of FractionsCode describes part i: column 0 holds the character-class code and
        ' column 1 the part's length.
        column.FractionsCode(0, 0) = "L"
        column.FractionsCode(0, 1) = 2
        column.FractionsCode(1, 0) = "N"
        column.FractionsCode(1, 1) = 3
        Dim html As String = Render(Function() New GridPage(SampleTable(), column))

        ' Two parts of lengths 2 and 3, plus one '.' between them, cap the text at 6 characters.
        ' The dot is forced in at index 2. The first part, substr(0, 2), is checked against
        ' letters and the second, substr(3, 3), against digits.
        AssertInOrder(html, "function grid_ctl01_ctl00l01101l1(", "l0110111.value = l0110111.value.substr(0,6);",
            "l0110111.value = l0110111.value.substr(0,2) + '.' + l0110111.value.substr(3);",
            "var l011011l = l0110111.value.substr(0, 2);", "(l0110101 <= 'z')",
            "var l011011l = l0110111.value.substr(3, 3);", "(l0110101 <= '9')",
            "value=""alpha""", "onKeyUp=""grid_ctl01_ctl00l01101l1(this,this.value,event,false)""", "value=""beta""")

        ' Six one-character parts give 6 + 5 separators = 11 characters, with the last part
        ' starting at index 10.
        For part As Integer = 0 To 5
            column.FractionsCode(part, 0) = "N"
            column.FractionsCode(part, 1) = 1
        Next
        ' The same column object is rendered again, so the script follows FractionsCode as it
        ' stands at render time.
        html = Render(Function() New GridPage(SampleTable(), column))
        AssertInOrder(html, "l0110111.value = l0110111.value.substr(0,11);", "var l011011l = l0110111.value.substr(10, 1);")
    End Sub

    <Fact>
    Public Sub DropDownListsItsDataSourceAndSelectsTheBoundValue()
        Dim column As New DropDownColumn With {.DataField = "Name", .DisplayMember = "Label", .ValueMember = "Id", .DataSource = Lookup()}
        Dim html As String = Render(Function() New GridPage(SampleTable(), column))

        ' An empty option comes first, and the selected option follows each row's Name: alpha in
        ' row ctl01 and beta in row ctl02.
        AssertInOrder(html, "<select name=""grid$ctl01$ctl00""", "<option value=""""></option>",
            "<option selected=""selected"" value=""alpha"">Alpha label</option>", "<option value=""beta"">Beta label</option>",
            "<select name=""grid$ctl02$ctl00""", "<option value=""alpha"">Alpha label</option>",
            "<option selected=""selected"" value=""beta"">Beta label</option>")
    End Sub

    <Fact>
    Public Sub DropDownTakesStringsAndRowViewsAndReportsOtherSources()
        ' A string array uses each string as both value and text, a DataView uses ValueMember and
        ' DisplayMember, and an Integer array is rejected.
        Dim strings As New DropDownColumn With {.DataField = "Name", .DataSource = New String() {"alpha", "beta"}}
        Dim rowViews As New DropDownColumn With {.DataField = "Name", .DisplayMember = "Label", .ValueMember = "Id", .DataSource = Lookup().DefaultView}
        Dim numbers As New DropDownColumn With {.DataField = "Name", .DataSource = New Integer() {1, 2}}
        ' Both columns sit in one grid, so the first row holds their selects as ctl00 and ctl01.
        Dim html As String = Render(Function() New GridPage(SampleTable(), strings, rowViews))

        AssertInOrder(html, "<select name=""grid$ctl01$ctl00""", "<option selected=""selected"" value=""alpha"">alpha</option>",
            "<option value=""beta"">beta</option>", "</select>",
            "<select name=""grid$ctl01$ctl01""", "<option selected=""selected"" value=""alpha"">Alpha label</option>",
            "<option value=""beta"">Beta label</option>", "</select>")
        ' The failing column is rendered on a page of its own, so its exception does not stop the
        ' first render.
        Dim thrown As Exception = Record.Exception(Function() Render(Function() New GridPage(SampleTable(), numbers)))
        Assert.Contains("Invalid DataSource type.", thrown.ToString())
    End Sub

    <Fact>
    Public Sub ComboBoxShowsTheDisplayMemberAndHoldsTheValue()
        ' Without InterfacePage sizes, the dialog falls back to 205 by 220 with no scrolling, as
        ' the date picker's does.
        Dim column As New ComboBoxColumn With {.DataField = "Name", .DisplayMember = "Label", .ValueMember = "Id", .DataSource = Lookup(), .InterfacePageName = "Pick.aspx"}
        Dim page As GridPage = Nothing
        Dim html As String = Render(Function()
                                        page = New GridPage(SampleTable(), column)
                                        Return page
                                    End Function)

        ' The visible box shows Label and takes element 1 of the dialog's result, which is the
        ' text half of the pair that ValueChanged returns.
        AssertInOrder(html, "var RetArgs = window.showModalDialog('Pick.aspx', l0l1011l, 'dialogWidth:205px;dialogHeight:220px;scroll:no');",
            "').value=RetArgs[1].toString(); }", "value=""Alpha label""", "onclick='grid_ctl01_ctl00setfocusonclick()'", "value=""Beta label""")
        ' The cell's second control is a TextBox that holds the row's Id, not its Label.
        Assert.Equal("alpha", CType(page.Grid.Items(0).Cells(0).Controls(1), TextBox).Text)
        Assert.Equal("beta", CType(page.Grid.Items(1).Cells(0).Controls(1), TextBox).Text)
    End Sub

    <Fact>
    Public Sub EveryColumnKeepsItsEvaluationNotice()
        Dim fractions As New TextFractionsColumn With {.DataField = "Name"}
        fractions.FractionsCode(0, 0) = "A"
        fractions.FractionsCode(0, 1) = 5
        ' Six columns over SampleTable's two rows.
        Dim html As String = Render(Function() New GridPage(SampleTable(),
            New TextEditColumn With {.DataField = "Name"}, New DatePickerColumn With {.DataField = "When"},
            New NumericColumn With {.DataField = "Amount"}, fractions,
            New DropDownColumn With {.DataField = "Name", .DataSource = New String() {"alpha"}},
            New ComboBoxColumn With {.DataField = "Name", .DataSource = Lookup(), .ValueMember = "Id", .DisplayMember = "Label"}))

        ' Dividing the length removed by Replace by the notice's length counts its occurrences,
        ' and 12 is six columns times two rows.
        Assert.Equal(12, (html.Length - html.Replace(Expired, "").Length) \ Expired.Length)
    End Sub

    <Fact>
    Public Sub AFieldThatTheDataLacksIsReported()
        Dim column As New TextEditColumn With {.DataField = "Missing"}
        ' A DataTable and a data reader are both checked, each built from a fresh SampleTable.
        For Each source As Object In New Object() {SampleTable(), SampleTable().CreateDataReader()}
            Dim thrown As Exception = Record.Exception(Function() Render(Function() New GridPage(source, column)))
            Assert.Contains("Specified DataField was not found.", thrown.ToString())
        Next
    End Sub

End Class
