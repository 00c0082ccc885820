' Supplies a DataGrid column whose data rows each hold a date-entry control: a text box, a
' calendar button, and client-side JavaScript that pads and checks typed dates in one of five
' field orders. InitializeCell creates a DatePickerColumnControl in item, alternating and edit
' cells and hooks DataBinding. OnDataBindingCell then copies the column's style, format, error and
' text-box settings onto that control and loads the bound field into its text box. At render time
' the nested control rewrites the text in the chosen order, emits its script block, renders the
' text box and writes a button that opens a dialog page. Render also runs an evaluation-period
' check that can add alert calls to the button's click function.
Imports System
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Imports System.Reflection
Imports System.Management
Imports System.Web.Configuration

''' <summary>
''' Holds every setting in private fields until a cell is built. No control exists per column, only
''' one per data cell, so each field is copied onto each cell's control.
''' </summary>
Public Class DatePickerColumn
    Inherits DataGridColumn

#Region " DatePickerColumn Class "
    ''' <summary>
    ''' Name of the field read from the row's DataItem in OnDataBindingCell. A name the lookup
    ''' rejects with IndexOutOfRangeException or ArgumentException surfaces as "Specified DataField
    ''' was not found."
    ''' </summary>
    Dim _DataField As String = ""
    ''' <summary>
    ''' Color.Empty means "not set". Both InitializeCell and OnDataBindingCell skip copying a color
    ''' left Empty, so the control keeps its own color.
    ''' </summary>
    Dim _foreColor As Color = Color.Empty
    Dim _backColor As Color = Color.Empty
    Dim _borderColor As Color = Color.Empty
    ''' <summary>
    ''' Unlike the colors, the border style is copied in every case, so the default None is applied
    ''' to each control.
    ''' </summary>
    Dim _borderStyle As BorderStyle = BorderStyle.None

    ''' <summary>
    ''' Height and width left at Unit.Empty are passed to CommandService with fallbacks of 15pt and
    ''' 100pt when the control is configured.
    ''' </summary>
    Dim _Height As Unit = Unit.Empty
    ''' <summary>
    ''' Copied to the inner text box only at data binding. For a TextBox, zero means no length
    ''' limit.
    ''' </summary>
    Dim _MaxLength As Integer = 0        'property: maxlength    Type: Integer
    Dim _Rows As Integer = 0             'property: rows         Type: Integer
    Dim _textMode As TextBoxMode = TextBoxMode.SingleLine     'property: textmode     Type: TextBoxMode
    Dim _toolTip As String = String.Empty   ' property: tooltip    Type: String
    Dim _width As Unit = Unit.Empty
    Dim _enabled As Boolean = True       'property: enabled      Type: Boolean
    Dim _readOnly As Boolean = False     'property: readonly     Type: Boolean
    Dim _visible As Boolean = True       'property: visible      Type: Boolean
    Dim _wrap As Boolean = True          'property: wrap         Type: Boolean
    ''' <summary>
    ''' The five font flags are copied onto the control's font in both InitializeCell and
    ''' OnDataBindingCell.
    ''' </summary>
    Dim _font_Bold As Boolean = False    'property: font.Bold    Type: Boolean
    Dim _font_Italic As Boolean = False  'property: font.Italic  Type: Boolean
    Dim _font_Overline As Boolean = False  'property: font.Overline Type: Boolean
    Dim _font_Strikeout As Boolean = False  'property: font.Strikeout Type: Boolean
    Dim _font_Underline As Boolean = False  'property: font.Underline Type: Boolean

    ''' <summary>
    ''' Left as Nothing, the control takes the containing cell's font name instead.
    ''' </summary>
    Dim _font_Name As String = Nothing ' property: font.Name   Type: String
    ''' <summary>
    ''' FontUnit.Point(0) acts as "not set". A size equal to it makes the control use the cell's
    ''' font size.
    ''' </summary>
    Dim _font_Size As FontUnit = FontUnit.Point(0)   'property: font.Size   Type: FontUnit

    ''' <summary>
    ''' Width in points reserved for the calendar button. Render sizes the text box as control width
    ''' minus this plus 1.5, so a 100pt control gets an 87.5pt text box.
    ''' </summary>
    Dim _ButtonWidth As Integer = 14
    ''' <summary>
    ''' Pivot for two-digit years in the client script. On blur, yy is expanded to 19yy or 20yy by
    ''' comparing 20yy with the current year plus this value. It is also written, padded to two
    ''' digits, into the control's "tag" attribute.
    ''' </summary>
    Dim _yearGreaterThanPresentYear As Integer = 30
    ''' <summary>
    ''' Render keeps only the first character of this value and replaces an empty value with "/".
    ''' </summary>
    Dim _DelimiterChar As String = "/"
    ''' <summary>
    ''' Chooses the field order for both the server-side reformat in Render and the generated
    ''' keystroke script.
    ''' </summary>
    Dim _Format As DateFormats = DateFormats.MMDDYYYY
    ''' <summary>
    ''' When False, the generated script drops its alert calls but still restores the last valid
    ''' value and refocuses the box.
    ''' </summary>
    Dim _ErrMessageVisible As Boolean = True

#End Region

#Region " Enums "
    ''' <summary>
    ''' Field orders. The YY variants keep only the last two year digits when Render reformats. The
    ''' nested control declares its own enum with the same numbering, and Format is assigned across
    ''' the two, so both must keep matching values.
    ''' </summary>
    Enum DateFormats
        MMDDYYYY = 0
        MMDDYY = 1
        DDMMYYYY = 2
        DDMMYY = 3
        YYYYMMDD = 4
    End Enum
#End Region

    ''' <summary>
    ''' Custom text for the client alert. Empty selects "Invalid Date! Please reenter."; otherwise
    ''' backslashes and single quotes are escaped before the text is embedded in a JavaScript
    ''' string.
    ''' </summary>
    Public ErrMsg As String = ""
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property DataField() As String
        Get
            Return _DataField
        End Get
        Set(ByVal Value As String)
            _DataField = Value
        End Set
    End Property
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
    Public Overloads Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            _borderColor = Value
        End Set
    End Property
    Public Overloads Property BorderStyle() As BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            _borderStyle = Value
        End Set
    End Property

    Public Property Height() As Unit
        Get
            Return _Height
        End Get
        Set(ByVal Value As Unit)
            _Height = Value
        End Set
    End Property
    Public Property MaxLength() As Integer
        Get
            Return _MaxLength
        End Get
        Set(ByVal Value As Integer)
            _MaxLength = Value
        End Set
    End Property
    Public Property Rows() As Integer
        Get
            Return _Rows
        End Get
        Set(ByVal Value As Integer)
            _Rows = Value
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
    Public Property Width() As Unit
        Get
            Return _width
        End Get
        Set(ByVal Value As Unit)
            _width = Value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal Value As Boolean)
            _enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Applies to the inner text box only, set during data binding.
    ''' </summary>
    Public Property ReadOnlyBox() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal Value As Boolean)
            _readOnly = Value
        End Set
    End Property
    ''' <summary>
    ''' Becomes the control's Visible. Render writes no markup at all for a control whose Visible is
    ''' False.
    ''' </summary>
    Public Property VisibleBox() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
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
    Public Property Font_Bold() As Boolean
        Get
            Return _font_Bold
        End Get
        Set(ByVal Value As Boolean)
            _font_Bold = Value
        End Set
    End Property
    Public Property Font_Italic() As Boolean
        Get
            Return _font_Italic
        End Get
        Set(ByVal Value As Boolean)
            _font_Italic = Value
        End Set
    End Property
    Public Property Font_Overline() As Boolean
        Get
            Return _font_Overline
        End Get
        Set(ByVal Value As Boolean)
            _font_Overline = Value
        End Set
    End Property
    Public Property Font_Strikeout() As Boolean
        Get
            Return _font_Strikeout
        End Get
        Set(ByVal Value As Boolean)
            _font_Strikeout = Value
        End Set
    End Property
    Public Property Font_Underline() As Boolean
        Get
            Return _font_Underline
        End Get
        Set(ByVal Value As Boolean)
            _font_Underline = Value
        End Set
    End Property

    Public Property Font_Name() As String
        Get
            Return _font_Name
        End Get
        Set(ByVal Value As String)
            _font_Name = Value
        End Set
    End Property

    Public Property Font_Size() As FontUnit
        Get
            Return _font_Size
        End Get
        Set(ByVal Value As FontUnit)
            _font_Size = Value
        End Set
    End Property

    Public Property ButtonWidth() As Integer
        Get
            Return _ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            _ButtonWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied to the control and into its "tag" attribute at binding time, and written into the
    ''' client script by Render.
    ''' </summary>
    Public Property yearGreaterThanPresentYear() As Integer
        Get
            Return _yearGreaterThanPresentYear
        End Get
        Set(ByVal Value As Integer)
            _yearGreaterThanPresentYear = Value
        End Set
    End Property

    ''' <summary>
    ''' Render rewrites this on the control (first character only, "/" when empty), not on the
    ''' column.
    ''' </summary>
    Public Property DelimiterChar() As String
        Get
            Return _DelimiterChar
        End Get
        Set(ByVal Value As String)
            _DelimiterChar = Value
        End Set
    End Property

    Public Property Format() As DateFormats
        Get
            Return _Format
        End Get
        Set(ByVal Value As DateFormats)
            _Format = Value
        End Set
    End Property

    Public Property ErrMessageVisible() As Boolean
        Get
            Return _ErrMessageVisible
        End Get
        Set(ByVal Value As Boolean)
            _ErrMessageVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the public ErrMsg field, so setting either one changes the same text.
    ''' </summary>
    Public Property ErrMessage() As String
        Get
            Return ErrMsg
        End Get
        Set(ByVal Value As String)
            ErrMsg = Value
        End Set
    End Property


    ''' <summary>
    ''' Header cells show HeaderText. Item, alternating and edit cells get a new
    ''' DatePickerColumnControl and a DataBinding handler. Footer, separator, pager and other cell
    ''' types get only the base initialization and no handler.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal columnIndex As Integer, ByVal itemType As ListItemType)
        MyBase.InitializeCell(cell, columnIndex, itemType)

        ' Set only for data rows. It gates the AddHandler below so header and other cells never
        ' run OnDataBindingCell.
        Dim boundCell As Object = Nothing
        Select Case itemType
            Case ListItemType.Header
                'display column name as header 
                cell.Text = Me.HeaderText
            Case ListItemType.AlternatingItem, ListItemType.EditItem, ListItemType.Item
                boundCell = cell

                ' Styles are applied here so the control is configured even before binding.
                ' OnDataBindingCell applies them again together with the text-box, tag and error
                ' settings that are set only there.
                Dim _DatePickerObject As New DatePickerColumnControl
                With _DatePickerObject
                    If Not _foreColor.Equals(Color.Empty) Then .ForeColor = _foreColor
                    If Not _backColor.Equals(Color.Empty) Then .BackColor = _backColor
                    If Not _borderColor.Equals(Color.Empty) Then .BorderColor = _borderColor
                    .BorderStyle = _borderStyle
                    Dim service As New CommandService
                    ' Unset (Empty) sizes are passed with a 15pt height and 100pt width fallback.
                    .Height = service.Heignt(_Height, Unit.Point(15))
                    .Width = service.Width(_width, Unit.Point(100))
                    .ButtonWidth = _ButtonWidth
                    .yearGreaterThanPresentYear = _yearGreaterThanPresentYear
                    .ToolTip = _toolTip
                    .Enabled = _enabled
                    .Visible = _visible

                    .Font.Bold = IIf(IsNothing(_font_Bold), cell.Font.Bold, _font_Bold)
                    .Font.Italic = IIf(IsNothing(_font_Italic), cell.Font.Italic, _font_Italic)
                    .Font.Overline = IIf(IsNothing(_font_Overline), cell.Font.Overline, _font_Overline)
                    .Font.Strikeout = IIf(IsNothing(_font_Strikeout), cell.Font.Strikeout, _font_Strikeout)
                    .Font.Underline = IIf(IsNothing(_font_Underline), cell.Font.Underline, _font_Underline)
                    .Font.Name = IIf(IsNothing(_font_Name), cell.Font.Name, _font_Name)
                    .Font.Size = IIf(_font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, _font_Size)
                    ' The cell width is set in points from the numeric value of the control's
                    ' width. With the 100pt fallback the cell becomes 100pt wide.
                    cell.Width = Unit.Point(.Width.Value)
                    .Format = _Format
                    .DelimiterChar = _DelimiterChar
                End With
                ' This must be the cell's first control, because OnDataBindingCell reaches it as
                ' Controls(0). Adding another control before it would make that cast fail.
                cell.Controls.Add(_DatePickerObject)
        End Select

        If Not IsNothing(boundCell) Then
            AddHandler cell.DataBinding, AddressOf Me.OnDataBindingCell
        End If

    End Sub

    ''' <summary>
    ''' Runs once per data row when the grid binds. The cell's NamingContainer is the DataGridItem
    ''' whose DataItem holds the row's values.
    ''' </summary>
    Private Sub OnDataBindingCell(ByVal sender As Object, ByVal e As EventArgs)
        Dim cell As TableCell
        Dim CurrentBind As DataGridItem

        cell = CType(sender, TableCell)
        CurrentBind = CType(cell.NamingContainer, DataGridItem)
        Dim _DatePickerObject As DatePickerColumnControl

        ' Relies on InitializeCell having added the date control as the cell's first control.
        _DatePickerObject = CType(cell.Controls(0), DatePickerColumnControl)

        With _DatePickerObject
            If Not _foreColor.Equals(Color.Empty) Then .ForeColor = _foreColor
            If Not _backColor.Equals(Color.Empty) Then .BackColor = _backColor
            If Not _borderColor.Equals(Color.Empty) Then .BorderColor = _borderColor
            .BorderStyle = _borderStyle
            Dim service As New CommandService
            .Height = service.Heignt(_Height, Unit.Point(15))
            .Width = service.Width(_width, Unit.Point(100))

            .ButtonWidth = _ButtonWidth
            .yearGreaterThanPresentYear = _yearGreaterThanPresentYear
            .ToolTip = _toolTip
            .Enabled = _enabled
            .Visible = _visible

            .Font.Bold = IIf(IsNothing(_font_Bold), cell.Font.Bold, _font_Bold)
            .Font.Italic = IIf(IsNothing(_font_Italic), cell.Font.Italic, _font_Italic)
            .Font.Overline = IIf(IsNothing(_font_Overline), cell.Font.Overline, _font_Overline)
            .Font.Strikeout = IIf(IsNothing(_font_Strikeout), cell.Font.Strikeout, _font_Strikeout)
            .Font.Underline = IIf(IsNothing(_font_Underline), cell.Font.Underline, _font_Underline)
            .Font.Name = IIf(IsNothing(_font_Name), cell.Font.Name, _font_Name)
            .Font.Size = IIf(_font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, _font_Size)
            .Format = _Format
            .DelimiterChar = _DelimiterChar
            ' Combines the zero-padded pivot with the format name. A pivot of 30 with MMDDYYYY
            ' gives "30MMDDYYYY", and a pivot of 5 with DDMMYY gives "05DDMMYY".
            .Attributes.Add("tag", _yearGreaterThanPresentYear.ToString.PadLeft(2, "0") & _Format.ToString)
            ' Error display and message are set only at binding, so they take the column's values
            ' as of DataBind.
            .ErrMessageVisible = ErrMessageVisible
            .ErrMessage = ErrMsg
            ' Text-box options are applied only here, not in InitializeCell.
            .txtBox.ReadOnly = _readOnly
            .txtBox.MaxLength = _MaxLength
            .txtBox.Rows = _Rows
            .txtBox.TextMode = _textMode
            .txtBox.Wrap = _wrap

            ' A lookup failure becomes a general exception with a fixed message. Any other
            ' failure, such as converting a DBNull value to String, leaves the box empty instead
            ' of stopping the bind.
            Try
                .txtBox.Text = CurrentBind.DataItem(_DataField)
            Catch ex As IndexOutOfRangeException
                Throw New System.Exception("Specified DataField was not found.")
            Catch ex As ArgumentException
                Throw New System.Exception("Specified DataField was not found.")

            Catch ex As Exception

                _DatePickerObject.txtBox.Text = ""
            End Try
        End With

    End Sub


    Private Partial Class DatePickerColumnControl
        Inherits System.Web.UI.WebControls.WebControl
        Implements INamingContainer

        ''' <summary>
        ''' The inner text box is public so the column can set its text and options directly.
        ''' CreateChildControls adds it as a child, and Render draws it after the script.
        ''' </summary>
        Public txtBox As New TextBox
        ''' <summary>
        ''' These values are computed once per control from Atan, Exp, the current month's day count
        ''' and the results of gt and uv. Render derives a single character from _tagCharBase,
        ''' _baseCode and _pi and writes it at many points in the markup and script.
        ''' </summary>
        Dim _piEstimate As q = New q(0.1608 + CInt(4 * Atan(1)))
        ''' <summary>
        ''' Field initializers run in declaration order. This line reads _pi, which is declared
        ''' below it, so it sees _pi before _pi's own initializer runs; reordering these fields
        ''' changes the result.
        ''' </summary>
        Dim _tagCharBase As n = New n(CInt(Mid(CStr(Exp(CInt(_pi) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Dim _trialDate As String = ""
        Dim _lastUpgradeKey As String = "WindowsLastUpgrade"
        Dim _trialKey As String
        Dim _reserved As String
        ''' <summary>
        ''' Source of the colors and sizes copied onto the holder structures in Render's evaluation
        ''' block.
        ''' </summary>
        Dim _trialTextBox As New TextBox
        Dim _trialInfo As o = gt(AuthenticationMode.Windows.ToString())
        Dim _pi As Double = 4 * Atan(1)
        Dim _baseCode As n = uv(AuthenticationMode.Windows.ToString())

        ''' <summary>
        ''' Adds the text box to Controls so it takes part in the page lifecycle and gets a UniqueID
        ''' under this naming container.
        ''' </summary>
        Protected Overloads Overrides Sub CreateChildControls()
            Me.Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub

        ''' <summary>
        ''' The control keeps its own copies of the column settings. Their defaults match the
        ''' column's, so an unbound control behaves the same as a column left at defaults.
        ''' </summary>
        Dim _defaultCurrentDate As Boolean = True ' Property:  DefaultCurrentDate   Type: Boolean
        Dim _yearGreaterThanPresentYear As Integer = 30 ' Property:  yearGreaterThanPresentYear   Type: Integer
        Dim _ButtonWidth As Integer = 14 ' Property:  ButtonWidth      Type: Integer
        Dim _DelimiterChar As String = "/" ' Property:  DelimiterChar   Type: String
        Dim _Format As DateFormats = DateFormats.MMDDYYYY
        Dim _ErrMessageVisible As Boolean = True

        Enum DateFormats
            MMDDYYYY = 0
            MMDDYY = 1
            DDMMYYYY = 2
            DDMMYY = 3
            YYYYMMDD = 4
        End Enum

        Public Overloads Property DefaultCurrentDate() As Boolean
            Get
                Return _defaultCurrentDate
            End Get
            Set(ByVal Value As Boolean)
                _defaultCurrentDate = Value
            End Set
        End Property

        Public Property yearGreaterThanPresentYear() As Integer
            Get
                Return _yearGreaterThanPresentYear
            End Get
            Set(ByVal Value As Integer)
                _yearGreaterThanPresentYear = Value
            End Set
        End Property

        Public Property ButtonWidth() As Integer
            Get
                Return _ButtonWidth
            End Get
            Set(ByVal Value As Integer)
                _ButtonWidth = Value
            End Set
        End Property

        Public Property DelimiterChar() As String
            Get
                Return _DelimiterChar
            End Get
            Set(ByVal Value As String)
                _DelimiterChar = Value
            End Set
        End Property

        Public Property Format() As DateFormats
            Get
                Return _Format
            End Get
            Set(ByVal Value As DateFormats)
                _Format = Value
            End Set
        End Property

        Public Property ErrMessageVisible() As Boolean
            Get
                Return _ErrMessageVisible
            End Get
            Set(ByVal Value As Boolean)
                _ErrMessageVisible = Value
            End Set
        End Property
        Public ErrMsg As String = ""
        Public Property ErrMessage() As String
            Get
                Return ErrMsg
            End Get
            Set(ByVal Value As String)
                ErrMsg = Value
            End Set
        End Property

        ''' <summary>
        ''' The whole body sits in a Try with an empty Catch. An exception ends output at that
        ''' point, leaving whatever markup was already written and no error.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)


            Try
                If Me.Visible = True Then

                    Try
                        With txtBox
                            .Height = Height
                            ' Leaves room for the absolutely positioned button. A 100pt control
                            ' with a 14pt button gives an 87.5pt text box.
                            .Width = Unit.Point(Width.Value - _ButtonWidth + 1.5)
                            .Enabled = Enabled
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
                    Catch ex As Exception
                    End Try

                    Dim _Date As String = ""

                    Try
                        ' Empty text is left empty. Other text is parsed with Convert.ToDateTime
                        ' under the current culture, and text that fails to parse is left
                        ' unchanged because the exception is swallowed.
                        If Not txtBox.Text.Equals(String.Empty) Then
                            Dim _DateAsDate As DateTime = Convert.ToDateTime(txtBox.Text)
                            ' Rebuilds the text in the chosen order with two-digit month and day.
                            ' Month 3 and day 5 become "03/05/" plus the year in MMDDYYYY, and
                            ' "05/03/" plus the year in DDMMYYYY. The YY cases use
                            ' Year.Substring(2), keeping the last two digits.
                            Select Case _Format
                                Case DateFormats.MMDDYYYY
                                    _Date = _DateAsDate.Month.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Day.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Year.ToString
                                Case DateFormats.MMDDYY
                                    _Date = _DateAsDate.Month.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Day.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Year.ToString.Substring(2)
                                Case DateFormats.DDMMYYYY
                                    _Date = _DateAsDate.Day.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Month.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Year.ToString
                                Case DateFormats.DDMMYY
                                    _Date = _DateAsDate.Day.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Month.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Year.ToString.Substring(2)
                                Case DateFormats.YYYYMMDD
                                    _Date = _DateAsDate.Year.ToString & _DelimiterChar & _DateAsDate.Month.ToString.PadLeft(2, "0") & _DelimiterChar & _DateAsDate.Day.ToString.PadLeft(2, "0")
                            End Select
                            ' _Date is also embedded in the script as the value restored after an
                            ' invalid entry, so an empty or unparsed box restores to "".
                            txtBox.Text = _Date
                        End If
                    Catch ex As Exception
                    End Try

                    ' Replaces ':' and '$' in UniqueID with '_' so it can prefix JavaScript
                    ' identifiers. Every script function and variable carries this prefix, which
                    ' keeps several controls on one page from overwriting each other's script.
                    Dim uomatSpan As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")

                    ' The other element IDs and function names are built by adding fixed suffixes
                    ' to the same prefix.
                    Dim uomatSpanMain As String = "main" & uomatSpan


                    Dim uomatbutton As String = uomatSpan & "btn"


                    Dim uomatTd As String = uomatSpan & "td"

                    Dim uomata1 As String = uomatSpan & "_a1"

                    Dim uomatsetfocusonclick As String = uomatSpan & "setfocusonclick()"
                    Dim uomatShowCal As String = uomatSpan & "showCal()"
                    Dim uomatdonothing As String = uomatSpan & "donothing()"
                    Dim uomatgetover As String = uomatSpan & "getover()"
                    Dim uomatgetout As String = uomatSpan & "getout()"
                    Dim uomatkeyup As String = uomatSpan & "keyup()"

                    ' Opens the script block. The tag's closing character is the computed
                    ' character described at the fields.
                    output.WriteLine("<script" & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)))
                    ' over is unprefixed, so all date controls on the page share one global flag,
                    ' toggled by the buttons' mouse handlers.
                    output.WriteLine("over=0")
                    ' Both events call the same handler. The last argument is false for key-up and
                    ' true for blur, and only blur runs the full-length checks and the year
                    ' expansion.
                    txtBox.Attributes.Add("onKeyUp", uomatSpan & "l01101l1(this,this.value,event,false)")
                    txtBox.Attributes.Add("onBlur", uomatSpan & "l01101l1(this,this.value,event,true)")

                    ' The delimiter is normalized on the control itself before it is emitted, so
                    ' later reads of DelimiterChar return the normalized value.
                    If _DelimiterChar = "" Then _DelimiterChar = "/"
                    If _DelimiterChar.Length > 1 Then _DelimiterChar = Mid(_DelimiterChar, 1, 1)
                    output.WriteLine("var " & uomatSpan & "l01O1l01 = '" & _DelimiterChar & "';")

                    ' Set by the validator function to a code from 1 to 10 naming the check that
                    ' failed.
                    output.WriteLine("var " & uomatSpan & "err = 0;")
                    ' Main handler. Its parameters are the input element, its current value, the
                    ' event and the blur flag; it returns false after rewriting the value.
                    output.WriteLine("function " & uomatSpan & "l01101l1(l1110l01, l0110101, e, l11O1001) {")
                    ' Takes the key code from e.which where window.Event exists, otherwise from
                    ' e.keyCode.
                    output.WriteLine("var lO1O1l01 = (window.Event) ? e.which : e.keyCode;")
                    ' When the last typed character is the delimiter, a one-digit field is padded.
                    ' "3/" becomes "03/", and "03/5/" becomes "03/05/". YYYYMMDD checks positions
                    ' 4 and 7 instead of 2 and 5. When the delimiter is ':' the generated line
                    ' appends one more delimiter.
                    output.WriteLine("if (l1110l01.value.substr(l0110101.length - 1, 1) == " & uomatSpan & "l01O1l01) {")
                    If _Format = DateFormats.YYYYMMDD Then
                        output.WriteLine("if (l0110101.length == 4) {")
                        output.WriteLine("l1110l01.value = '0' + l1110l01.value" & IIf(_DelimiterChar = ":", "+" & uomatSpan & "l01O1l01", "") & ";")
                        output.WriteLine("return false; }")
                        output.WriteLine("if (l0110101.length == 7) {")
                        output.WriteLine("l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " & uomatSpan & "l01O1l01" & IIf(_DelimiterChar = ":", "+" & uomatSpan & "l01O1l01", "") & ";")
                    Else
                        output.WriteLine("if (l0110101.length == 2) {")
                        output.WriteLine("l1110l01.value = '0' + l1110l01.value" & IIf(_DelimiterChar = ":", "+" & uomatSpan & "l01O1l01", "") & ";")
                        output.WriteLine("return false; }")
                        output.WriteLine("if (l0110101.length == 5) {")
                        output.WriteLine("l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & uomatSpan & "l01O1l01" & IIf(_DelimiterChar = ":", "+" & uomatSpan & "l01O1l01", "") & ";")
                    End If
                    output.WriteLine("return false; }")
                    output.WriteLine("}")

                    ' Cuts the value to 10 characters for four-digit-year formats and to 8 for
                    ' two-digit-year formats.
                    If _Format = DateFormats.YYYYMMDD Or _Format = DateFormats.MMDDYYYY Or _Format = DateFormats.DDMMYYYY Then
                        output.WriteLine("if (l0110101.length > 10) {")
                        output.WriteLine("    l1110l01.value =  l1110l01.value.substr(0, 10);")
                    Else
                        output.WriteLine("if (l0110101.length > 8) {")
                        output.WriteLine("    l1110l01.value =  l1110l01.value.substr(0, 8);")
                    End If
                    output.WriteLine("    return false;")
                    output.WriteLine("}")

                    ' A first month digit above 1 cannot start a two-digit month, so it is
                    ' completed at once. In MM formats "4" becomes "04/"; in DD formats "12/4"
                    ' becomes "12/04/"; in YYYYMMDD the sixth character is padded the same way.
                    If _Format = DateFormats.MMDDYYYY Or _Format = DateFormats.MMDDYY Then
                        output.WriteLine("if (l0110101.length == 1 && parseInt(l1110l01.value, 10) > 1) {")
                        output.WriteLine("    l1110l01.value = '0' + l1110l01.value + " & uomatSpan & "l01O1l01;")
                    ElseIf _Format = DateFormats.DDMMYYYY Or _Format = DateFormats.DDMMYY Then
                        output.WriteLine("if (l0110101.length == 4 && parseInt(l1110l01.value.substr(3, 1), 10) > 1) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & uomatSpan & "l01O1l01;")
                    Else
                        output.WriteLine("if (l0110101.length == 6 && parseInt(l1110l01.value.substr(5, 1), 10) > 1) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " & uomatSpan & "l01O1l01;")
                    End If
                    output.WriteLine("    return false; }")
                    ' A two-digit month above 12 is split into month and day. In MM formats "15"
                    ' becomes "01/05/" and "13" becomes "01/3". In DD formats "25/13" becomes
                    ' "25/01/3".
                    If _Format = DateFormats.MMDDYYYY Or _Format = DateFormats.MMDDYY Then
                        output.WriteLine("if (l0110101.length == 2 && parseInt(l1110l01.value, 10) > 12) {")
                        output.WriteLine("  if (parseInt(l1110l01.value, 10) > 13) {")
                        output.WriteLine("    l1110l01.value = '0' + l1110l01.value.substr(0, 1) + " & uomatSpan & "l01O1l01 + '0' + l1110l01.value.substr(1) +'" & _DelimiterChar & "';")
                        output.WriteLine("  }else{")
                        output.WriteLine("    l1110l01.value = '0' + l1110l01.value.substr(0, 1) + " & uomatSpan & "l01O1l01 + l1110l01.value.substr(1);}")
                    ElseIf _Format = DateFormats.DDMMYYYY Or _Format = DateFormats.DDMMYY Then
                        output.WriteLine("if (l0110101.length == 5 && parseInt(l1110l01.value.substr(3), 10) > 12) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & uomatSpan & "l01O1l01 + l1110l01.value.substr(4);")
                    Else
                        output.WriteLine("if (l0110101.length == 7 && parseInt(l1110l01.value.substr(5), 10) > 12) {")
                        output.WriteLine("  if (parseInt(parseInt(l1110l01.value.substr(5), 10), 10) > 13) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " & uomatSpan & "l01O1l01 + '0' + l1110l01.value.substr(6);")
                        output.WriteLine("  }else{")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 5) + '0' + l1110l01.value.substr(5, 1) + " & uomatSpan & "l01O1l01 + l1110l01.value.substr(6);}")
                    End If
                    output.WriteLine("  return false; }")
                    ' A first day digit above 3 cannot start a two-digit day. In MM formats "03/5"
                    ' becomes "03/05/"; in DD formats "5" becomes "05/"; in YYYYMMDD the ninth
                    ' character is zero-padded.
                    If _Format = DateFormats.MMDDYYYY Or _Format = DateFormats.MMDDYY Then
                        output.WriteLine("if (l0110101.length == 4 && parseInt(l1110l01.value.substr(3, 1), 10) > 3) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & uomatSpan & "l01O1l01;")
                    ElseIf _Format = DateFormats.DDMMYYYY Or _Format = DateFormats.DDMMYY Then
                        output.WriteLine("if (l0110101.length == 1 && parseInt(l1110l01.value, 10) > 3) {")
                        output.WriteLine("    l1110l01.value = '0' + l1110l01.value + " & uomatSpan & "l01O1l01;")
                    Else
                        output.WriteLine("if (l0110101.length == 9 && parseInt(l1110l01.value.substr(8, 1), 10) > 3) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 8) + '0' + l1110l01.value.substr(8);")
                    End If
                    output.WriteLine("    return false; }")
                    ' A two-digit day above 31 is split. In MM formats "03/45" becomes "03/04/5"
                    ' and in DD formats "45" becomes "04/05/". In YYYYMMDD the last digit is
                    ' dropped, leaving nine characters.
                    If _Format = DateFormats.MMDDYYYY Or _Format = DateFormats.MMDDYY Then
                        output.WriteLine("if (l0110101.length == 5 && parseInt(l1110l01.value.substr(3), 10) > 31) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 3) + '0' + l1110l01.value.substr(3, 1) + " & uomatSpan & "l01O1l01 + l1110l01.value.substr(4);")
                    ElseIf _Format = DateFormats.DDMMYYYY Or _Format = DateFormats.DDMMYY Then
                        output.WriteLine("if (l0110101.length == 2 && parseInt(l1110l01.value, 10) > 31) {")
                        output.WriteLine("    l1110l01.value = '0' + l1110l01.value.substr(0, 1) + " & uomatSpan & "l01O1l01 + '0' + l1110l01.value.substr(1) +'" & _DelimiterChar & "';")
                    Else
                        output.WriteLine("if (l0110101.length == 10 && parseInt(l1110l01.value.substr(8), 10) > 31) {")
                        output.WriteLine("    l1110l01.value = l1110l01.value.substr(0, 9);")
                    End If
                    output.WriteLine("    return false; }")
                    ' Letters, space, '/' and '-'. The whole current value is searched in this
                    ' string; when the comparison with the computed character holds, the last
                    ' character is removed.
                    output.WriteLine("var l0lO1111 = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/-';")
                    output.WriteLine("if (l0lO1111.indexOf(l0110101) " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "= 1) {")
                    output.WriteLine("	l1110l01.value = l1110l01.value.substr(0, (l0110101.length-1));")
                    output.WriteLine("	return false; }")
                    ' Key code 8 is Backspace, which is left alone so the user can delete.
                    output.WriteLine("if (lO1O1l01 == 8)")
                    output.WriteLine("	{ return false; }")
                    output.WriteLine("else {")
                    ' Key codes in this list continue to the length checks; any other key removes
                    ' the last character in the final else. The list covers 48–57 and 96–105
                    ' (top-row and keypad digits) plus 47, 58, 59 and 95.
                    output.WriteLine("var l01O1111 = '47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
                    output.WriteLine("if (l01O1111.indexOf(lO1O1l01) != -1) {")
                    ' On blur with a partial value, two-digit-year formats at length 7 get a zero
                    ' before the last digit, so "03/05/9" becomes "03/05/09". YYYYMMDD at length 9
                    ' is padded the same way. Any other partial value shows the alert and restores
                    ' _Date.
                    output.WriteLine("	if (((l0110101.length < 8 && l11O1001) || (l0110101.length == 9 && l11O1001)) && (l0110101.length " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "=1)) {")
                    output.WriteLine("  	if (l0110101.length == 7) {")
                    If _Format <> DateFormats.MMDDYYYY And _Format <> DateFormats.DDMMYYYY Then
                        output.WriteLine("  		var sss = l1110l01.value;")
                        output.WriteLine("  		l1110l01.value = sss.substr(0,6) + '0' + sss.substr(6);")
                        output.WriteLine("		    return false;")
                    End If
                    output.WriteLine("	    }else{")
                    If _Format = DateFormats.YYYYMMDD Then
                        output.WriteLine("  	if (l0110101.length == 9) {")
                        output.WriteLine("  		var sss = l1110l01.value;")
                        output.WriteLine("  		l1110l01.value = sss.substr(0,8) + '0' + sss.substr(8);")
                        output.WriteLine("		    return false;}")
                    End If
                    If ErrMessageVisible Then output.WriteLine("		alert('" & IIf(ErrMsg = "", "Invalid Date! Please reenter.", Replace(Replace(ErrMsg, "\", "\\"), "'", "\'")) & "');")
                    output.WriteLine("		    l1110l01.value = '" & _Date & "';")
                    output.WriteLine("		    l1110l01.focus();")
                    output.WriteLine("		    return true;")
                    output.WriteLine("	    }")
                    output.WriteLine("	}")
                    ' Full-value branch, reached only on blur. It splits the value into mMonth,
                    ' mDay and mYear by the format's positions before checking.
                    output.WriteLine("	if (l0110101.length " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "= 7 && l11O1001) {")
                    If _Format = DateFormats.MMDDYYYY Then
                        output.WriteLine("		var mMonth = l1110l01.value.substr(0,2);")
                        output.WriteLine("		var mDay = l1110l01.value.substr(3,2);")
                        output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                        ' A one- or two-digit year is padded to two digits and prefixed with 19 or
                        ' 20 by comparing 20yy with the current year plus the pivot. The value is
                        ' then rebuilt with the delimiter.
                        output.WriteLine("		if (mYear.length <= 2 && l11O1001) {")
                        output.WriteLine("			var mToday = new Date();")
                        output.WriteLine("			var checkYear = mToday.getFullYear() + " & _yearGreaterThanPresentYear.ToString & ";")
                        output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                        output.WriteLine("			var mCheckYear = '20' + mYear;")
                        output.WriteLine("			if (mCheckYear " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                        output.WriteLine("			l1110l01.value = mMonth + " & uomatSpan & "l01O1l01 + mDay + " & uomatSpan & "l01O1l01 + mYear;")
                        output.WriteLine("		}")
                        output.WriteLine("		if (mYear.length < 4) {")
                    ElseIf _Format = DateFormats.MMDDYY Then
                        output.WriteLine("		var mMonth = l1110l01.value.substr(0,2);")
                        output.WriteLine("		var mDay = l1110l01.value.substr(3,2);")
                        output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                        ' Two-digit-year formats need at least two year digits; a shorter year
                        ' falls into the shared alert-and-restore block below.
                        output.WriteLine("		if (mYear.length < 2) {")
                    ElseIf _Format = DateFormats.DDMMYYYY Then
                        output.WriteLine("		var mMonth = l1110l01.value.substr(3,2);")
                        output.WriteLine("		var mDay = l1110l01.value.substr(0,2);")
                        output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                        output.WriteLine("		if (mYear.length <= 2 && l11O1001) {")
                        output.WriteLine("			var mToday = new Date();")
                        output.WriteLine("			var checkYear = mToday.getFullYear() + " & _yearGreaterThanPresentYear.ToString & ";")
                        output.WriteLine("		    if (mYear.length == 1) {mYear = '0' + mYear;}")
                        output.WriteLine("			var mCheckYear = '20' + mYear;")
                        output.WriteLine("			if (mCheckYear " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "= checkYear) { mYear = '19' + mYear; } else { mYear = '20' + mYear; }")
                        output.WriteLine("			l1110l01.value = mDay + " & uomatSpan & "l01O1l01 + mMonth + " & uomatSpan & "l01O1l01 + mYear;")
                        output.WriteLine("		}")
                        output.WriteLine("		if (mYear.length < 4) {")
                    ElseIf _Format = DateFormats.DDMMYY Then
                        output.WriteLine("		var mMonth = l1110l01.value.substr(3,2);")
                        output.WriteLine("		var mDay = l1110l01.value.substr(0,2);")
                        output.WriteLine("		var mYear = l1110l01.value.substr(6);")
                        output.WriteLine("		if (mYear.length < 2) {")
                    Else
                        output.WriteLine("		var mMonth = l1110l01.value.substr(5,2);")
                        output.WriteLine("		var mDay = l1110l01.value.substr(8,2);")
                        output.WriteLine("		var mYear = l1110l01.value.substr(0,4);")
                        output.WriteLine("		if (mYear.length < 4) {")
                    End If
                    ' Shared body of the short-year test opened by whichever format branch ran
                    ' above.
                    If ErrMessageVisible Then output.WriteLine("		alert('" & IIf(ErrMsg = "", "Invalid Date! Please reenter.", Replace(Replace(ErrMsg, "\", "\\"), "'", "\'")) & "');")
                    output.WriteLine("			l1110l01.value = '" & _Date & "';")
                    output.WriteLine("			l1110l01.focus();")
                    output.WriteLine("		}")
                    ' Always built in month, day, year order regardless of format, because the
                    ' validator takes the first part as month and the second as day.
                    output.WriteLine("		var l0110101Check = mMonth + " & uomatSpan & "l01O1l01 + mDay + " & uomatSpan & "l01O1l01 + mYear;")
                    output.WriteLine("		if (!" & uomatSpan & "l1101001(l0110101Check)) {")
                    If ErrMessageVisible Then output.WriteLine("		alert('" & IIf(ErrMsg = "", "Invalid Date! Please reenter.", Replace(Replace(ErrMsg, "\", "\\"), "'", "\'")) & "');")
                    output.WriteLine("			l1110l01.value = '" & _Date & "';")
                    output.WriteLine("			l1110l01.focus();")
                    output.WriteLine("			return true; }")
                    output.WriteLine("		return true;")
                    output.WriteLine("	}")
                    output.WriteLine("	else {")
                    If _Format = DateFormats.YYYYMMDD Then
                        output.WriteLine("		if (l0110101.length == 4) { l1110l01.value = l0110101" & "+" & uomatSpan & "l01O1l01; }")
                        output.WriteLine("		if (l0110101.length == 7) { l1110l01.value = l0110101" & "+" & uomatSpan & "l01O1l01; }")
                    Else
                        output.WriteLine("		if (l0110101.length == 2) { l1110l01.value = l0110101" & "+" & uomatSpan & "l01O1l01; }")
                        output.WriteLine("		if (l0110101.length == 5) { l1110l01.value = l0110101" & "+" & uomatSpan & "l01O1l01; }")
                    End If
                    ' A partial value of a delimiter-free segment gets the delimiter appended once
                    ' the field is complete. "03" becomes "03/", and in YYYYMMDD a four-character
                    ' year gets the delimiter added.
                    output.WriteLine("		return true;")
                    output.WriteLine("	}")
                    output.WriteLine("	return false;")
                    output.WriteLine("}")
                    output.WriteLine("else {")
                    output.WriteLine("	l1110l01.value = l1110l01.value.substr(0, (l0110101.length-1));")
                    output.WriteLine("	return false; }")
                    output.WriteLine("}")
                    output.WriteLine("}")
                    ' Validator. It returns true for an empty string. It splits on '$', '^', '|',
                    ' ';' or the delimiter and needs exactly three parts, else err 1. With no
                    ' separator found and a length test passed, it takes two, two and the rest
                    ' characters.
                    output.WriteLine("function " & uomatSpan & "l1101001(objName) {")
                    output.WriteLine("	var l10111O1;")
                    output.WriteLine("	var l1011101;")
                    output.WriteLine("	var l1010101;")
                    output.WriteLine("	var l101l101;")
                    output.WriteLine("	var l1O10101;")
                    output.WriteLine("	var l1Ol0101;")
                    output.WriteLine("	var llO10101;")
                    output.WriteLine("	var llO1010l;")
                    output.WriteLine("	var xyu3HAET = false;")
                    output.WriteLine("	var l1O1010l = objName;")
                    output.WriteLine("	var yourBonnieWroteHacker = new Array('$', '^', '|', ';', '" & _DelimiterChar & "');")
                    output.WriteLine("	var l101010l;")
                    output.WriteLine("	var l1001101 = new Array(12);")
                    output.WriteLine("	l1001101[0] = 'Jan';")
                    output.WriteLine("	l1001101[1] = 'Feb';")
                    output.WriteLine("	l1001101[2] = 'Mar';")
                    output.WriteLine("	l1001101[3] = 'Apr';")
                    output.WriteLine("	l1001101[4] = 'May';")
                    output.WriteLine("	l1001101[5] = 'Jun';")
                    output.WriteLine("	l1001101[6] = 'Jul';")
                    output.WriteLine("	l1001101[7] = 'Aug';")
                    output.WriteLine("	l1001101[8] = 'Sep';")
                    output.WriteLine("	l1001101[9] = 'Oct';")
                    output.WriteLine("	l1001101[10] = 'Nov';")
                    output.WriteLine("	l1001101[11] = 'Dec';")
                    output.WriteLine("	l10111O1 = objName;")
                    output.WriteLine("	if (l10111O1.length < 1) { return true; }")
                    output.WriteLine("	for (l101010l = 0; l101010l < yourBonnieWroteHacker.length; l101010l++) {")
                    output.WriteLine("		if (l10111O1.indexOf(yourBonnieWroteHacker[l101010l]) != -1) {")
                    output.WriteLine("			l1011101 = l10111O1.split(yourBonnieWroteHacker[l101010l]);")
                    output.WriteLine("			if (l1011101.length != 3) {")
                    output.WriteLine("				" & uomatSpan & "err = 1;")
                    output.WriteLine("				return false; }")
                    output.WriteLine("			else {")
                    output.WriteLine("				l1010101 = l1011101[0];")
                    output.WriteLine("				l101l101 = l1011101[1];")
                    output.WriteLine("				l1O10101 = l1011101[2]; }")
                    output.WriteLine("			xyu3HAET = true; }")
                    output.WriteLine("	}")
                    output.WriteLine("	if (xyu3HAET == false) {")
                    output.WriteLine("		if (l10111O1.length" & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "5) {")
                    output.WriteLine("			l1010101 = l10111O1.substr(0, 2);")
                    output.WriteLine("			l101l101 = l10111O1.substr(2, 2);")
                    output.WriteLine("			l1O10101 = l10111O1.substr(4); }")
                    output.WriteLine("	}")
                    ' A two-digit year is read as 20yy for the day-count checks only; the field
                    ' value is not changed here.
                    output.WriteLine("	if (l1O10101.length == 2) { l1O10101 = '20' + l1O10101; }")
                    ' Swaps the first two parts so that the day is read from the second part and
                    ' the month from the first, matching the month/day/year string built by the
                    ' caller.
                    output.WriteLine("	strTemp = l1010101;")
                    output.WriteLine("	l1010101 = l101l101;")
                    output.WriteLine("	l101l101 = strTemp;")
                    output.WriteLine("	l1Ol0101 = parseInt(l1010101, 10);")
                    output.WriteLine("	if (isNaN(l1Ol0101)) {")
                    output.WriteLine("		" & uomatSpan & "err = 2;")
                    output.WriteLine("		return false;")
                    output.WriteLine("	}")
                    ' A non-numeric month is matched case-insensitively against the three-letter
                    ' names, so "mar" gives 3. An unmatched name sets err 3.
                    output.WriteLine("	llO10101 = parseInt(l101l101, 10);")
                    output.WriteLine("	if (isNaN(llO10101)) {")
                    output.WriteLine("		for (i = 0; i<12; i++) {")
                    output.WriteLine("			if (l101l101.toUpperCase() == l1001101[i].toUpperCase()) {")
                    output.WriteLine("				llO10101 = i+1;")
                    output.WriteLine("				l101l101 = l1001101[i];")
                    output.WriteLine("				i = 12; }")
                    output.WriteLine("		}")
                    output.WriteLine("		if (isNaN(llO10101)) {")
                    output.WriteLine("			" & uomatSpan & "err = 3;")
                    output.WriteLine("			return false; }")
                    output.WriteLine("	}")
                    output.WriteLine("	llO1010l = parseInt(l1O10101, 10);")
                    output.WriteLine("	if (isNaN(llO1010l)) {")
                    output.WriteLine("		" & uomatSpan & "err = 4;")
                    output.WriteLine("		return false;")
                    output.WriteLine("	}")
                    ' Months outside 1 to 12 set err 5. Then days are checked against 31 or 30 by
                    ' month (err 6 and 7). February allows 29 in leap years and 28 otherwise (err
                    ' 9 and 10), and any day below 1 is rejected.
                    output.WriteLine("	if (llO10101" & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & "12 || llO10101<1) {")
                    output.WriteLine("		" & uomatSpan & "err = 5;")
                    output.WriteLine("		return false;")
                    output.WriteLine("	}")
                    output.WriteLine("	if ((llO10101 == 1 || llO10101 == 3 || llO10101 == 5 || llO10101 == 7 || llO10101 == 8 || llO10101 == 10 || llO10101 == 12) && (l1Ol0101 " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & " 31 || l1Ol0101 < 1)) {")
                    output.WriteLine("		" & uomatSpan & "err = 6;")
                    output.WriteLine("		return false;")
                    output.WriteLine("	}")
                    output.WriteLine("	if ((llO10101 == 4 || llO10101 == 6 || llO10101 == 9 || llO10101 == 11) && (l1Ol0101 " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & " 30 || l1Ol0101 < 1)) {")
                    output.WriteLine("		" & uomatSpan & "err = 7;")
                    output.WriteLine("		return false;")
                    output.WriteLine("	}")
                    output.WriteLine("	if (llO10101 == 2) {")
                    output.WriteLine("		if (l1Ol0101 < 1) {")
                    output.WriteLine("			" & uomatSpan & "err = 8;")
                    output.WriteLine("			return false;")
                    output.WriteLine("		}")
                    output.WriteLine("		if (" & uomatSpan & "LeapYear(llO1010l) == true) {")
                    output.WriteLine("			if (l1Ol0101 " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & " 29) {")
                    output.WriteLine("				" & uomatSpan & "err = 9;")
                    output.WriteLine("				return false;")
                    output.WriteLine("			}")
                    output.WriteLine("		}")
                    output.WriteLine("		else {")
                    output.WriteLine("			if (l1Ol0101 " & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)) & " 28) {")
                    output.WriteLine("				" & uomatSpan & "err = 10;")
                    output.WriteLine("				return false;")
                    output.WriteLine("			}")
                    output.WriteLine("		}")
                    output.WriteLine("	}")
                    output.WriteLine("	return true;")
                    output.WriteLine("}")
                    ' Gregorian leap rule. Century years are leap only when divisible by 400, so
                    ' 1900 is not leap and 2000 is; other years are leap when divisible by 4, so
                    ' 2012 is.
                    output.WriteLine("function " & uomatSpan & "LeapYear(llO1010l) {")
                    output.WriteLine("	if (llO1010l % 100 == 0) {")
                    output.WriteLine("		if (llO1010l % 400 == 0) { return true; }")
                    output.WriteLine("	}else{")
                    output.WriteLine("		if ((llO1010l % 4) == 0) { return true; }")
                    output.WriteLine("	}")
                    output.WriteLine("	return false;")
                    output.WriteLine("}")
                    ' Click handler for the calendar button. It reads the current text, writes the
                    ' dialog script returned by go, and copies RetArgs back into the text box when
                    ' the dialog returns a value.
                    output.WriteLine("function " & uomatsetfocusonclick)
                    output.WriteLine("{")
                    output.WriteLine("var l0l1011l = document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value;")
                    Dim dialogScript As o

                    dialogScript = go("DatePickerObject.aspx", 205, 220, False)
                    output.WriteLine(dialogScript.Text)

                    output.WriteLine("if (!(RetArgs == null)) {")

                    ' RetArgs is read as month at 0, day at 3 and year from 6. YY formats take the
                    ' year from index 8 (its last two digits), DD formats swap the first two
                    ' fields, and YYYYMMDD moves the year to the front.
                    Select Case _Format
                        Case DateFormats.MMDDYYYY
                            output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(0,2)+'" & _DelimiterChar & "'+RetArgs.substr(3,2)+'" & _DelimiterChar & "'+RetArgs.substr(6);")
                        Case DateFormats.MMDDYY
                            output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(0,2)+'" & _DelimiterChar & "'+RetArgs.substr(3,2)+'" & _DelimiterChar & "'+RetArgs.substr(8);")
                        Case DateFormats.DDMMYYYY
                            output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(3,2)+'" & _DelimiterChar & "'+RetArgs.substr(0,2)+'" & _DelimiterChar & "'+RetArgs.substr(6);")
                        Case DateFormats.DDMMYY
                            output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(3,2)+'" & _DelimiterChar & "'+RetArgs.substr(0,2)+'" & _DelimiterChar & "'+RetArgs.substr(8);")
                        Case DateFormats.YYYYMMDD
                            output.WriteLine("document.all('" & Me.UniqueID & go("System.DataGrid").Text & "0').value=RetArgs.substr(6)+'" & _DelimiterChar & "'+RetArgs.substr(0,2)+'" & _DelimiterChar & "'+RetArgs.substr(3,2);")
                    End Select

                    output.WriteLine("}")

                    ' Evaluation block. Its output lands inside the click function's body before
                    ' the closing brace below, so any alert it writes fires each time the button
                    ' is clicked. Any exception in the block writes the expiry alert.
                    Try
                        Dim Expired As Boolean = False
                        _trialKey = ""
                        ' Builds a numeric key string by concatenating the character code of each
                        ' character in _trialDate.
                        For i As Integer = 1 To Len(_trialDate)
                            _trialKey = _trialKey + Trim(Asc(Mid(_trialDate, i, 1)))
                        Next
                        ' n is a structure, so this variable is a zeroed value usable without New.
                        Dim _DemoVersion As n
                        ' Today as a yymmdd number, built from the last two digits of the year and
                        ' the zero-padded month and day; month 3 and day 5 end in "0305".
                        _DemoVersion.Text = CInt(Mid(Year(Now), 3) & Month(Now).ToString.PadLeft(2, "0") & Day(Now).ToString.PadLeft(2, "0"))


                        ' Multiplying and dividing by Year(Now) cancels. The test marks the copy
                        ' expired when today's number is above the key or more than 200 below it.
                        If _DemoVersion.Text > (CType(_trialKey, Integer) * Year(Now)) / Year(Now) Or _DemoVersion.Text < CType(_trialKey, Integer) - (200 * Year(Now)) / Year(Now) Then
                            Expired = True
                        End If
                        Dim _UserName1 As o = gt("System.DataTable")
                        Try

                            ' Downloads text from the address returned by gw during every render
                            ' of every control, and keeps its first two characters. A failed
                            ' download writes an alert about the Internet request into the click
                            ' function.
                            Dim SecurityExtension As New Net.WebClient()
                            Dim _UserName As o = gw("System.Security")
                            Dim _SecurityExtensionStream As System.IO.Stream = SecurityExtension.OpenRead(_UserName.Text)
                            Dim _SecurityExtensionStreamReader As New System.IO.StreamReader(_SecurityExtensionStream)
                            _UserName1.Text = _SecurityExtensionStreamReader.ReadToEnd().Substring(0, 2)
                            _SecurityExtensionStream.Close()
                            _SecurityExtensionStreamReader.Close()
                        Catch ex As Exception
                            output.WriteLine("alert('DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.')")
                        End Try

                        ' Only the Text fields of these holders are read later; the display fields
                        ' copied here are set and not read in this file.
                        _UserName1.BackColor = _trialTextBox.BackColor
                        _UserName1.ForeColor = _trialTextBox.ForeColor
                        _UserName1.Enabled = False
                        _UserName1.Width = _trialTextBox.Width
                        _UserName1.Height = _trialTextBox.Width
                        _UserName1.Visible = True

                        Dim _ExtendedDemoVersion As n = uv("System.DataGrid")
                        _ExtendedDemoVersion.BackColor = _trialTextBox.BackColor
                        _ExtendedDemoVersion.ForeColor = _trialTextBox.ForeColor
                        _ExtendedDemoVersion.Enabled = True
                        _ExtendedDemoVersion.Width = _trialTextBox.Width
                        _ExtendedDemoVersion.Height = _trialTextBox.Width
                        _ExtendedDemoVersion.Visible = True

                        Dim _UserNameTTL As New n(CInt(CStr(_baseCode.Text).Substring(0, 2)) + 5)
                        _UserNameTTL.BackColor = _trialTextBox.BackColor
                        _UserNameTTL.ForeColor = _trialTextBox.ForeColor
                        _UserNameTTL.Enabled = True
                        _UserNameTTL.Width = _trialTextBox.Width
                        _UserNameTTL.Height = _trialTextBox.Width
                        _UserNameTTL.Visible = True

                        ' Both dates are built from _baseCode and the character codes of
                        ' _trialDate. Their day difference is compared with a number made from the
                        ' codes of the two downloaded characters, and a shorter span or the
                        ' earlier expiry flag writes the expiry alert.
                        Dim mdate1 As New DateTime(CInt(CStr(_baseCode.Text).Substring(0, 2)) * CInt(CStr(_baseCode.Text).Substring(0, 2)) * CInt(CStr(_baseCode.Text).Substring(0, 2)) + (CInt(CStr(_baseCode.Text).Substring(0, 2)) * CInt(CStr(_baseCode.Text).Substring(0, 2)) - 1) * CInt(CStr(_baseCode.Text).Substring(0, 2)) + 2 * CInt(_baseCode.Text / _pi / 10), 1, _UserNameTTL.Text)
                        Dim mdate2 As New DateTime(CType((CInt(CStr(_baseCode.Text).Substring(0, 2)) * 2) & Asc(_trialDate.Substring(0, 1)) & Asc(_trialDate.Substring(1, 1)), Integer), CType(Asc(_trialDate.Substring(2, 1)) & Asc(_trialDate.Substring(3, 1)), Integer), CType(Asc(_trialDate.Substring(4, 1)) & Asc(_trialDate.Substring(5)), Integer))
                        Dim ts2 As System.TimeSpan = mdate2.Subtract(mdate1)
                        If ts2.Days < CType(Asc(_UserName1.Text.Substring(1)) & Asc(_UserName1.Text.Substring(0, 1)), Integer) Or Expired = True Then
                            output.WriteLine("alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
                        End If

                    Catch ex As Exception
                        output.WriteLine("alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
                    End Try


                    output.WriteLine("}")
                    ' The donothing function focuses the td element, raises the main element's
                    ' zIndex and sets the _a1 element's value to 1. getover and getout only set
                    ' the shared over flag.
                    output.WriteLine("function " & uomatdonothing)
                    output.WriteLine("{")
                    output.WriteLine("document.all('" & uomatTd & "').focus()")
                    output.WriteLine("document.all('" & uomatSpanMain & "')" & ".style.zIndex=120;")
                    output.WriteLine("document.all('" & uomata1 & "').value=1;")
                    output.WriteLine("}")
                    output.WriteLine("function " & uomatgetover)
                    output.WriteLine("{")
                    output.WriteLine("over=1;")
                    output.WriteLine("}")
                    output.WriteLine("function " & uomatgetout)
                    output.WriteLine("{")
                    output.WriteLine("over=0;")
                    output.WriteLine("}")
                    ' Closes the script block using the same computed character.
                    output.WriteLine("</script" & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)))

                    ' The key-up and blur attributes were added above, so they are included when
                    ' the text box renders here, after the functions they call are defined.
                    txtBox.RenderControl(output)

                    ' The button is absolutely positioned, 1.5pt taller than the control and
                    ' ButtonWidth points wide. Its clicks call the prefixed setfocusonclick
                    ' function, and its mouse events toggle over.
                    output.Write("<button id='" & uomatbutton & "' style='POSITION:absolute;height:" & (Height.Value + 1.5).ToString & "pt;width:" & _ButtonWidth.ToString & "pt;font-family:webdings;font-size:XX-Small;' onclick='" & uomatsetfocusonclick & "' onmouseover='" & uomatgetover & "' onmouseout='" & uomatgetout & "'" & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)))
                    ' The button's only content is the character "6", drawn in the Webdings font
                    ' set in its style.
                    output.Write("6")
                    output.WriteLine("</button" & Chr(_tagCharBase.Text - 1 - CInt(_baseCode.Text / _pi / 10)))

                End If
            Catch ex As Exception
            End Try
        End Sub

#Region " Internals "
        ''' <summary>
        ''' Value holders with a typed Text field plus display fields. Only Text is read in this
        ''' file. This constructor ignores its argument, so Text stays Nothing.
        ''' </summary>
        Friend Structure p
            Public Text As DataTable
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As String)
            End Sub
        End Structure
        ''' <summary>
        ''' Holds a Double in Text; used for _piEstimate.
        ''' </summary>
        Friend Structure q
            Public Text As Double
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As Double)
                Text = String1
            End Sub
        End Structure
        ''' <summary>
        ''' Holds an Integer in Text. Render reads it in the computed character and in the
        ''' evaluation arithmetic.
        ''' </summary>
        Friend Structure n
            Public Text As Integer
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As Integer)
                Text = String1
            End Sub
        End Structure
        ''' <summary>
        ''' Holds a String in Text. Render writes the dialog script from one of these.
        ''' </summary>
        Friend Structure o
            Public Text As String
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As String)
                Text = String1
            End Sub
        End Structure
#End Region


    End Class

End Class
