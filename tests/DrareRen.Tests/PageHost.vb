Imports System.IO
Imports System.Web
Imports System.Web.UI.HtmlControls

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs a page through the ASP.NET request cycle, as the host does, and returns what it wrote.
Friend Module PageHost
    Friend Function Render(ByVal createPage As Func(Of Page), Optional ByVal query As String = "") As String
        ' A host sets these for its application; Mono's Page reads its configuration through them.
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        AppDomain.CurrentDomain.SetData(".appPath", Path.GetTempPath())
        AppDomain.CurrentDomain.SetData(".appId", "DrareRen.Tests")
        Dim writer As New StringWriter
        Dim context As New HttpContext(New HttpRequest("Default.aspx", "http://localhost/Default.aspx", query), New HttpResponse(writer))
        HttpContext.Current = context
        Try
            createPage().ProcessRequest(context)
            context.Response.Flush()
        Finally
            HttpContext.Current = Nothing
        End Try
        Return writer.ToString()
    End Function

    Friend Function SampleTable() As DataTable
        Dim table As New DataTable
        table.Columns.Add("Name")
        table.Columns.Add("When", GetType(DateTime))
        table.Columns.Add("Amount", GetType(Integer))
        table.Rows.Add("alpha", New DateTime(2006, 12, 25), 42)
        table.Rows.Add("beta", New DateTime(2007, 1, 2), DBNull.Value)
        Return table
    End Function
End Module

' A page with one DataGrid in its form, bound on load; AfterBind runs as a page's handler would.
Friend Class GridPage
    Inherits Page
    Public ReadOnly Grid As New DataGrid
    Public AfterBind As Action(Of GridPage)

    Public Sub New(ByVal source As Object, ByVal ParamArray columns() As DataGridColumn)
        Grid.ID = "grid"
        Grid.AutoGenerateColumns = False
        For Each column As DataGridColumn In columns
            Grid.Columns.Add(column)
        Next
        Grid.DataSource = source
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        Dim form As New HtmlForm
        Controls.Add(form)
        form.Controls.Add(Grid)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Grid.DataBind()
        If AfterBind IsNot Nothing Then AfterBind(Me)
    End Sub
End Class
