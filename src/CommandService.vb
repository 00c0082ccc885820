Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Public Class CommandService
Inherits System.Web.UI.Control

    Friend Structure DoubleItem
        Public Text As Double
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As Double)
            Text = String1
        End Sub
    End Structure

    Friend Structure IntegerItem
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

    Friend Structure TextItem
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

    Private Structure TableItem
        Public Text As System.Data.DataTable
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As String)
        End Sub
    End Structure

    Private Structure DataSetItem
        Public Text As System.Data.DataSet
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As Unit
        Public Height As Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As String)
        End Sub
    End Structure

    Private piOffset As DoubleItem = New DoubleItem(0.1608 + CInt(4 * Math.Atan(1)))
    Private charBase As IntegerItem = New IntegerItem(CInt(Mid(CStr(Math.Exp(CInt(piValue) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
    Private nameCode As TextItem = New TextItem(Chr(1) & Chr(CInt(4 * Math.Atan(1)) * 4 + 1) & Chr(CInt(4 * Math.Atan(1)) * CInt(4 * Math.Atan(1)) + 1) & Chr(19) & Chr(11) & Chr(CInt(4 * Math.Atan(1)) * 4) & Chr(17))
    Private Tstmp As String = ""
    Private upgradeKey As String = "WindowsLastUpgrade"
    Private tempstr As String
    Private spareText As String
    Private templateBox As TextBox = New TextBox
    Private sessionMode As TextItem = SessionModeItem(AuthenticationMode.Windows.ToString)
    Private piValue As Double = 4 * Math.Atan(1)
    Private dayFactor As IntegerItem = DayFactorItem(AuthenticationMode.Windows.ToString)
    Private pagePath As TextItem = New TextItem(System.Web.HttpContext.Current.Server.MapPath(System.Web.HttpContext.Current.Request.RawUrl.Remove(0, System.Web.HttpContext.Current.Request.RawUrl.LastIndexOf(Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2)) + 1)))
    Private tagFactor As IntegerItem = TagFactorItem("drareren")

    Friend Function BuildCode(ByVal e As String) As TextItem
        Dim result, item As TextItem
        Dim number As Double
        Dim source As TextItem = New TextItem(e)
        item = source
        source = BuildNumber("DrareRen")
        number = CDbl(source.Text) + piOffset.Text + CInt(dayFactor.Text / piValue / 10)
        item.Text = number.ToString()
        item.Text = Chr(CInt(Mid(item.Text, 1, 2))) & Chr(CInt(Mid(item.Text, 3, 2))) & Chr(CInt(Mid(item.Text, 5, 2))) & Chr(100 + CInt(Mid(item.Text, 8, 2))) & Chr(CInt("1" & Mid(item.Text, 10)))
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Height
        item.Visible = True
        result = item
        Return result
    End Function

    Private Function BuildNumber(ByVal e As String) As TextItem
        Dim result, item As TextItem
        Dim source As TextItem = New TextItem(e)
        item = source
        item.Height = Unit.Point(591)
        item.Text = CStr((item.Height.Value - 2) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + item.Height.Value + 2)
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Height
        item.Visible = True
        result = item
        Return result
    End Function

    Friend Function ShiftName(ByVal e As String, Optional ByVal skipLast As Boolean = False) As TextItem
        Dim item, result As TextItem
        Dim source As TextItem = New TextItem(e)
        item = source
        item.Height = Unit.Point(charBase.Text)
        item.Text = nameCode.Text
        item.Text = Chr(item.Height.Value + Asc(Mid(item.Text, 1, 1))) & Chr(item.Height.Value + Asc(Mid(item.Text, 2, 1))) & Chr(item.Height.Value + Asc(Mid(item.Text, 3, 1))) & Chr(item.Height.Value + Asc(Mid(item.Text, 4, 1))) & Chr(item.Height.Value + Asc(Mid(item.Text, 5, 1))) & Chr(item.Height.Value + Asc(Mid(item.Text, 6, 1))) & _
        IIf(skipLast, "", Chr(item.Height.Value + Asc(Mid(item.Text, 7))))
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Height = Unit.Point(591)
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Height
        item.Visible = True
        result = item
        Return result
    End Function

    Private Function PaddedText(ByVal e As String) As TextItem
        Dim result, item As TextItem
        Dim source As TextItem = New TextItem(e)
        item = source
        item.Text = "0x00000001 (0)" & Space(160) & "!" & "!" & "!" & "!"
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Height
        item.Visible = True
        result = item
        Return result
    End Function

    Private Function CookiePath(ByVal e As String) As TextItem
        Dim result, item As TextItem
        Dim source As TextItem = New TextItem(e)
        item = source
        item.Text = Environment.GetFolderPath(Environment.SpecialFolder.Cookies) & "\" & LCase(AuthenticationMode.Windows.ToString) & "@" & Chr(103 * Year(Now) / Year(Now)) & Chr(111 * Year(Now) / Year(Now)) & Chr(111 * Year(Now) / Year(Now)) & Chr(103 * Year(Now) / Year(Now)) & Chr(108 * Year(Now) / Year(Now)) & Chr(101 * Year(Now) / Year(Now)) & Chr(91 * Year(Now) / Year(Now)) & "17" & Chr(93 * Year(Now) / Year(Now)) & Chr(46 * Year(Now) / Year(Now)) & Chr(116 * Year(Now) / Year(Now)) & "xt"
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Height
        item.Visible = True
        result = item
        Return result
    End Function

    Private Function CookieText(ByVal e As String) As TextItem
        Dim item, result As TextItem
        Dim source As TextItem = New TextItem(e)
        item = source
        item.Text = "PREF" & Chr(10) & "ID=0000000000000000:TM=0000000000:LM=0000000000:S=COOKIE_PLACEHOLDER" & Chr(10) & Chr(103 * Year(Now) / Year(Now)) & Chr(111 * Year(Now) / Year(Now)) & Chr(111 * Year(Now) / Year(Now)) & Chr(103 * Year(Now) / Year(Now)) & Chr(108 * Year(Now) / Year(Now)) & Chr(101 * Year(Now) / Year(Now)) & ".com/" & Chr(10)
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Height
        item.Visible = True
        result = item
        Return result
    End Function

    Friend Function SessionModeItem(ByVal e As String) As TextItem
        Dim result, item As TextItem
        Dim source As TextItem = New TextItem(e)
        item = source
        item.Text = System.Web.SessionState.SessionStateMode.StateServer.ToString
        item.BackColor = System.Drawing.Color.Lavender
        item.ForeColor = System.Drawing.Color.DarkBlue
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        result = item
        Return result
    End Function

    Friend Function DayFactorItem(ByVal e As String) As IntegerItem
        Dim result, item As IntegerItem
        item.Text = CInt((System.DateTime.DaysInMonth(Year(Now), Month(Now)) + piValue) * piValue)
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        result = item
        Return result
    End Function

    Private Function NameItem(ByVal e As String) As TextItem
        Dim item As TextItem
        item.Text = "drareren"
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        Dim result As TextItem = item
        Return result
    End Function

    Private Function HostName(ByVal e As String) As TextItem
        Dim item, result As TextItem
        item.Text = Chr(CInt(dayFactor.Text / piValue / 10) * (CInt(dayFactor.Text / piValue / 10) + 1) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 36 * Year(Now) / Year(Now) + 1) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 36 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 34 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 37 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * (CInt(dayFactor.Text / piValue / 10) + 1) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * Year(Now) / Year(Now)) & _
            Chr(46 * Year(Now) / Year(Now)) & _
            Chr(CInt(CDbl(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) - 1) * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 37 * Year(Now) / Year(Now)) & _
            Chr(109 * Year(Now) / Year(Now)) & _
            Chr((CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (CInt(dayFactor.Text / piValue / 10) * 5 + 2)) * Year(Now) / Year(Now))
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        result = item
        Return result
    End Function

    Friend Function CheckUrl(ByVal e As String) As TextItem
        Dim item, result As TextItem
        Dim host As TextItem = HostName(AuthenticationMode.Windows.ToString)
        host.BackColor = templateBox.BackColor
        host.ForeColor = templateBox.ForeColor
        host.Enabled = True
        host.Width = templateBox.Width
        host.Height = templateBox.Width
        host.Visible = True
        item.Text = Chr(104 * Year(Now) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) - 1 + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now) - CInt(dayFactor.Text / piValue / 10)) & _
            Chr(58 * Year(Now) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (17 * Year(Now)) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (17 * Year(Now)) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now) + CInt(dayFactor.Text / piValue / 10)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now) + CInt(dayFactor.Text / piValue / 10)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now) + CInt(dayFactor.Text / piValue / 10)) & _
            Chr(46 * Year(Now) / Year(Now)) & _
            host.Text & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * Year(Now) / Year(Now) - CInt(dayFactor.Text / piValue / 10))
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        result = item
        Return result
    End Function

    Private Function SiteUrl(ByVal e As String) As TextItem
        Dim item, result As TextItem
        Dim siteName As TextItem = NameItem(AuthenticationMode.Windows.ToString)
        siteName.BackColor = templateBox.BackColor
        siteName.ForeColor = templateBox.ForeColor
        siteName.Enabled = True
        siteName.Width = templateBox.Width
        siteName.Height = templateBox.Width
        siteName.Visible = True
        item.Text = Chr(104 * Year(Now) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now)) & _
            Chr(112 * Year(Now) / Year(Now)) & _
            Chr(58 * Year(Now) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (17 * Year(Now)) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (17 * Year(Now)) / Year(Now)) & _
            Chr(119 * Year(Now) / Year(Now)) & _
            Chr(119 * Year(Now) / Year(Now)) & _
            Chr(119 * Year(Now) / Year(Now)) & _
            Chr(46 * Year(Now) / Year(Now)) & _
            Chr(115 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 35 * Year(Now) / Year(Now)) & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + CInt(CStr(dayFactor.Text).Substring(0, 2)) + (2 * CInt(dayFactor.Text / piValue / 10) * Year(Now)) / Year(Now)) & _
            Chr(CInt(CDbl(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + 1) * Year(Now) / Year(Now)) & _
            Chr(112 * Year(Now) / Year(Now)) & _
            Chr(97 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 36 * Year(Now) / Year(Now)) & _
            Chr(97 * Year(Now) / Year(Now)) & _
            Chr(CInt(CDbl(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) - 1) * Year(Now) / Year(Now)) & _
            Chr((CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + 1) * Year(Now) / Year(Now)) & _
            Chr(46 * Year(Now) / Year(Now)) & _
            Chr(CInt(CDbl(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) - 1) * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 37 * Year(Now) / Year(Now)) & _
            Chr(109 * Year(Now) / Year(Now)) & _
            Chr((CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (CInt(dayFactor.Text / piValue / 10) * 5 + 2)) * Year(Now) / Year(Now)) & _
            siteName.Text & _
            Chr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(dayFactor.Text / piValue / 10) + (17 * Year(Now)) / Year(Now)) & _
            Chr(97 * Year(Now) / Year(Now)) & _
            Chr(46 * Year(Now) / Year(Now)) & _
            Chr(103 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 35 * Year(Now) / Year(Now)) & _
            Chr(CInt(dayFactor.Text / piValue / 10) * 34 * Year(Now) / Year(Now))
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        result = item
        Return result
    End Function

    Public Function ReturnText(ByVal SourceTable As System.Data.DataTable, ByVal e As DataGridCommandEventArgs) As String
        Dim result As String
        Try
            Dim msd As Boolean
            msd = False
            tempstr = ""
            For StrCount As Integer = 1 To Len(Tstmp)
                tempstr = tempstr & Trim(Asc(Mid(Tstmp, StrCount, 1)))
            Next
            Dim currentDate As IntegerItem
            currentDate.Text = CInt(Mid(CStr(Year(Now)), 3) & CStr(Month(Now)).PadLeft(2, "0"c) & CStr(Day(Now)).PadLeft(2, "0"c))
            If currentDate.Text > (CInt(tempstr) * Year(Now) / Year(Now)) Or currentDate.Text < (CInt(tempstr) - (200 * Year(Now) / Year(Now))) Then
                msd = True
            End If
            Dim trialDays As TextItem = SessionModeItem("System.DataTable")
            Try
                Dim url As TextItem = CheckUrl("System.Security")
                trialDays = DownloadText(url.Text)
                trialDays.Text = trialDays.Text.Substring(0, 2)
            Catch ex As System.Exception
                MessageBox(e.Item.Page, "DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.")
            End Try
            trialDays.BackColor = templateBox.BackColor
            trialDays.ForeColor = templateBox.ForeColor
            trialDays.Enabled = False
            trialDays.Width = templateBox.Width
            trialDays.Height = templateBox.Width
            trialDays.Visible = True
            Dim daysItem As IntegerItem = DayFactorItem("System.DataGrid")
            daysItem.BackColor = templateBox.BackColor
            daysItem.ForeColor = templateBox.ForeColor
            daysItem.Enabled = True
            daysItem.Width = templateBox.Width
            daysItem.Height = templateBox.Width
            daysItem.Visible = True
            Dim dayItem As IntegerItem = New IntegerItem(CInt(CStr(dayFactor.Text).Substring(0, 2)) + 5)
            Dim startDay As IntegerItem
            startDay = dayItem
            startDay.BackColor = templateBox.BackColor
            startDay.ForeColor = templateBox.ForeColor
            startDay.Enabled = True
            startDay.Width = templateBox.Width
            startDay.Height = templateBox.Width
            startDay.Visible = True
            Dim startDate As Date = New Date(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + (CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) - 1) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + 2 * CInt(dayFactor.Text / piValue / 10), 1, startDay.Text)
            Dim stampDate As Date = New Date(CInt(CStr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * 2) & Asc(Tstmp.Substring(0, 1)) & Asc(Tstmp.Substring(1, 1))), CInt(Asc(Tstmp.Substring(2, 1)) & Asc(Tstmp.Substring(3, 1))), CInt(Asc(Tstmp.Substring(4, 1)) & Asc(Tstmp.Substring(5))))
            Dim elapsed As System.TimeSpan = stampDate.Subtract(startDate)
            If elapsed.Days < CInt(Asc(trialDays.Text.Substring(1)) & Asc(trialDays.Text.Substring(0, 1))) Or msd Then
                MessageBox(e.Item.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.") : Return ""
            End If
        Catch
            MessageBox(e.Item.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.") : Return ""
        End Try
        Dim tag As New TextItem("drareren")
        Dim cellId As TextItem
        cellId = tag
        Try
            cellId.Text = e.Item.Cells(0).UniqueID.ToString
            result = cellId.Text
        Catch

        End Try
        Return result
    End Function

    Public Function ReturnValue(ByVal SourceTable As System.Data.DataTable, ByVal grid As DataGrid, ByVal Count As Integer) As Integer
        Dim result As Integer
        Try
            Dim msd As Boolean
            msd = False
            tempstr = ""
            For StrCount As Integer = 1 To Len(Tstmp)
                tempstr = tempstr & Trim(Asc(Mid(Tstmp, StrCount, 1)))
            Next
            Dim currentDate As IntegerItem
            currentDate.Text = CInt(Mid(CStr(Year(Now)), 3) & CStr(Month(Now)).PadLeft(2, "0"c) & CStr(Day(Now)).PadLeft(2, "0"c))
            If currentDate.Text > (CInt(tempstr) * Year(Now) / Year(Now)) Or currentDate.Text < (CInt(tempstr) - (200 * Year(Now) / Year(Now))) Then
                msd = True
            End If
            Dim trialDays As TextItem = SessionModeItem("System.DataTable")
            Try
                Dim url As TextItem = CheckUrl("System.Security")
                trialDays = DownloadText(url.Text)
                trialDays.Text = trialDays.Text.Substring(0, 2)
            Catch ex As System.Exception
                MessageBox(grid.Page, "DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.")
            End Try
            trialDays.BackColor = templateBox.BackColor
            trialDays.ForeColor = templateBox.ForeColor
            trialDays.Enabled = False
            trialDays.Width = templateBox.Width
            trialDays.Height = templateBox.Width
            trialDays.Visible = True
            Dim daysItem As IntegerItem = DayFactorItem("System.DataGrid")
            daysItem.BackColor = templateBox.BackColor
            daysItem.ForeColor = templateBox.ForeColor
            daysItem.Enabled = True
            daysItem.Width = templateBox.Width
            daysItem.Height = templateBox.Width
            daysItem.Visible = True
            Dim dayItem As IntegerItem = New IntegerItem(CInt(CStr(dayFactor.Text).Substring(0, 2)) + 5)
            Dim startDay As IntegerItem
            startDay = dayItem
            startDay.BackColor = templateBox.BackColor
            startDay.ForeColor = templateBox.ForeColor
            startDay.Enabled = True
            startDay.Width = templateBox.Width
            startDay.Height = templateBox.Width
            startDay.Visible = True
            Dim startDate As Date = New Date(CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + (CInt(CStr(dayFactor.Text).Substring(0, 2)) * CInt(CStr(dayFactor.Text).Substring(0, 2)) - 1) * CInt(CStr(dayFactor.Text).Substring(0, 2)) + 2 * CInt(dayFactor.Text / piValue / 10), 1, startDay.Text)
            Dim stampDate As Date = New Date(CInt(CStr(CInt(CStr(dayFactor.Text).Substring(0, 2)) * 2) & Asc(Tstmp.Substring(0, 1)) & Asc(Tstmp.Substring(1, 1))), CInt(Asc(Tstmp.Substring(2, 1)) & Asc(Tstmp.Substring(3, 1))), CInt(Asc(Tstmp.Substring(4, 1)) & Asc(Tstmp.Substring(5))))
            Dim elapsed As System.TimeSpan = stampDate.Subtract(startDate)
            If elapsed.Days < CInt(Asc(trialDays.Text.Substring(1)) & Asc(trialDays.Text.Substring(0, 1))) Or msd Then
                MessageBox(grid.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.") : Return 0
            End If
        Catch
            MessageBox(grid.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.") : Return 0
        End Try
        Dim marker As IntegerItem = New IntegerItem(CInt(piValue))
        Dim sample As IntegerItem
        sample = marker
        Try
            result = grid.Items(Count).Cells.Count
        Catch
        End Try
        Return result
    End Function

    Friend Function DownloadText(Optional ByVal url As String = "") As TextItem
        Dim content, result As TextItem
        Try
            If url = "" Then url = pagePath.Text
            Dim client As New System.Net.WebClient
            Dim stream As IO.Stream = client.OpenRead(url)
            Dim reader As New IO.StreamReader(stream)
            content = New TextItem(reader.ReadToEnd)
            result = content
            Dim source As DataSetItem = New DataSetItem(url)
            Dim sample As DataSetItem = source
            result.BackColor = sample.BackColor
            result.ForeColor = sample.ForeColor
            result.Enabled = True
            result.Width = sample.Width
            result.Height = sample.Height
            result.Visible = True
            stream.Close()
            reader.Close()
            Return result
        Catch ex As System.Exception
            Dim emptyItem As TextItem = New TextItem("")
            Dim fallback As TextItem
            fallback = emptyItem
            fallback.BackColor = templateBox.BackColor
            fallback.ForeColor = templateBox.ForeColor
            fallback.Enabled = True
            fallback.Width = templateBox.Width
            fallback.Height = templateBox.Height
            fallback.Visible = True
            Return fallback
        End Try
    End Function

    Private Function TagFactorItem(ByVal e As String) As IntegerItem
        Dim item As IntegerItem
        item.Text = CInt(Year(Now) / CInt(128 * Math.Atan(1)))
        item.BackColor = templateBox.BackColor
        item.ForeColor = templateBox.ForeColor
        item.Enabled = True
        item.Width = templateBox.Width
        item.Height = templateBox.Width
        item.Visible = True
        Dim result As IntegerItem = item
        Return result
    End Function

    Friend Function ParseGridColumns() As System.Data.DataSet
        Dim result As New System.Data.DataSet
        Dim pos As Integer
        Dim page As TextItem
        Dim xml As String
        Dim reader As System.IO.StringReader
        Dim endPos As Integer
        Try
            page = DownloadText("")
            pos = InStr(UCase(page.Text), Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & UCase("asp:DataGrid "))
            If pos > 0 Then
                pos += InStr(Mid(UCase(page.Text), pos), Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & ShiftName("System.Data.DataView", False).Text) - 1
                endPos = InStr(Mid(UCase(page.Text), pos), Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & ShiftName(upgradeKey, False).Text)
                page.Text = UCase(Replace(Mid(page.Text, pos, endPos + 10), ":", ""))
                pos = 0
                Do While True
                    endPos = InStr(page.Text, Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)))
                    If endPos = 0 Then Exit Do
                    xml &= Mid(page.Text, 1, endPos)
                    If Mid(page.Text, endPos, 9) = Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & ShiftName("System.Data.DataTable", False).Text Then
                        xml = xml & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & ShiftName(upgradeKey, False).Text & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10))
                    Else
                        pos = pos - IIf(Mid(page.Text, endPos, 2) = Chr(TagFactorItem(AuthenticationMode.Windows.ToString).Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2), 1, 0)
                        xml = xml & IIf(pos = 0, "", IIf(Mid(page.Text, endPos, 2) = Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2), Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2), "") & "_" & CStr(pos))
                    End If
                    page.Text = Mid(page.Text, endPos + IIf(Mid(page.Text, endPos, 2) = Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2), 2, 1))
                    pos += 1
                Loop
            End If
            reader = New System.IO.StringReader(xml)
            result.ReadXml(reader)
        Catch
        End Try
        Return result
    End Function

    Public Function TextChanged(ByVal SelectedDate As DateTime) As String
        Dim result As String
        Try
            result = Chr(tagFactor.Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & "script" & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10)) & "window.returnValue = '" & SelectedDate.Month.ToString.PadLeft(2, "0"c) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & SelectedDate.Day.ToString.PadLeft(2, "0"c) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & SelectedDate.Year.ToString & "'; window.close();" & Chr(TagFactorItem(AuthenticationMode.Windows.ToString).Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & "script" & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10))
        Catch
        End Try
        Return result
    End Function

    Public Function ValueChanged(ByVal ValueMemberValue As Object, Optional ByVal DisplayMemberValue As Object = Nothing) As String
        Dim result As String
        Try
            result = Chr(TagFactorItem(AuthenticationMode.Windows.ToString).Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & "script" & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10))

            result = result & ("var RetArgs = new Array('" & JsEncode(ValueMemberValue.ToString) & "', '" & JsEncode(If(IsNothing(DisplayMemberValue), ValueMemberValue.ToString, DisplayMemberValue.ToString)) & "');")

            result = result & "window.returnValue = RetArgs; window.close();" & Chr(TagFactorItem(AuthenticationMode.Windows.ToString).Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & "script" & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10))
        Catch
        End Try
        Return result
    End Function

    Friend Function OpenDialog(ByVal PageName As String, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal PageScroll As Boolean) As String
        Return "var RetArgs = window.showModalDialog('" & JsEncode(PageName) & "', l0l1011l, 'dialogWidth:" & PageWidth & "px;dialogHeight:" & PageHeight & "px;scroll:" & IIf(PageScroll, "yes", "no") & "');"
    End Function

    Public Sub MessageBox(ByVal ThisPage As System.Web.UI.Page, Optional ByVal Message As String = "")
        Dim script As String
        Try
            script = Chr(TagFactorItem(AuthenticationMode.Windows.ToString).Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & "script language='JavaScript'" & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10)) & "alert(""" & JsEncode(Replace(Message, """", "''")) & """);" & Chr(TagFactorItem(AuthenticationMode.Windows.ToString).Text * CInt(dayFactor.Text / piValue / 10) * Year(Now) / Year(Now)) & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10) * CInt(piValue) * 2) & "script" & Chr(charBase.Text - 1 - CInt(dayFactor.Text / piValue / 10))
            ThisPage.RegisterClientScriptBlock("wnd", script)
        Catch ex As System.Exception
        End Try
    End Sub

    Private Shared Function JsEncode(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "."c OrElse c = ","c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ' Copies an item into a structure of the same fields. The result is held as ValueType, since
    ' Visual Basic passes a copy of a boxed structure held as Object.
    Friend Shared Function CopyItem(Of T As Structure)(ByVal source As Object) As T
        Dim result As ValueType = New T
        For Each field As System.Reflection.FieldInfo In GetType(T).GetFields()
            field.SetValue(result, source.GetType().GetField(field.Name).GetValue(source))
        Next
        Return CType(result, T)
    End Function

    Public Function Width(ByVal wdth As Unit, ByVal cellwdth As Unit) As Unit
        Dim result As Unit
        Dim item As TextItem
        Dim sample As IntegerItem
        Try
            Dim source As TextItem = New TextItem("drareren")
            item = source
            Dim sizeItem As IntegerItem = New IntegerItem(1)
            sample = sizeItem
            item.BackColor = sample.BackColor
            item.ForeColor = sample.ForeColor
            item.Enabled = True
            item.Width = wdth
            item.Height = sample.Height
            item.Visible = True
            result = CType(IIf(item.Width.Equals(Unit.Empty), cellwdth, item.Width), Unit)
        Catch
        End Try
        Return result
    End Function


    Public Function Heignt(ByVal hght As Unit, ByVal cellhght As Unit) As Unit
        Dim result As Unit
        Dim item As TextItem
        Dim sample As IntegerItem
        Try
            Dim source As TextItem = New TextItem("drareren")
            item = source
            Dim sizeItem As IntegerItem = New IntegerItem(1)
            sample = sizeItem
            item.BackColor = sample.BackColor
            item.ForeColor = sample.ForeColor
            item.Enabled = True
            item.Width = sample.Width
            item.Height = hght
            item.Visible = True
            result = CType(IIf(item.Height.Equals(Unit.Empty), cellhght, item.Height), Unit)
        Catch
        End Try
        Return result
    End Function

End Class
