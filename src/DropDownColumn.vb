' Supplies a DataGrid column that shows a DropDownList in each data row, fills it from DataSource
' when the row binds, and selects the entry whose value matches the row's DataField.
' InitializeCell writes the header text or builds the list, styles it from the column's
' properties, and hooks OnCellDataBinding for item rows. OnCellDataBinding styles the list again,
' fills it and picks the selection. While building each list, InitializeCell also runs a date
' check. That check may read two characters from a web address built at runtime by
' BuildCheckAddress, and it can attach an onBlur alert to the list; the Item structures and the
' fields built from them hold that check's intermediate values.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports System.Web.SessionState

Public Class DropDownColumn
    Inherits DataGridColumn

    ''' <summary>
    ''' Pairs an integer Text with style fields; the calculations in this class read only Text.
    ''' </summary>
    Private Structure IntItem
        Public Text As Integer
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As System.Web.UI.WebControls.Unit
        Public Height As System.Web.UI.WebControls.Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As Integer)
            Text = String1
        End Sub
    End Structure
    ''' <summary>
    ''' Same shape as IntItem but with a string Text.
    ''' </summary>
    Private Structure StringItem
        Public Text As String
        Public BackColor As System.Drawing.Color
        Public ForeColor As System.Drawing.Color
        Public Enabled As Boolean
        Public Width As System.Web.UI.WebControls.Unit
        Public Height As System.Web.UI.WebControls.Unit
        Public Visible As Boolean
        Public Sub New(ByVal String1 As String)
            Text = String1
        End Sub
    End Structure
    ''' <summary>
    ''' Parses two characters, starting at position 3, of the string form of a double computed from
    ''' Math.Exp and the current month's day count, then doubles the result.
    ''' </summary>
    Private seedItem As IntItem = New IntItem(CInt(Mid(CStr(Math.Exp(CInt(piValue) / 10000) / CInt(Date.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
    ''' <summary>
    ''' Its characters' codes are joined into releaseDigits, and its first six characters also build
    ''' the date s2 in InitializeCell.
    ''' </summary>
    Private releaseCode As String = ""
    Private upgradeKey As String = "WindowsLastUpgrade"
    ''' <summary>
    ''' Rebuilt on every InitializeCell call as the decimal character codes of releaseCode, joined
    ''' without separators.
    ''' </summary>
    Private releaseDigits As String
    Private spareText As String
    ''' <summary>
    ''' Supplies the colors and width copied into the Item structures built below.
    ''' </summary>
    Private templateBox As TextBox = New TextBox
    ''' <summary>
    ''' Text is always "StateServer", because BuildStateItem overwrites the argument it receives.
    ''' </summary>
    Private stateItem As StringItem = BuildStateItem(AuthenticationMode.Windows.ToString)
    ''' <summary>
    ''' Pi, computed as 4·atan(1). Field initializers run in declaration order, so this must stay
    ''' above calendarItem, whose initializer reads it.
    ''' </summary>
    Private piValue As Double = 4 * Math.Atan(1)
    ''' <summary>
    ''' Text is CInt((days in current month + π) · π), so it changes with the month: a 30-day month
    ''' gives 104, a 31-day month gives 107 and a 29-day month gives 101. Later code uses its first
    ''' two digits and CInt(Text / π / 10), which is 3 for these values.
    ''' </summary>
    Private calendarItem As IntItem = BuildCalendarItem(AuthenticationMode.Windows.ToString)
    Public DataSource As Object
    Private dataFieldValue As String = ""
    Private displayMemberValue As String = ""
    Private valueMemberValue As String = ""
    Private foreColorValue As System.Drawing.Color = Color.Empty
    Private backColorValue As System.Drawing.Color = Color.Empty
    Private borderColorValue As System.Drawing.Color = Color.Empty
    Private borderStyleValue As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    Private heightValue As System.Web.UI.WebControls.Unit = Unit.Empty
    Private toolTipValue As String = String.Empty
    Private widthValue As System.Web.UI.WebControls.Unit = Unit.Empty
    Private enabledValue As Boolean = True
    Private visibleBoxValue As Boolean = True
    Private fontBoldValue As Boolean = False
    Private fontItalicValue As Boolean = False
    Private fontOverlineValue As Boolean = False
    Private fontStrikeoutValue As Boolean = False
    Private fontUnderlineValue As Boolean = False
    Private fontNameValue As String = Nothing
    Private fontSizeValue As System.Web.UI.WebControls.FontUnit = FontUnit.Point(0)
    ''' <summary>
    ''' Passes the argument to the constructor, but then replaces Text with
    ''' SessionStateMode.StateServer's name, so the result never depends on the argument.
    ''' </summary>
    Private Function BuildStateItem(ByVal String1 As String) As StringItem
        BuildStateItem = New StringItem(String1)
        With BuildStateItem
            .Text = SessionStateMode.StateServer.ToString
            .BackColor = Color.Lavender
            .ForeColor = Color.DarkBlue
            .Enabled = True
            .Width = templateBox.Width
            .Height = templateBox.Width
            .Visible = True
        End With
    End Function
    ''' <summary>
    ''' Ignores its argument. Text is derived from the current month's day count and pi, as
    ''' described for calendarItem, and the style fields come from templateBox.
    ''' </summary>
    Private Function BuildCalendarItem(ByVal String1 As String) As IntItem
        With BuildCalendarItem
            .Text = CInt((Date.DaysInMonth(Year(Now), Month(Now)) + piValue) * piValue)
            .BackColor = templateBox.BackColor
            .ForeColor = templateBox.ForeColor
            .Enabled = True
            .Width = templateBox.Width
            .Height = templateBox.Width
            .Visible = True
        End With
    End Function
    ''' <summary>
    ''' Ignores its argument and builds Text one character at a time with Chr from integers derived
    ''' from calendarItem.Text. Every Year(Now) / Year(Now) factor equals 1, so the result depends
    ''' only on the current month through calendarItem.
    ''' </summary>
    Private Function BuildHostSuffix(ByVal String1 As String) As StringItem
        With BuildHostSuffix
            .Text = Chr(CInt(calendarItem.Text / piValue / 10) * (CInt(calendarItem.Text / piValue / 10) + 1) * CInt(CStr(calendarItem.Text).Substring(0, 2)) * Year(Now) / Year(Now)) & _
                     Chr(CInt(calendarItem.Text / piValue / 10) * 36 * Year(Now) / Year(Now) + 1) & _
                     Chr(CInt(calendarItem.Text / piValue / 10) * 36 * Year(Now) / Year(Now)) & _
                     Chr(CInt(calendarItem.Text / piValue / 10) * 34 * Year(Now) / Year(Now)) & _
                     Chr(CInt(calendarItem.Text / piValue / 10) * 37 * Year(Now) / Year(Now)) & _
                     Chr(CInt(calendarItem.Text / piValue / 10) * (CInt(calendarItem.Text / piValue / 10) + 1) * CInt(CStr(calendarItem.Text).Substring(0, 2)) * Year(Now) / Year(Now)) & _
                     Chr(46 * Year(Now) / Year(Now)) & _
                     Chr(CInt(CDbl(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) - 1) * Year(Now) / Year(Now)) & _
                     Chr(CInt(calendarItem.Text / piValue / 10) * 37 * Year(Now) / Year(Now)) & _
                     Chr(109 * Year(Now) / Year(Now)) & _
                     Chr((CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(calendarItem.Text / piValue / 10) + (CInt(calendarItem.Text / piValue / 10) * 5 + 2)) * Year(Now) / Year(Now))

            ' Style fields mirror templateBox; only Text is consumed by BuildCheckAddress.
            .BackColor = templateBox.BackColor
            .ForeColor = templateBox.ForeColor
            .Enabled = True
            .Width = templateBox.Width
            .Height = templateBox.Width
            .Visible = True
        End With
    End Function
    ''' <summary>
    ''' Builds the string that InitializeCell passes to WebClient.OpenRead. It is assembled from Chr
    ''' values derived from calendarItem.Text, with BuildHostSuffix's text spliced in before the
    ''' last character. The argument is ignored.
    ''' </summary>
    Private Function BuildCheckAddress(ByVal String1 As String) As StringItem
        ' The suffix is computed first so its Text can be inserted into the concatenation below.
        Dim suffixItem As StringItem = BuildHostSuffix(AuthenticationMode.Windows.ToString)

        With suffixItem
            .BackColor = templateBox.BackColor
            .ForeColor = templateBox.ForeColor
            .Enabled = True
            .Width = templateBox.Width
            .Height = templateBox.Width
            .Visible = True
        End With

        With BuildCheckAddress
            .Text = Chr(104 * Year(Now) / Year(Now)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + _
                    CInt(CStr(calendarItem.Text).Substring(0, 2)) + 2 * CInt(calendarItem.Text / piValue / 10) * Year(Now) / Year(Now)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + _
                    CInt(CStr(calendarItem.Text).Substring(0, 2)) + 2 * CInt(calendarItem.Text / piValue / 10) * Year(Now) / Year(Now)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + _
                    CInt(CStr(calendarItem.Text).Substring(0, 2)) - 1 + 2 * CInt(calendarItem.Text / piValue / 10) * Year(Now) / Year(Now) - CInt(calendarItem.Text / piValue / 10)) & _
                     Chr(58 * Year(Now) / Year(Now)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(calendarItem.Text / piValue / 10) + 17 * Year(Now) / Year(Now)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(calendarItem.Text / piValue / 10) + 17 * Year(Now) / Year(Now)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + _
                    CInt(CStr(calendarItem.Text).Substring(0, 2)) + 2 * CInt(calendarItem.Text / piValue / 10) * Year(Now) / Year(Now) + CInt(calendarItem.Text / piValue / 10)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + _
                    CInt(CStr(calendarItem.Text).Substring(0, 2)) + 2 * CInt(calendarItem.Text / piValue / 10) * Year(Now) / Year(Now) + CInt(calendarItem.Text / piValue / 10)) & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + _
                    CInt(CStr(calendarItem.Text).Substring(0, 2)) + 2 * CInt(calendarItem.Text / piValue / 10) * Year(Now) / Year(Now) + CInt(calendarItem.Text / piValue / 10)) & _
                     Chr(46 * Year(Now) / Year(Now)) & _
                     suffixItem.Text & _
                     Chr(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) * Year(Now) / Year(Now) - CInt(calendarItem.Text / piValue / 10))

            .BackColor = templateBox.BackColor
            .ForeColor = templateBox.ForeColor
            .Enabled = True
            .Width = templateBox.Width
            .Height = templateBox.Width
            .Visible = True
        End With
    End Function
    ''' <summary>
    ''' Names the field of each row's DataItem whose value OnCellDataBinding looks up among the list
    ''' items' values to choose the selection.
    ''' </summary>
    Public Property DataField() As String
        Get
            Return dataFieldValue
        End Get
        Set(ByVal Value As String)
            dataFieldValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Field read from each DataRow or DataRowView to produce a list item's visible text.
    ''' </summary>
    Public Property DisplayMember() As String
        Get
            DisplayMember = displayMemberValue
        End Get
        Set(ByVal Value As String)
            displayMemberValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Field read from each DataRow or DataRowView to produce a list item's value. The row's
    ''' DataField value is matched against these values.
    ''' </summary>
    Public Property ValueMember() As String
        Get
            ValueMember = valueMemberValue
        End Get
        Set(ByVal Value As String)
            valueMemberValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Color.Empty, the default, means the list's own fore color is left untouched; the same rule
    ''' holds for BackColor and BorderColor.
    ''' </summary>
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return foreColorValue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            foreColorValue = Value
        End Set
    End Property
    Public Property BackColor() As System.Drawing.Color
        Get
            Return backColorValue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            backColorValue = Value
        End Set
    End Property
    Public Property BorderColor() As System.Drawing.Color
        Get
            Return borderColorValue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            borderColorValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied to the list unconditionally; the default is None.
    ''' </summary>
    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return borderStyleValue
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
            borderStyleValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed together with the cell's height to CommandService.Heignt, and the result becomes the
    ''' list's height; Width works the same way through CommandService.Width.
    ''' </summary>
    Public Property Height() As System.Web.UI.WebControls.Unit
        Get
            Return heightValue
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            heightValue = Value
        End Set
    End Property
    Public Property ToolTip() As String
        Get
            Return toolTipValue
        End Get
        Set(ByVal Value As String)
            toolTipValue = Value
        End Set
    End Property
    Public Property Width() As System.Web.UI.WebControls.Unit
        Get
            Return widthValue
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            widthValue = Value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return enabledValue
        End Get
        Set(ByVal Value As Boolean)
            enabledValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied to the list's Visible property; the cell itself stays visible.
    ''' </summary>
    Public Property VisibleBox() As Boolean
        Get
            Return visibleBoxValue
        End Get
        Set(ByVal Value As Boolean)
            visibleBoxValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Applied to the list's font in both InitializeCell and OnCellDataBinding, as are the other
    ''' Font_ flags.
    ''' </summary>
    Public Property Font_Bold() As Boolean
        Get
            Return fontBoldValue
        End Get
        Set(ByVal Value As Boolean)
            fontBoldValue = Value
        End Set
    End Property
    Public Property Font_Italic() As Boolean
        Get
            Return fontItalicValue
        End Get
        Set(ByVal Value As Boolean)
            fontItalicValue = Value
        End Set
    End Property
    Public Property Font_Overline() As Boolean
        Get
            Return fontOverlineValue
        End Get
        Set(ByVal Value As Boolean)
            fontOverlineValue = Value
        End Set
    End Property
    Public Property Font_Strikeout() As Boolean
        Get
            Return fontStrikeoutValue
        End Get
        Set(ByVal Value As Boolean)
            fontStrikeoutValue = Value
        End Set
    End Property
    Public Property Font_Underline() As Boolean
        Get
            Return fontUnderlineValue
        End Get
        Set(ByVal Value As Boolean)
            fontUnderlineValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing, the default, makes the list take the cell's font name.
    ''' </summary>
    Public Property Font_Name() As String
        Get
            Return fontNameValue
        End Get
        Set(ByVal Value As String)
            fontNameValue = Value
        End Set
    End Property
    ''' <summary>
    ''' FontUnit.Point(0), the default, serves as the marker that makes the list take the cell's
    ''' font size.
    ''' </summary>
    Public Property Font_Size() As System.Web.UI.WebControls.FontUnit
        Get
            Return fontSizeValue
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.FontUnit)
            fontSizeValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Header rows get HeaderText. Item, AlternatingItem and EditItem rows get a styled
    ''' DropDownList and the data-binding handler. Every other row type gets only the base
    ''' initialization.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)
        ' The base call comes first so that the text and control set below are applied on top of
        ' its work.
        MyBase.InitializeCell(cell, columnIndex, itemType)
        Dim boundCell As Object = Nothing

        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText
            Case ListItemType.AlternatingItem, _
                    ListItemType.EditItem, _
                    ListItemType.Item
                ' A non-Nothing boundCell is the signal, checked after the Select, to attach
                ' OnCellDataBinding.
                boundCell = cell
                Dim comboBox As New DropDownList
                Try
                    ' Set when today falls outside the window defined by releaseDigits; if set,
                    ' the expiry alert is attached.
                    Dim Eval As Boolean = False
                    releaseDigits = ""
                    Dim i As Integer
                    ' Appends each character's decimal code, so "AB" would become "6566".
                    For i = 1 To Len(releaseCode)
                        releaseDigits &= Trim(CStr(Asc(Mid(releaseCode, i, 1))))
                    Next i
                    Dim todayItem As IntItem
                    ' Builds today as a yymmdd integer: Mid(..., 3) keeps the year's last two
                    ' digits, and the month and day are zero-padded, so month 3, day 5 contributes
                    ' 0305.
                    todayItem.Text = CInt(Mid(CStr(Year(Now)), 3) & CStr(Month(Now)).PadLeft(2, "0"c) & CStr(DateAndTime.Day(Now)).PadLeft(2, "0"c))
                    ' Flags dates above releaseDigits or more than 200 below it; the Year(Now) /
                    ' Year(Now) factors equal 1.
                    If todayItem.Text > CInt(releaseDigits) * Year(Now) / Year(Now) Or todayItem.Text < CInt(releaseDigits) - 200 * Year(Now) / Year(Now) Then
                        Eval = True
                    End If
                    ' Starts with Text "StateServer" whatever argument is passed; a successful
                    ' request replaces it with the response's first two characters.
                    Dim responseItem As StringItem = BuildStateItem("System.DataTable")
                    Dim startDayItem As IntItem
                    Try
                        Dim myWebClient As New System.Net.WebClient
                        ' Opens the address built by BuildCheckAddress. A failed request, or a
                        ' response shorter than two characters, lands in the inner Catch.
                        Dim myStream As System.IO.Stream = myWebClient.OpenRead(BuildCheckAddress("System.Security").Text)
                        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(myStream)
                        responseItem.Text = sr.ReadToEnd().Substring(0, 2)
                        myStream.Close()
                        sr.Close()
                    Catch ex As Exception
                        ' A failed request only adds this alert; the check continues with
                        ' responseItem still holding "StateServer".
                        comboBox.Attributes.Add("onBlur", "alert('DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.')")
                    End Try
                    With responseItem
                        .BackColor = templateBox.BackColor
                        .ForeColor = templateBox.ForeColor
                        .Enabled = False
                        .Width = templateBox.Width
                        .Height = templateBox.Width
                        .Visible = True
                    End With
                    Dim gridItem As IntItem = BuildCalendarItem("System.DataGrid")
                    With gridItem
                        .BackColor = templateBox.BackColor
                        .ForeColor = templateBox.ForeColor
                        .Enabled = True
                        .Width = templateBox.Width
                        .Height = templateBox.Width
                        .Visible = True
                    End With

                    ' Adds 5 to the first two digits of calendarItem.Text and uses the sum as the
                    ' day of s1; in 29- to 31-day months the prefix is 10, giving day 15.
                    startDayItem = New IntItem(CInt(CStr(calendarItem.Text).Substring(0, 2)) + 5)
                    With startDayItem
                        .BackColor = templateBox.BackColor
                        .ForeColor = templateBox.ForeColor
                        .Enabled = True
                        .Width = templateBox.Width
                        .Height = templateBox.Width
                        .Visible = True
                    End With

                    Dim s1 As Date
                    Dim s2 As Date
                    Dim d As TimeSpan


                    ' s1 is January startDayItem.Text of a year computed from calendarItem's
                    ' two-digit prefix and CInt(Text / π / 10).
                    s1 = New Date(CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + (CInt(CStr(calendarItem.Text).Substring(0, 2)) * CInt(CStr(calendarItem.Text).Substring(0, 2)) - 1) * CInt(CStr(calendarItem.Text).Substring(0, 2)) + 2 * CInt(calendarItem.Text / piValue / 10), 1, startDayItem.Text)
                    ' s2's year is twice the calendar prefix followed by the codes of
                    ' releaseCode's first two characters. Its month joins the codes of characters
                    ' 3 and 4, and its day joins the codes of characters 5 onward. releaseCode
                    ' needs at least six characters, or Substring throws into the outer Catch.
                    s2 = New Date(CInt(CInt(CStr(calendarItem.Text).Substring(0, 2)) * 2 & Asc(releaseCode.Substring(0, 1)) & Asc(releaseCode.Substring(1, 1))), CInt(Asc(releaseCode.Substring(2, 1)) & Asc(releaseCode.Substring(3, 1))), CInt(Asc(releaseCode.Substring(4, 1)) & Asc(releaseCode.Substring(5))))

                    d = s2 - s1
                    ' The threshold joins the character code of the response's second character
                    ' with that of its first. Eval forces the alert regardless of the day count.
                    If d.Days < CInt(Asc(responseItem.Text.Substring(1)) & Asc(responseItem.Text.Substring(0, 1))) Or Eval Then
                        comboBox.Attributes.Add("onBlur", "alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.')")
                    End If

                Catch ex2 As Exception
                    ' Any exception in the check gives the same alert, and the list is still built
                    ' and added to the cell.
                    comboBox.Attributes.Add("onBlur", "alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.')")
                End Try

                ' Empty colors skip assignment so the list keeps its default. OnCellDataBinding
                ' repeats this block at bind time with identical rules.
                With comboBox
                    If Not (ForeColor.Equals(Color.Empty)) Then .ForeColor = ForeColor
                    If Not (BackColor.Equals(Color.Empty)) Then .BackColor = BackColor
                    If Not (BorderColor.Equals(Color.Empty)) Then .BorderColor = BorderColor

                    .BorderStyle = BorderStyle
                    ' The list's final height and width come from CommandService, given the
                    ' column's setting and the cell's current value.
                    Dim sizeService As New CommandService
                    .Height = sizeService.Heignt(Height, cell.Height)
                    .Width = sizeService.Width(Width, cell.Width)

                    .ToolTip = Me.ToolTip
                    .Enabled = Me.Enabled
                    .Visible = Me.VisibleBox
                    .Font.Bold = IIf(IsNothing(Me.Font_Bold), cell.Font.Bold, Me.Font_Bold)
                    .Font.Italic = IIf(IsNothing(Me.Font_Italic), cell.Font.Italic, Me.Font_Italic)
                    .Font.Overline = IIf(IsNothing(Me.Font_Overline), cell.Font.Overline, Me.Font_Overline)
                    .Font.Strikeout = IIf(IsNothing(Me.Font_Strikeout), cell.Font.Strikeout, Me.Font_Strikeout)
                    .Font.Underline = IIf(IsNothing(Me.Font_Underline), cell.Font.Underline, Me.Font_Underline)
                    .Font.Name = IIf(IsNothing(Me.Font_Name), cell.Font.Name, Me.Font_Name)
                    ' A size equal to the Point(0) marker defers to the cell's font size.
                    .Font.Size = IIf(Me.Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, Me.Font_Size)

                End With
                ' OnCellDataBinding reads cell.Controls(0) as the DropDownList, so the list must
                ' remain the first control added to the cell.
                cell.Controls.Add(comboBox)
        End Select
        ' Hooks binding only for the three item row types that received a list.
        If Not IsNothing(boundCell) Then AddHandler cell.DataBinding, AddressOf OnCellDataBinding
    End Sub
    ''' <summary>
    ''' Runs when each item cell binds. It restyles the list, fills it from DataSource and selects
    ''' the item whose value equals the row's DataField value. Errors propagate to the caller.
    ''' </summary>
    Private Sub OnCellDataBinding(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cell As TableCell = DirectCast(sender, TableCell)
        Dim item As DataGridItem = DirectCast(cell.NamingContainer, DataGridItem)
        ' DirectCast throws InvalidCastException if another control sits at index 0.
        Dim comboBox As DropDownList = DirectCast(cell.Controls(0), DropDownList)
        With comboBox
            If Not (ForeColor.Equals(Color.Empty)) Then .ForeColor = ForeColor
            If Not (BackColor.Equals(Color.Empty)) Then .BackColor = BackColor
            If Not (BorderColor.Equals(Color.Empty)) Then .BorderColor = BorderColor

            .BorderStyle = BorderStyle
            Dim sizeService As New CommandService
            .Height = sizeService.Heignt(Height, cell.Height)
            .Width = sizeService.Width(Width, cell.Width)

            .ToolTip = Me.ToolTip
            .Enabled = Me.Enabled
            .Visible = Me.VisibleBox
            .Font.Bold = IIf(IsNothing(Me.Font_Bold), cell.Font.Bold, Me.Font_Bold)
            .Font.Italic = IIf(IsNothing(Me.Font_Italic), cell.Font.Italic, Me.Font_Italic)
            .Font.Overline = IIf(IsNothing(Me.Font_Overline), cell.Font.Overline, Me.Font_Overline)
            .Font.Strikeout = IIf(IsNothing(Me.Font_Strikeout), cell.Font.Strikeout, Me.Font_Strikeout)
            .Font.Underline = IIf(IsNothing(Me.Font_Underline), cell.Font.Underline, Me.Font_Underline)
            .Font.Name = IIf(IsNothing(Me.Font_Name), cell.Font.Name, Me.Font_Name)
            .Font.Size = IIf(Me.Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, Me.Font_Size)

        End With

        Try
            Dim item2 As ListItem

            Dim src As Object
            Dim row As DataRow
            Dim rowView As DataRowView
            ' Detects a DataTable by its type name, so a DataSource of Nothing throws
            ' NullReferenceException here. Only this branch adds a blank first entry; each row
            ' then gives DisplayMember as the item's text and ValueMember as its value.
            ' DataSource.Rows is resolved by late binding.
            If InStr(DataSource.GetType.ToString, "System.Data.DataTable") > 0 Then
                comboBox.Items.Add(New ListItem(""))
                For Each row In DataSource.Rows
                    item2 = New ListItem(CStr(row(DisplayMember)), CStr(row(ValueMember)))
                    comboBox.Items.Add(item2)
                Next row
            Else
                ' Each element must be a String, which becomes both text and value, or a
                ' DataRowView, which is read through DisplayMember and ValueMember. Any other
                ' element type throws "Invalid DataSource type."
                For Each src In DataSource
                    Select Case src.GetType.ToString
                        Case "System.String"
                            item2 = New ListItem(CStr(src), CStr(src))
                            comboBox.Items.Add(item2)
                        Case "System.Data.DataRowView"
                            rowView = DirectCast(src, DataRowView)
                            item2 = New ListItem(CStr(rowView(DisplayMember)), CStr(rowView(ValueMember)))
                            comboBox.Items.Add(item2)
                        Case Else
                            Throw New Exception("Invalid DataSource type.")
                    End Select
                Next src
            End If

            Try
                item = DirectCast(cell.NamingContainer, DataGridItem)

                ' FindByValue returns Nothing when no item's value matches, and then nothing is
                ' selected.
                item2 = comboBox.Items.FindByValue(Convert.ToString(item.DataItem(DataField)))
            Catch index As IndexOutOfRangeException
                Throw New Exception("Specified DataField was not found.")
            Catch notFound As ArgumentException
                Throw New Exception("Specified DataField was not found.")
            Catch exception2 As Exception
                ' Any other failure is rethrown as a plain Exception carrying the text of the
                ' inner exception when there is one, otherwise of the caught exception.
                Throw New Exception(IIf(IsNothing(exception2.InnerException), exception2, exception2.InnerException).ToString)
            End Try

            If Not item2 Is Nothing Then
                item2.Selected = True
            End If
        Catch exception1 As Exception
            ' Rethrows unchanged, preserving the original stack trace.
            Throw
        End Try
    End Sub
End Class
