Imports System.Web.UI.HtmlControls

''' <summary>
''' Calls CommandService and DataGridCommands from AfterBind, after the grid is bound on load, and
''' checks what they write to the page and to a separate DataTable.
''' </summary>
Public Class CommandTests

    ''' <summary>
    ''' The prefix of the alert that a refused command writes into the page.
    ''' </summary>
    Private Const ExpiredAlert As String = "alert(""Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired."

    ' A copy of the bound table with other values, so that a write-back would show.
    Private Shared Function Target() As DataTable
        ' Row 0's Name differs from the grid's "alpha", and AcceptChanges clears the change
        ' record, so any write-back shows up both as a changed value and as a non-null GetChanges.
        Dim table As DataTable = SampleTable()
        table.Rows(0)("Name") = "kept"
        table.AcceptChanges()
        Return table
    End Function

    Private Shared Function RenderGrid(ByVal afterBind As Action(Of GridPage)) As String
        Return Render(Function() New GridPage(SampleTable(), New TextEditColumn With {.DataField = "Name"}) With {.AfterBind = afterBind})
    End Function

    <Fact>
    Public Sub UpdateDataSourceIsRefusedWhileTheEvaluationStampIsBlank()
        Dim table As DataTable = Target()
        ' The grid's first row shows "alpha", so an update that went through would replace "kept".
        Dim html As String = RenderGrid(Sub(page) Call New DataGridCommands().UpdateDataSource(table, page.Grid))

        Assert.Contains(ExpiredAlert, html)
        Assert.Equal("kept", table.Rows(0)("Name"))
        Assert.Null(table.GetChanges())
    End Sub

    <Fact>
    Public Sub UpdateRowIsRefusedWhileTheEvaluationStampIsBlank()
        Dim table As DataTable = Target()
        ' The command args wrap the first grid item, as an Update click on that row would raise.
        Dim html As String = RenderGrid(Sub(page) Call New DataGridCommands().UpdateRow(table, New DataGridCommandEventArgs(page.Grid.Items(0), page.Grid, New CommandEventArgs("Update", Nothing))))

        Assert.Contains(ExpiredAlert, html)
        Assert.Equal("kept", table.Rows(0)("Name"))
        Assert.Null(table.GetChanges())
    End Sub

    <Fact>
    Public Sub ReturnTextAndReturnValueGiveTheSameRefusal()
        Dim text As String = Nothing
        Dim value As Integer = -1
        Dim html As String = RenderGrid(Sub(page)
                                            Dim service As New CommandService
                                            ' Each call gets its own fresh table.
                                            text = service.ReturnText(Target(), New DataGridCommandEventArgs(page.Grid.Items(0), page.Grid, New CommandEventArgs("Update", Nothing)))
                                            value = service.ReturnValue(Target(), page.Grid, 0)
                                        End Sub)

        ' A refusal yields an empty string from ReturnText and 0 from ReturnValue, along with the
        ' alert.
        Assert.Equal("", text)
        Assert.Equal(0, value)
        Assert.Contains(ExpiredAlert, html)
    End Sub

    <Fact>
    Public Sub MessageBoxRegistersItsAlertWithTheMessageKeptInOneString()
        Dim registered As Boolean
        Dim html As String = RenderGrid(Sub(page)
                                            ' The message holds double quotes, which would end the
                                            ' alert's double-quoted argument early.
                                            Call New CommandService().MessageBox(page, "Row 2 saved, say ""hi""")
                                            registered = page.ClientScript.IsClientScriptBlockRegistered("wnd")
                                        End Sub)

        Assert.True(registered)
        ' Each double quote comes out as two escaped apostrophes, so the message stays one
        ' JavaScript string. The block is registered under the key "wnd".
        Assert.Contains("alert(""Row 2 saved, say \u0027\u0027hi\u0027\u0027"");", html)
    End Sub

    <Fact>
    Public Sub ValueChangedReturnsTheValueAndItsTextOrTheValueTwice()
        Dim html As String = RenderGrid(Sub(page)
                                            page.Response.Write(New CommandService().ValueChanged("2", "Rome"))
                                            page.Response.Write(New CommandService().ValueChanged("3"))
                                        End Sub)

        ' With a text, ValueChanged returns the pair (value, text). Without one, it returns the
        ' value twice, so RetArgs[0] and RetArgs[1] both exist for the opener.
        Assert.Contains("var RetArgs = new Array('2', 'Rome');window.returnValue = RetArgs; window.close();", html)
        Assert.Contains("var RetArgs = new Array('3', '3');window.returnValue = RetArgs; window.close();", html)
    End Sub

    ' Builds the calendar as the host does from DatePickerObject.aspx.
    Private Class PickerPage
        Inherits DatePickerObject
        ''' <summary>
        ''' The form and Calendar1 are built before MyBase.OnInit, so the calendar exists when the
        ''' page wires its SelectionChanged handler. Event validation is turned off because the
        ''' posted event argument carries no validation data.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            Dim form As New HtmlForm
            Controls.Add(form)
            Calendar1 = New Calendar With {.ID = "Calendar1"}
            form.Controls.Add(Calendar1)
            EnableEventValidation = False
            MyBase.OnInit(e)
        End Sub
    End Class

    <Fact>
    Public Sub ChoosingADateInThePickerReturnsItToTheOpener()
        ' Calendar postback arguments count days from 1 Jan 2000: six years with two leap days
        ' give 2192, plus 358 days to 25 Dec, so day is 2550.
        Dim day As Integer = (New DateTime(2006, 12, 25) - New DateTime(2000, 1, 1)).Days
        ' The query names Calendar1 as the event target, so the page raises SelectionChanged for
        ' that day.
        Dim html As String = Render(Function() New PickerPage(), "__EVENTTARGET=Calendar1&__EVENTARGUMENT=" & day)

        ' The picker hands the date back as MM/dd/yyyy, which is the layout the date column's
        ' write-back script slices.
        Assert.Contains("window.returnValue = '12/25/2006'; window.close();", html)
    End Sub

End Class
