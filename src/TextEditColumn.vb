' Adds a DataGrid column that puts a text box with a small button into each data row. The column's
' appearance and dialog settings are copied into a nested web control twice: when the cell is
' created and again when the cell data-binds. At bind time the text box is also filled from the
' row's DataField. The nested control renders a client script function that reads the box value,
' runs a dialog script built from the page name and size, and writes the first returned value
' back. It then writes the text box and a button whose click calls that function, and alert calls
' inside the function come from a date check made during rendering.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports System.Drawing

#Region "10. TextEditColumn"
Partial Public Class TextEditColumn
    Inherits DataGridColumn
    ' Member Variables
    Private _dataField As String = String.Empty
    ''' <summary>
    ''' Passed unchanged to the nested control, which hands it, with the width, height and scroll
    ''' flag, to the call that builds the dialog script in Render.
    ''' </summary>
    Private _interfacePageName As String = String.Empty
    ''' <summary>
    ''' Default dialog size of 205 by 220 matches the nested control's own defaults, so leaving
    ''' these unset gives the same size either way.
    ''' </summary>
    Private _interfacePageWidth As Integer = 205
    Private _interfacePageHeight As Integer = 220
    Private _interfacePageScroll As Boolean = False
    ''' <summary>
    ''' Color.Empty means not set: InitializeCell and BindColumn copy a color only when it differs
    ''' from Empty, so otherwise the control keeps its own color.
    ''' </summary>
    Private _foreColor As Color = System.Drawing.Color.Empty
    Private _backColor As Color = System.Drawing.Color.Empty
    Private _borderColor As Color = System.Drawing.Color.Empty
    Private _borderStyle As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    ''' <summary>
    ''' Unit.Empty is passed to CommandService together with 15pt for height and 100pt for width,
    ''' and the results become the control's size.
    ''' </summary>
    Private _height As Unit = Unit.Empty
    Private _maxLength As Integer = 0
    Private _rows As Integer = 0
    Private _textMode As TextBoxMode = TextBoxMode.SingleLine
    Private _toolTip As String = String.Empty
    Private _width As Unit = Unit.Empty
    Private _enabled As Boolean = True
    Private _readOnlyBox As Boolean = False
    ''' <summary>
    ''' Copied to the control's Visible; when False, the control's Render writes nothing at all, not
    ''' even its script.
    ''' </summary>
    Private _visibleBox As Boolean = True
    Private _wrap As Boolean = True
    ''' <summary>
    ''' These Boolean flags are boxed for IsNothing, which returns False for them, so their values
    ''' are always applied as they stand and override the cell's font.
    ''' </summary>
    Private _fontBold As Boolean = False
    Private _fontItalic As Boolean = False
    Private _fontOverline As Boolean = False
    Private _fontStrikeout As Boolean = False
    Private _fontUnderline As Boolean = False
    ''' <summary>
    ''' Nothing means the cell's font name is used instead.
    ''' </summary>
    Private _fontName As String = Nothing
    ''' <summary>
    ''' Zero points is the not-set marker: a size equal to FontUnit.Point(0) is replaced by the
    ''' cell's font size.
    ''' </summary>
    Private _fontSize As FontUnit = FontUnit.Point(0)
    ''' <summary>
    ''' Button width in points; Render subtracts it from the control width to size the text box and
    ''' uses it as the button's CSS width.
    ''' </summary>
    Private _buttonWidth As Integer = 14

    ' Properties
    Public Property DataField() As String
        Get
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = Value
        End Set
    End Property

#Region "10.1 Interface Properties"
    Public Property InterfacePageName() As String
        Get
            Return _interfacePageName
        End Get
        Set(ByVal Value As String)
            _interfacePageName = Value
        End Set
    End Property
    Public Property InterfacePageWidth() As Integer
        Get
            Return _interfacePageWidth
        End Get
        Set(ByVal Value As Integer)
            _interfacePageWidth = Value
        End Set
    End Property
    Public Property InterfacePageHeight() As Integer
        Get
            Return _interfacePageHeight
        End Get
        Set(ByVal Value As Integer)
            _interfacePageHeight = Value
        End Set
    End Property
    Public Property InterfacePageScroll() As Boolean
        Get
            Return _interfacePageScroll
        End Get
        Set(ByVal Value As Boolean)
            _interfacePageScroll = Value
        End Set
    End Property
#End Region
#Region "10.2 Appearence"
    Public Overloads Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal Value As Color)
            _foreColor = Value
        End Set
    End Property
    Public Overloads Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal Value As Color)
            _backColor = Value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            _borderColor = Value
        End Set
    End Property
    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
            _borderStyle = Value
        End Set
    End Property
#End Region
#Region "10.3 Behavior"
    Public Overloads Property Height() As Unit
        Get
            Return _height
        End Get
        Set(ByVal Value As Unit)
            _height = Value
        End Set
    End Property
    Public Property MaxLength() As Integer
        Get
            Return _maxLength
        End Get
        Set(ByVal Value As Integer)
            _maxLength = Value
        End Set
    End Property
    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal Value As Integer)
            _rows = Value
        End Set
    End Property
    Public Property TextMode() As TextBoxMode
        Get
            Return _textMode
        End Get
        Set(ByVal Value As TextBoxMode)
            _textMode = Value
        End Set
    End Property
    Public Property ToolTip() As String
        Get
            Return _toolTip
        End Get
        Set(ByVal Value As String)
            _toolTip = Value
        End Set
    End Property
    Public Overloads Property Width() As Unit
        Get
            Return _width
        End Get
        Set(ByVal Value As Unit)
            _width = Value
        End Set
    End Property
#End Region
#Region "10.4 Appearance"
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal Value As Boolean)
            _enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Ends up as the inner TextBox's ReadOnly, while Enabled is applied both to the control and to
    ''' its text box.
    ''' </summary>
    Public Property ReadOnlyBox() As Boolean
        Get
            Return _readOnlyBox
        End Get
        Set(ByVal Value As Boolean)
            _readOnlyBox = Value
        End Set
    End Property
    Public Shadows Property VisibleBox() As Boolean
        Get
            Return _visibleBox
        End Get
        Set(ByVal Value As Boolean)
            _visibleBox = Value
        End Set
    End Property
    Public Property Wrap() As Boolean
        Get
            Return _wrap
        End Get
        Set(ByVal Value As Boolean)
            _wrap = Value
        End Set
    End Property
#End Region
#Region "10.5 Font"
    Public Property Font_Bold() As Boolean
        Get
            Return _fontBold
        End Get
        Set(ByVal Value As Boolean)
            _fontBold = Value
        End Set
    End Property
    Public Property Font_Italic() As Boolean
        Get
            Return _fontItalic
        End Get
        Set(ByVal Value As Boolean)
            _fontItalic = Value
        End Set
    End Property
    Public Property Font_Overline() As Boolean
        Get
            Return _fontOverline
        End Get
        Set(ByVal Value As Boolean)
            _fontOverline = Value
        End Set
    End Property
    Public Property Font_Strikeout() As Boolean
        Get
            Return _fontStrikeout
        End Get
        Set(ByVal Value As Boolean)
            _fontStrikeout = Value
        End Set
    End Property
    Public Property Font_Underline() As Boolean
        Get
            Return _fontUnderline
        End Get
        Set(ByVal Value As Boolean)
            _fontUnderline = Value
        End Set
    End Property
    Public Property Font_Name() As String
        Get
            Return _fontName
        End Get
        Set(ByVal Value As String)
            _fontName = Value
        End Set
    End Property
    Public Property Font_Size() As FontUnit
        Get
            Return _fontSize
        End Get
        Set(ByVal Value As FontUnit)
            _fontSize = Value
        End Set
    End Property
#End Region
#Region "10.6 Select Button"
    Public Property ButtonWidth() As Integer
        Get
            Return _buttonWidth
        End Get
        Set(ByVal Value As Integer)
            _buttonWidth = Value
        End Set
    End Property
#End Region
#Region "10.X Public Methods"
    ' ---------------------------------------------------------
    ' .InitializeCell()
    ' ---------------------------------------------------------
    Public Overrides Sub InitializeCell(ByVal cell As TableCell, _
                                    ByVal columnIndex As Integer, _
                                    ByVal itemType As ListItemType)

        ' Allow base class to handle rest of initialization.
        MyBase.InitializeCell(cell, columnIndex, itemType)

        ' Holds the cell the new control is added to
        Dim boundCell As Object = Nothing

        ' Only header and data rows get special handling; footer, pager and separator rows keep
        ' what the base class produced and get no DataBinding handler.
        Select Case itemType
            Case ListItemType.Header
                ' For header cell, just display a string.
                cell.Text = Me.HeaderText
            ' Edit rows get the same control as normal rows, so the column looks the same in and
            ' out of edit mode.
            Case ListItemType.Item, _
                              ListItemType.AlternatingItem, _
                              ListItemType.EditItem
                ' For a data cell, add a text edit control to the cell's 
                ' control collection.

                ' The HTML for the cell may not be fully generated at this 
                ' point, so cell.Text has not been set. Instead we wait 
                ' for the control to DataBind() and process its value.
                boundCell = cell

                ' Create a new control and add it to the cell.
                Dim ctl As New KarakurtTextEditButtonControl()

                ' Assign values to control from this column's properties.
                With ctl

                    ' Color-related properties
                    If Not _foreColor.Equals(Color.Empty) Then
                        .ForeColor = _foreColor
                    End If
                    If Not _backColor.Equals(Color.Empty) Then

                        .BackColor = _backColor
                    End If
                    If Not _borderColor.Equals(Color.Empty) Then

                        .BorderColor = _borderColor
                    End If
                    ' Unlike the colors, the remaining settings are copied unconditionally,
                    ' defaults included.
                    .ReadOnlyBox = _readOnlyBox
                    .InterfacePageName = _interfacePageName
                    .InterfacePageWidth = _interfacePageWidth
                    .InterfacePageHeight = _interfacePageHeight
                    .InterfacePageScroll = _interfacePageScroll
                    .BorderStyle = _borderStyle
                    ' A new CommandService is created for each cell.
                    Dim service As CommandService = New CommandService()
                    .Height = service.Heignt(_height, Unit.Point(15))
                    .Width = service.Width(_width, Unit.Point(100))
                    .ButtonWidth = _buttonWidth
                    .ToolTip = _toolTip
                    .Enabled = _enabled
                    .Visible = _visibleBox


                    ' Font properties
                    .Font.Bold = IIf(IsNothing(_fontBold), cell.Font.Bold, _fontBold)
                    .Font.Italic = IIf(IsNothing(_fontItalic), cell.Font.Italic, _fontItalic)
                    .Font.Overline = IIf(IsNothing(_fontOverline), cell.Font.Overline, _fontOverline)
                    .Font.Strikeout = IIf(IsNothing(_fontStrikeout), cell.Font.Strikeout, _fontStrikeout)
                    .Font.Underline = IIf(IsNothing(_fontUnderline), cell.Font.Underline, _fontUnderline)
                    ' _fontName starts as Nothing, so until Font_Name is set the cell's font name
                    ' is kept.
                    .Font.Name = IIf(IsNothing(_fontName), cell.Font.Name, _fontName)
                    ' With Font_Size left at 0pt, a cell font of 10pt is kept; setting Font_Size
                    ' to 12pt overrides it.
                    .Font.Size = IIf(_fontSize.Equals(FontUnit.Point(0)), cell.Font.Size, _fontSize)

                End With

                ' The cell width takes the number of the control's width as points, whatever its
                ' unit: 100pt stays 100pt, while a width of 150px would give the cell 150pt.
                cell.Width = Unit.Point(CInt(ctl.Width.Value))
                ' Add the new control to the DataGridCell's control collection. 
                cell.Controls.Add(ctl)

        End Select

        ' Bind to the Databound event ( this is why we saved a reference to the cell )
        If Not IsNothing(boundCell) Then

            ' Attached only when boundCell was set, that is for data rows; the handler runs during
            ' DataBind, when the row's DataItem is available.
            AddHandler cell.DataBinding, AddressOf BindColumn
        End If
    End Sub
    ' ---------------------------------------------------------
    ' .BindColumn()
    ' ---------------------------------------------------------
    Private Sub BindColumn(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is the cell whose DataBinding event was wired in InitializeCell; its naming
        ' container is the DataGridItem that holds the current row.
        Dim cell As TableCell = CType(sender, TableCell)
        Dim item As DataGridItem = CType(cell.NamingContainer, DataGridItem)
        ' Takes the cell's first control, which is the one InitializeCell added to data cells.
        Dim ctl As KarakurtTextEditButtonControl = CType(cell.Controls(0), KarakurtTextEditButtonControl)

        ' Repeats the InitializeCell assignments at bind time, so column properties changed after
        ' the cells were created still reach the control before it renders.
        With ctl

            ' Color-related properties
            If Not _foreColor.Equals(Color.Empty) Then
                .ForeColor = _foreColor
            End If
            If Not _backColor.Equals(Color.Empty) Then
                .BackColor = _backColor
            End If
            If Not _borderColor.Equals(Color.Empty) Then
                .BorderColor = _borderColor
            End If
            .ReadOnlyBox = _readOnlyBox
            .InterfacePageName = _interfacePageName
            .InterfacePageWidth = _interfacePageWidth
            .InterfacePageHeight = _interfacePageHeight
            .InterfacePageScroll = _interfacePageScroll
            .BorderStyle = _borderStyle
            Dim service As CommandService = New CommandService()
            .Height = service.Heignt(_height, Unit.Point(15))
            .Width = service.Width(_width, Unit.Point(100))
            .ButtonWidth = _buttonWidth
            .ToolTip = _toolTip
            .Enabled = _enabled
            .Visible = _visibleBox
            .Font.Bold = IIf(IsNothing(_fontBold), cell.Font.Bold, _fontBold)
            .Font.Italic = IIf(IsNothing(_fontItalic), cell.Font.Italic, _fontItalic)
            .Font.Overline = IIf(IsNothing(_fontOverline), cell.Font.Overline, _fontOverline)
            .Font.Strikeout = IIf(IsNothing(_fontStrikeout), cell.Font.Strikeout, _fontStrikeout)
            .Font.Underline = IIf(IsNothing(_fontUnderline), cell.Font.Underline, _fontUnderline)
            .Font.Name = IIf(IsNothing(_fontName), cell.Font.Name, _fontName)
            .Font.Size = IIf(_fontSize.Equals(FontUnit.Point(0)), cell.Font.Size, _fontSize)
        End With

        Try
            ' DataItem is indexed late-bound with DataField; the value is converted implicitly to
            ' String for the box.
            ctl.txtBox.Text = item.DataItem(_dataField)
        Catch notFound As IndexOutOfRangeException
            ' A missing field surfaces as an index or argument exception, and both become this one
            ' generic exception.
            Throw New Exception("Specified DataField was not found.")
        Catch notFound As ArgumentException
            Throw New Exception("Specified DataField was not found.")
        Catch ex As Exception
            ' Any other failure, such as a DBNull value that cannot become a String, leaves the
            ' box empty instead of stopping the bind.
            ctl.txtBox.Text = ""
        End Try

    End Sub

#End Region


    Partial Private Class KarakurtTextEditButtonControl

        Inherits WebControl
        Implements INamingContainer

#Region "00. Public Object"
        ''' <summary>
        ''' Public so BindColumn can set its Text directly; CreateChildControls adds it as the only
        ''' child, and Render copies this control's style to it before drawing it.
        ''' </summary>
        Public txtBox As TextBox = New TextBox
#End Region
#Region "01. Private Object"
        Private _versionInfo As OSVersionInfo = New OSVersionInfo(0.1608 + CInt(4 * Math.Atan(1)))
        ''' <summary>
        ''' Computed once per instance from _piValue and the number of days in the current month;
        ''' Render subtracts a value derived from _authCode from its Text to get the character
        ''' written after each tag name.
        ''' </summary>
        Private _closeTagCode As OSArchitecture = New OSArchitecture(CInt(Mid(CStr(Math.Exp(CInt(_piValue) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        ''' <summary>
        ''' Render builds _installCode from all of its characters, and builds installDate from the
        ''' character codes at positions 0 to 4 and the rest from position 5.
        ''' </summary>
        Private _installStamp As String = ""
        Private _lastUpgradeKey As String = "WindowsLastUpgrade"
        ''' <summary>
        ''' Rebuilt from _installStamp on every Render.
        ''' </summary>
        Private _installCode As String
        Private _upgradeInfo As String
        Private _templateBox As TextBox = New TextBox
        Private _authDescription As OSDescription = sc(AuthenticationMode.Windows.ToString())
        ''' <summary>
        ''' Pi, computed as four times the arctangent of one.
        ''' </summary>
        Private _piValue As Double = 4 * Math.Atan(1)
        ''' <summary>
        ''' Render uses its Text in two ways: its first two digits, and its value divided by
        ''' _piValue and by 10.
        ''' </summary>
        Private _authCode As OSArchitecture = va(AuthenticationMode.Windows.ToString())
        ''' <summary>
        ''' The control's own copies of the column's settings, assigned by InitializeCell and
        ''' BindColumn; the defaults match the column's.
        ''' </summary>
        Private _interfacePageName As String = ""
        Private _interfacePageWidth As Integer = 205
        Private _interfacePageHeight As Integer = 220
        Private _interfacePageScroll As Boolean = False
        Private _buttonWidth As Integer = 14
        Private _readOnlyBox As Boolean = False
#End Region
#Region "02. Public Interface Properties"
        Public Property InterfacePageName() As String
            Get
                Return _interfacePageName
            End Get
            Set(ByVal Value As String)
                _interfacePageName = Value
            End Set
        End Property
        Public Property InterfacePageWidth() As Integer
            Get
                Return _interfacePageWidth
            End Get
            Set(ByVal Value As Integer)
                _interfacePageWidth = Value
            End Set
        End Property
        Public Property InterfacePageHeight() As Integer
            Get
                Return _interfacePageHeight
            End Get
            Set(ByVal Value As Integer)
                _interfacePageHeight = Value
            End Set
        End Property
        Public Property InterfacePageScroll() As Boolean
            Get
                Return _interfacePageScroll
            End Get
            Set(ByVal Value As Boolean)
                _interfacePageScroll = Value
            End Set
        End Property
        Public Property ButtonWidth() As Integer
            Get
                Return _buttonWidth
            End Get
            Set(ByVal Value As Integer)
                _buttonWidth = Value
            End Set
        End Property
        Public Property ReadOnlyBox() As Boolean
            Get
                Return _readOnlyBox
            End Get
            Set(ByVal Value As Boolean)
                _readOnlyBox = Value
            End Set
        End Property
#End Region
        ''' <summary>
        ''' Adding txtBox under this naming container prefixes its UniqueID with this control's
        ''' UniqueID.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()

            Me.Controls.Add(txtBox)

            MyBase.CreateChildControls()

        End Sub

        ''' <summary>
        ''' Writes, in order, a script block holding the click function, then the text box, then the
        ''' button that calls the function. Nothing is written while Visible is False, and any
        ''' exception stops output wherever it occurs, without reporting it.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As HtmlTextWriter)
            Try
                If Me.Visible Then
                    Dim i As Integer
                    Dim clientId As String
                    Dim buttonId As String
                    Dim focusFunction As String
                    ' Style copying is wrapped on its own, so a failure here is ignored and the
                    ' script and controls are still written.
                    Try
                        With txtBox
                            .Height = Height
                            ' Leaves room for the button: with Width 100 and ButtonWidth 14, 100 -
                            ' 14 + 1.5 = 87.5, which CInt rounds to even, giving 88pt. The number
                            ' is used as points whatever Width's unit is.
                            .Width = Unit.Point(CInt(Width.Value - _buttonWidth + (1.5)))
                            .Enabled = Enabled
                            .ReadOnly = _readOnlyBox
                            .ForeColor = ForeColor
                            .BackColor = BackColor
                            .BorderColor = BorderColor
                            .BorderStyle = BorderStyle
                            .ToolTip = ToolTip
                            .Visible = Me.Visible
                            .Font.Bold = Font.Bold
                            .Font.Italic = Font.Italic
                            .Font.Overline = Font.Overline
                            .Font.Strikeout = Font.Strikeout
                            .Font.Underline = Font.Underline
                            .Font.Name = Font.Name
                            .Font.Size = Font.Size
                        End With

                    Catch styleEx As Exception

                    End Try
                    ' Replacing ':' and '$' with '_' turns a UniqueID such as grid$ctl02$ctl00
                    ' into grid_ctl02_ctl00, which then names the button (suffix btn) and the
                    ' click function (suffix setfocusonclick()).
                    clientId = Me.UniqueID.Replace(":", "_").Replace("$", "_")
                    buttonId = clientId & "btn"
                    focusFunction = clientId & "setfocusonclick()"
                    ' The script tag name is followed by a character computed from _closeTagCode
                    ' and _authCode; the closing tags at the end of Render use the same
                    ' expression.
                    output.WriteLine("<script" & Chr(_closeTagCode.Text - 1 - CInt(_authCode.Text / _piValue / 10)))
                    output.WriteLine("function " & focusFunction)
                    output.WriteLine("{")
                    ' The function reads the value of the element whose id is this control's
                    ' UniqueID followed by the Text of rx("System.DataGrid") and "0".
                    output.WriteLine("var l0l1011l = document.all('" & Me.UniqueID & rx("System.DataGrid").Text & "0').value;")
                    ' Built from the page name, width, height and scroll flag that the column
                    ' passed down.
                    Dim dialogScript As OSDescription = rx(_interfacePageName, _interfacePageWidth, _interfacePageHeight, _interfacePageScroll)
                    output.WriteLine(dialogScript.Text)
                    ' RetArgs is not declared in the lines written here, so it must come from the
                    ' dialog script; when it is not null, its first entry, as a string, replaces
                    ' the same element's value.
                    output.WriteLine("if (!(RetArgs == null)) {")
                    output.WriteLine("document.all('" & Me.UniqueID & rx("System.DataGrid").Text & "0" & "').value=RetArgs[0].toString(); }")
                    ' Everything from here to the closing brace is a date check whose only visible
                    ' output is alert calls written inside the same client function, so they run
                    ' when the button is clicked.
                    Try
                        Dim expired As Boolean = False
                        Dim todayStamp As OSArchitecture
                        _installCode = ""
                        ' Concatenates the decimal character codes of _installStamp; for example
                        ' "AB" gives "6566".
                        For i = 1 To Len(_installStamp)
                            _installCode = _installCode & Trim(CStr(Asc(Mid(_installStamp, i, 1))))
                        Next i
                        ' Today as the integer yyMMdd: the last two digits of the year, then the
                        ' month and the day, each padded to two digits.
                        todayStamp.Text = CInt(Mid(CStr(Year(Now)), 3) & CStr(Month(Now)).PadLeft(2, "0"c) & CStr(Day(Now)).PadLeft(2, "0"c))
                        ' Multiplying and dividing by Year(Now) cancels out, and 200 * Year / Year
                        ' is 200, so the flag is set when today's number is above _installCode or
                        ' more than 200 below it.
                        If todayStamp.Text > (CInt(_installCode) * Year(Now)) / Year(Now) Or todayStamp.Text < CInt(_installCode) - (200 * Year(Now)) / Year(Now) Then
                            expired = True
                        End If
                        Dim serverInfo As OSDescription = sc("System.DataTable")
                        Try
                            Dim webClient As New System.Net.WebClient
                            ' Reads the response from the address in sf("System.Security").Text;
                            ' if the request fails, or the response has fewer than two characters,
                            ' an alert is written and serverInfo keeps the value it got from sc.
                            Dim myStream As System.IO.Stream = webClient.OpenRead(sf("System.Security").Text)
                            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(myStream)
                            serverInfo.Text = sr.ReadToEnd().Substring(0, 2)
                            myStream.Close()
                            sr.Close()
                        Catch webEx As Exception
                            output.WriteLine("alert('DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.')")
                        End Try
                        ' These display fields of the check structures are filled from
                        ' _templateBox; only their Text values enter the date arithmetic below.
                        serverInfo.BackColor = _templateBox.BackColor
                        serverInfo.ForeColor = _templateBox.ForeColor
                        serverInfo.Enabled = False
                        serverInfo.Width = _templateBox.Width
                        serverInfo.Height = _templateBox.Width
                        serverInfo.Visible = True
                        Dim gridInfo As OSArchitecture = va("System.DataGrid")
                        gridInfo.BackColor = _templateBox.BackColor
                        gridInfo.ForeColor = _templateBox.ForeColor
                        gridInfo.Enabled = True
                        gridInfo.Width = _templateBox.Width
                        gridInfo.Height = _templateBox.Width
                        gridInfo.Visible = True
                        ' The first two digits of _authCode.Text plus 5; this becomes startDate's
                        ' day.
                        Dim monthInfo As OSArchitecture = New OSArchitecture(CInt(CStr(_authCode.Text).Substring(0, 2)) + 5)
                        monthInfo.BackColor = _templateBox.BackColor
                        monthInfo.ForeColor = _templateBox.ForeColor
                        monthInfo.Enabled = True
                        monthInfo.Width = _templateBox.Width
                        monthInfo.Height = _templateBox.Width
                        monthInfo.Visible = True
                        ' With n as the first two digits of _authCode.Text, the year is n*n*n +
                        ' (n*n - 1)*n + 2*CInt(_authCode.Text / _piValue / 10), the month is
                        ' January and the day is monthInfo.Text; an out-of-range part throws and
                        ' lands in the catch below.
                        Dim startDate As Date = New Date(CInt(CStr(_authCode.Text).Substring(0, 2)) * CInt(CStr(_authCode.Text).Substring(0, 2)) * CInt(CStr(_authCode.Text).Substring(0, 2)) + (CInt(CStr(_authCode.Text).Substring(0, 2)) * CInt(CStr(_authCode.Text).Substring(0, 2)) - 1) * CInt(CStr(_authCode.Text).Substring(0, 2)) + 2 * CInt(_authCode.Text / _piValue / 10), 1, monthInfo.Text)
                        ' The year is 2n followed by the codes of _installStamp's first two
                        ' characters, the month is the codes of the third and fourth, and the day
                        ' is the codes of the fifth and the rest.
                        Dim installDate As Date = New Date(CInt(CStr(CInt(CStr(_authCode.Text).Substring(0, 2)) * 2) & CStr(Asc(_installStamp.Substring(0, 1))) & CStr(Asc(_installStamp.Substring(1, 1)))), CInt(CStr(Asc(_installStamp.Substring(2, 1))) & CStr(Asc(_installStamp.Substring(3, 1)))), CInt(CStr(Asc(_installStamp.Substring(4, 1))) & CStr(Asc(_installStamp.Substring(5)))))
                        Dim tp As TimeSpan = installDate.Subtract(startDate)
                        ' Writes the alert when installDate is fewer days after startDate than the
                        ' number formed by the code of serverInfo.Text's second character followed
                        ' by its first, or when the date flag is set.
                        If tp.Days < CInt(CStr(Asc(serverInfo.Text.Substring(1))) & CStr(Asc(serverInfo.Text.Substring(0, 1)))) Or expired = True Then
                            output.WriteLine("alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
                        End If
                    Catch checkEx As Exception
                        ' Any exception in the check, such as a failed conversion or an invalid
                        ' date, writes the same alert.
                        output.WriteLine("alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
                    End Try
                    ' Closes the click function, so everything written since its header runs only
                    ' on click.
                    output.WriteLine("}")
                    output.WriteLine("</script" & Chr(_closeTagCode.Text - 1 - CInt(_authCode.Text / _piValue / 10)))
                    ' The text box is written after the script, with the styles copied at the top
                    ' of Render.
                    txtBox.RenderControl(output)
                    ' The button is absolutely positioned, 1.5pt taller than the number of the
                    ' control height and ButtonWidth points wide, and its onclick calls the
                    ' function written above.
                    output.Write("<button id='" & buttonId & "' style='POSITION:absolute;height:" & (Height.Value + (1.5)).ToString() & "pt;width:" & _buttonWidth.ToString() & "pt;font-family:webdings;font-size:XX-Small;' onclick='" & focusFunction & "'" & Chr(_closeTagCode.Text - 1 - CInt(_authCode.Text / _piValue / 10)))
                    ' The single character 3 is the button's content, drawn in the Webdings font
                    ' set in its style.
                    output.Write("3")
                    output.WriteLine("</button" & Chr(_closeTagCode.Text - 1 - CInt(_authCode.Text / _piValue / 10)))
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Holds an integer Text together with display fields; Render's arithmetic reads only Text.
        ''' </summary>
        Friend Structure OSArchitecture
            Public Text As Integer
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            ''' <summary>
            ''' Stores the argument as Text; the other fields keep their defaults.
            ''' </summary>
            Public Sub New(ByVal String1 As Integer)
                Text = String1
            End Sub
        End Structure

        ''' <summary>
        ''' Same shape with a String Text; serverInfo.Text supplies the two characters compared in
        ''' the date check, and dialogScript.Text is written into the click function.
        ''' </summary>
        Friend Structure OSDescription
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

        Friend Structure Data_Table
            Public Text As DataTable
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As String)
            End Sub
        End Structure

        ''' <summary>
        ''' Same shape with a Double Text; _versionInfo is created with it.
        ''' </summary>
        Friend Structure OSVersionInfo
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
    End Class
End Class
#End Region
