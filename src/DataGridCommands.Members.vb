' The members that both halves of DataGridCommands call; they hand on to CommandService's own.
' CommandLabel and CommandBox are this class's DataGridObject and DataGridLengthInt (Import
' items of DrareRen.vbproj).

Partial Class DataGridCommands

    Private Evaluation As String = ""
    Private sess As String = ""
    Private EvaluationCode As String
    Private sess1 As String
    Private ColumnTitleStyle As TextBox = New TextBox
    Private csScheme As TextBox = New TextBox
    ''' <summary>
    ''' csGr is pi, since atan(1) is a quarter of it; txtnam wraps it and UpdateDataSource divides
    ''' by it.
    ''' </summary>
    Private csGr As Double = 4 * Math.Atan(1)
    Private txtnam As CommandService.DoubleItem = New CommandService.DoubleItem(csGr)
    ''' <summary>
    ''' Field initializers run in order when the instance is created, so this DayFactorItem call
    ''' happens on every New DataGridCommands() and must come before txtcommand, which reads its
    ''' Text. The key is the enum's name, "Windows".
    ''' </summary>
    Private GRaCommandsTxt As DataGridLengthInt = GetObject(AuthenticationMode.Windows.ToString)
    Private txtcommand As CommandLabel = New CommandLabel(CStr(GRaCommandsTxt.Text))
    ''' <summary>
    ''' csrt goes to GetLon(csrt, True) in UpdateDataSource, whose Text is appended to each editor
    ''' kind matched against the table names.
    ''' </summary>
    Private txtid As String = "WindowsLastUpgrade"
    Private csrt As String = "WindowsLastUpgrade"

    ''' <summary>
    ''' The two structures share every field except Text, String here and Integer below; the
    ''' constructors set only Text, so the rest keep their defaults until a caller assigns them.
    ''' </summary>
    Friend Structure DataGridObject
        Public Text As String
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As String)
            Text = String1
        End Sub
    End Structure

    Friend Structure DataGridLengthInt
        Public Text As Integer
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As Integer)
            Text = String1
        End Sub
    End Structure

    ''' <summary>
    ''' Each Get_ or Read_ function returns the alias type and the wrapper below returns it as the
    ''' structure that alias names, so each pair gives the same value under two names.
    ''' </summary>
    Private Function Get_System_DataTable(ByVal e As String) As CommandLabel
        Return CommandService.CopyItem(Of CommandLabel)(New CommandService().SessionModeItem(e))
    End Function
    Private Function GetString(ByVal e As String) As DataGridObject
        Return Get_System_DataTable(e)
    End Function

    Private Function Read_Label(ByVal url As String) As CommandLabel
        Return CommandService.CopyItem(Of CommandLabel)(New CommandService().DownloadText(url))
    End Function
    Private Function LoadObject(ByVal url As String) As DataGridObject
        Return Read_Label(url)
    End Function

    Private Function Get_System_Security(ByVal e As String) As CommandLabel
        Return CommandService.CopyItem(Of CommandLabel)(New CommandService().CheckUrl(e))
    End Function
    Private Function GetSystemObject(ByVal e As String) As DataGridObject
        Return Get_System_Security(e)
    End Function

    Private Function Get_Command_Box(ByVal e As String) As CommandBox
        Return CommandService.CopyItem(Of CommandBox)(New CommandService().DayFactorItem(e))
    End Function
    Private Function GetObject(ByVal e As String) As DataGridLengthInt
        Return Get_Command_Box(e)
    End Function

    Private Function Get_Command_Data(ByVal e As String) As CommandLabel
        Return CommandService.CopyItem(Of CommandLabel)(New CommandService().BuildCode(e))
    End Function

    ''' <summary>
    ''' Overloads of Get_Command_Data are told apart by parameters: the one-string form uses
    ''' BuildCode, this one ShiftName, and the parameterless one returns the DataSet whose tables
    ''' UpdateDataSource reads by column index.
    ''' </summary>
    Private Function Get_Command_Data(ByVal e As String, ByVal skipLast As Boolean) As CommandLabel
        Return CommandService.CopyItem(Of CommandLabel)(New CommandService().ShiftName(e, skipLast))
    End Function
    Private Function GetLon(ByVal e As String, ByVal skipLast As Boolean) As DataGridObject
        Return Get_Command_Data(e, skipLast)
    End Function

    Private Function Get_Command_Data() As DataSet
        Return New CommandService().ParseGridColumns()
    End Function

    Private Sub MessageBox(ByVal ThisPage As Page, Optional ByVal Message As String = "")
        Call New CommandService().MessageBox(ThisPage, Message)
    End Sub

End Class
