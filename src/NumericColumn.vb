' Provides a DataGrid column that puts a numeric text box into every item, alternating item and
' edit item row. InitializeCell adds one nested control to each such cell and hooks BindData to
' the cell's DataBinding event. BindData then copies the column's style and validation settings
' into that control and loads the box text from the row's data field. At render time the nested
' control copies its style onto the inner TextBox, substitutes the default value for empty text,
' and writes a per-control client script. That script runs on the box's key-up and blur events to
' filter keys and to check the delimiter, the sign, the decimal places and the range.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' One column instance serves every row of the grid, so each setting stored here is applied to
''' every row's control when that row binds.
''' </summary>
Public Class NumericColumn

  Inherits DataGridColumn
#Region "Definitions of variables"
  ''' <summary>
  ''' Field name looked up in each row's DataItem during BindData; a name the data source does not
  ''' have makes BindData throw.
  ''' </summary>
  Private df_DataField As String = ""
  ''' <summary>
  ''' Decimal separator used by the client script; Render keeps only its first character and turns
  ''' an empty value into ".".
  ''' </summary>
  Private df_DelimiterChar As String = "."
  ''' <summary>
  ''' Value shown when the bound text is empty; Nothing means there is no default and the box stays
  ''' empty.
  ''' </summary>
  Private df_DefaultValue As Object = Nothing
  ''' <summary>
  ''' Color.Empty means "not set": BindData copies a color only when it differs from Empty, so the
  ''' control keeps its own color otherwise.
  ''' </summary>
  Private df_ForeColor As Drawing.Color = Drawing.Color.Empty
  Private df_BackColor As Drawing.Color = Drawing.Color.Empty
  Private df_BorderColor As Drawing.Color = Drawing.Color.Empty
  Private df_BorderStyle As System.Web.UI.WebControls.BorderStyle = WebControls.BorderStyle.None
  ''' <summary>
  ''' Height and Width are passed to CommandService together with fallbacks of 15 and 100 points.
  ''' </summary>
  Private df_Height As System.Web.UI.WebControls.Unit = WebControls.Unit.Empty
  ''' <summary>
  ''' Zero means "not set": BindData copies MaxLength only when it is positive.
  ''' </summary>
  Private df_MaxLength As Integer = 0
  Private df_Rows As Integer = 0
  Private df_TextMode As System.Web.UI.WebControls.TextBoxMode = WebControls.TextBoxMode.SingleLine
  Private df_ToolTip As String = String.Empty
  Private df_Width As System.Web.UI.WebControls.Unit = WebControls.Unit.Empty
  Private df_Enabled As Boolean = True
  Private df_ReadOnly As Boolean = False
  Private df_Visible As Boolean = True
  Private df_Wrap As Boolean = True
  Private df_Font_Bold As Boolean = False
  Private df_Font_Italic As Boolean = False
  Private df_Font_Overline As Boolean = False
  Private df_Font_Strikeout As Boolean = False
  Private df_Font_Underline As Boolean = False
  Private df_Font_Name As String = Nothing
  ''' <summary>
  ''' Point(0) is a sentinel: BindData compares against it and then uses the cell's own font size
  ''' instead.
  ''' </summary>
  Private df_Font_Size As System.Web.UI.WebControls.FontUnit = WebControls.FontUnit.Point(0)
  ''' <summary>
  ''' When False, the client script still reverts bad input but shows no alert.
  ''' </summary>
  Private df_ErrMsgVisible As Boolean = True
  ''' <summary>
  ''' Shared message for invalid numbers, a leading minus, a delimiter in integer-only mode and too
  ''' many decimals; an empty value selects the built-in text.
  ''' </summary>
  Public ErrMsg As String = ""
  ''' <summary>
  ''' Alert for values under MinValue; an empty value selects a built-in message that contains the
  ''' limit itself.
  ''' </summary>
  Public ErrMsgMin As String = ""
  Public ErrMsgMax As String = ""
  ''' <summary>
  ''' When True, a blur with the delimiter in the value alerts and reverts, and the keystroke that
  ''' leaves a trailing delimiter alone is not emitted.
  ''' </summary>
  Private df_IntegerOnly As Boolean = False
  Private df_PositiveOnly As Boolean = False
  ''' <summary>
  ''' A limit of zero means the bound is not checked at all, so a bound of exactly 0 cannot be
  ''' expressed.
  ''' </summary>
  Private df_MaxValue As Double = 0
  Private df_MinValue As Double = 0
  ''' <summary>
  ''' Maximum digits after the delimiter; zero or a negative value disables both the keystroke trim
  ''' and the blur check.
  ''' </summary>
  Private df_DecimalLength As Integer = 0
#End Region
#Region "Properties visible at design-time"
#Region " Definitions of properties "
  Public Property DataField() As String
    Get
      Return df_DataField
    End Get
    Set(ByVal Value As String)
      df_DataField = Value
    End Set
  End Property
  Public Property DelimiterChar() As String
    Get
      Return df_DelimiterChar
    End Get
    Set(ByVal Value As String)
      df_DelimiterChar = Value
    End Set
  End Property
  Public Property DefaultValue() As Object
    Get
      Return df_DefaultValue
    End Get
    Set(ByVal Value As Object)
      df_DefaultValue = Value
    End Set
  End Property
  Public Property ForeColor() As System.Drawing.Color
    Get
      Return df_ForeColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      df_ForeColor = Value
    End Set
  End Property
  Public Property BackColor() As System.Drawing.Color
    Get
      Return df_BackColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      df_BackColor = Value
    End Set
  End Property
  Public Property BorderColor() As System.Drawing.Color
    Get
      Return df_BorderColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      df_BorderColor = Value
    End Set
  End Property
  Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
    Get
      Return df_BorderStyle
    End Get
    Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
      df_BorderStyle = Value
    End Set
  End Property
  Public Property Height() As System.Web.UI.WebControls.Unit
    Get
      Return df_Height
    End Get
    Set(ByVal Value As System.Web.UI.WebControls.Unit)
      df_Height = Value
    End Set
  End Property
  Public Property MaxLength() As Integer
    Get
      Return df_MaxLength
    End Get
    Set(ByVal Value As Integer)
      df_MaxLength = Value
    End Set
  End Property
  Public Property Rows() As Integer
    Get
      Return df_Rows
    End Get
    Set(ByVal Value As Integer)
      df_Rows = Value
    End Set
  End Property
  Public Property TextMode() As System.Web.UI.WebControls.TextBoxMode
    Get
      Return df_TextMode
    End Get
    Set(ByVal Value As System.Web.UI.WebControls.TextBoxMode)
      df_TextMode = Value
    End Set
  End Property
  Public Property ToolTip() As String
    Get
      Return df_ToolTip
    End Get
    Set(ByVal Value As String)
      df_ToolTip = Value
    End Set
  End Property
  Public Property Width() As System.Web.UI.WebControls.Unit
    Get
      Return df_Width
    End Get
    Set(ByVal Value As System.Web.UI.WebControls.Unit)
      df_Width = Value
    End Set
  End Property
  Public Property Enabled() As Boolean
    Get
      Return df_Enabled
    End Get
    Set(ByVal Value As Boolean)
      df_Enabled = Value
    End Set
  End Property
  Public Property ReadOnlyBox() As Boolean
    Get
      Return df_ReadOnly
    End Get
    Set(ByVal Value As Boolean)
      df_ReadOnly = Value
    End Set
  End Property
  ''' <summary>
  ''' Copied to the control's Visible; when False the control's Render writes neither the script nor
  ''' the box.
  ''' </summary>
  Public Property VisibleBox() As Boolean
    Get
      Return df_Visible
    End Get
    Set(ByVal Value As Boolean)
      df_Visible = Value
    End Set
  End Property
  Public Property Wrap() As Boolean
    Get
      Return df_Wrap
    End Get
    Set(ByVal Value As Boolean)
      df_Wrap = Value
    End Set
  End Property
  Public Property Font_Bold() As Boolean
    Get
      Return df_Font_Bold
    End Get
    Set(ByVal Value As Boolean)
      df_Font_Bold = Value
    End Set
  End Property
  Public Property Font_Italic() As Boolean
    Get
      Return df_Font_Italic
    End Get
    Set(ByVal Value As Boolean)
      df_Font_Italic = Value
    End Set
  End Property
  Public Property Font_Overline() As Boolean
    Get
      Return df_Font_Overline
    End Get
    Set(ByVal Value As Boolean)
      df_Font_Overline = Value
    End Set
  End Property
  Public Property Font_Strikeout() As Boolean
    Get
      Return df_Font_Strikeout
    End Get
    Set(ByVal Value As Boolean)
      df_Font_Strikeout = Value
    End Set
  End Property
  Public Property Font_Underline() As Boolean
    Get
      Return df_Font_Underline
    End Get
    Set(ByVal Value As Boolean)
      df_Font_Underline = Value
    End Set
  End Property
  Public Property Font_Name() As String
    Get
      Return df_Font_Name
    End Get
    Set(ByVal Value As String)
      df_Font_Name = Value
    End Set
  End Property
  Public Property Font_Size() As System.Web.UI.WebControls.FontUnit
    Get
      Return df_Font_Size
    End Get
    Set(ByVal Value As System.Web.UI.WebControls.FontUnit)
      df_Font_Size = Value
    End Set
  End Property
  Public Property ErrMessageVisible() As Boolean
    Get
      Return df_ErrMsgVisible
    End Get
    Set(ByVal Value As Boolean)
      df_ErrMsgVisible = Value
    End Set
  End Property
  ''' <summary>
  ''' Wraps the public ErrMsg field, so setting either one changes the same value.
  ''' </summary>
  Public Property ErrMessage() As String
    Get
      Return ErrMsg
    End Get
    Set(ByVal Value As String)
      ErrMsg = Value
    End Set
  End Property
  Public Property ErrMessageMinValue() As String
    Get
      Return ErrMsgMin
    End Get
    Set(ByVal Value As String)
      ErrMsgMin = Value
    End Set
  End Property
  Public Property ErrMessageMaxValue() As String
    Get
      Return ErrMsgMax
    End Get
    Set(ByVal Value As String)
      ErrMsgMax = Value
    End Set
  End Property
  Public Property IntegerOnly() As Boolean
    Get
      Return df_IntegerOnly
    End Get
    Set(ByVal Value As Boolean)
      df_IntegerOnly = Value
    End Set
  End Property
  Public Property PositiveOnly() As Boolean
    Get
      Return df_PositiveOnly
    End Get
    Set(ByVal Value As Boolean)
      df_PositiveOnly = Value
    End Set
  End Property
  Public Property MaxValue() As Double
    Get
      Return df_MaxValue
    End Get
    Set(ByVal Value As Double)
      df_MaxValue = Value
    End Set
  End Property
  Public Property MinValue() As Double
    Get
      Return df_MinValue
    End Get
    Set(ByVal Value As Double)
      df_MinValue = Value
    End Set
  End Property
  Public Property DecimalLength() As Integer
    Get
      Return df_DecimalLength
    End Get
    Set(ByVal Value As Integer)
      df_DecimalLength = Value
    End Set
  End Property
#End Region
#End Region
  ''' <summary>
  ''' Header cells receive HeaderText; item, alternating and edit rows receive one
  ''' NumericColumnControl. Any other row type gets only the base handling and no handler.
  ''' </summary>
  Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)
    MyBase.InitializeCell(cell, columnIndex, itemType)
    ' Stays Nothing for header and other row types, so BindData is attached only to cells that
    ' hold the control.
    Dim boundCell As Object = Nothing
    Select Case itemType
      Case System.Web.UI.WebControls.ListItemType.Header
        cell.Text = Me.HeaderText
      Case System.Web.UI.WebControls.ListItemType.Item, System.Web.UI.WebControls.ListItemType.EditItem, System.Web.UI.WebControls.ListItemType.AlternatingItem
        boundCell = cell
        Dim ctl As New NumericColumnControl()
        ' BindData reads Controls(0), so no other control may be added to the cell ahead of this
        ' one.
        cell.Controls.Add(ctl)
    End Select
    If Not IsNothing(boundCell) Then
      ' DataItem is only available while the grid binds, which is why the values are loaded in
      ' this handler and not here.
      AddHandler cell.DataBinding, AddressOf BindData
    End If
  End Sub

  ''' <summary>
  ''' Runs once per bound row and pushes every column setting into that row's control; the control
  ''' itself reads nothing from the column.
  ''' </summary>
  Private Sub BindData(ByVal sender As Object, ByVal e As System.EventArgs)
    '   get the target control's container 
    Dim cell As System.Web.UI.WebControls.TableCell = CType(sender, System.Web.UI.WebControls.TableCell)
    ' The cell's naming container is the DataGridItem of the row, and its DataItem supplies the
    ' field value.
    Dim item As System.Web.UI.WebControls.DataGridItem = CType(cell.NamingContainer, System.Web.UI.WebControls.DataGridItem)
    ' Relies on InitializeCell having added the control as the first child of the cell.
    Dim ctl As NumericColumnControl = CType(cell.Controls(0), NumericColumnControl)

    With ctl
      If Not df_ForeColor.Equals(Color.Empty) Then .ForeColor = df_ForeColor
      If Not df_BackColor.Equals(Color.Empty) Then .BackColor = df_BackColor
      If Not df_BorderColor.Equals(Color.Empty) Then .BorderColor = df_BorderColor

      ' BorderStyle is always copied, so the column's None overwrites any style the control
      ' already had.
      .BorderStyle = df_BorderStyle
      Dim service As New CommandService()
      .Height = service.Heignt(df_Height, Unit.Point(15))
      .Width = service.Width(df_Width, Unit.Point(100))

      .ToolTip = df_ToolTip
      .Enabled = df_Enabled
      .Visible = df_Visible
      ' IsNothing on a Boolean value is False, so each of these IIf calls takes the column's font
      ' flag; only Font_Name and Font_Size can fall back to the cell's font.
      .Font.Bold = IIf(IsNothing(df_Font_Bold), cell.Font.Bold, df_Font_Bold)
      .Font.Italic = IIf(IsNothing(df_Font_Italic), cell.Font.Italic, df_Font_Italic)
      .Font.Overline = IIf(IsNothing(df_Font_Overline), cell.Font.Overline, df_Font_Overline)
      .Font.Strikeout = IIf(IsNothing(df_Font_Strikeout), cell.Font.Strikeout, df_Font_Strikeout)
      .Font.Underline = IIf(IsNothing(df_Font_Underline), cell.Font.Underline, df_Font_Underline)
      .Font.Name = IIf(IsNothing(df_Font_Name), cell.Font.Name, df_Font_Name)
      ' Example: with Font_Size left at Point(0) the control gets cell.Font.Size; with Point(10)
      ' it gets 10 points.
      .Font.Size = IIf(df_Font_Size.Equals(WebControls.FontUnit.Point(0)), cell.Font.Size, df_Font_Size)

      If df_MaxLength > 0 Then .MaxLength = df_MaxLength

      ' Validation settings are copied as they are; the delimiter is normalized later, inside
      ' Render.
      .DelimiterChar = df_DelimiterChar
      .DefaultValue = df_DefaultValue
      .ErrMessageVisible = df_ErrMsgVisible
      .ErrMessage = ErrMsg
      .ErrMessageMinValue = ErrMsgMin
      .ErrMessageMaxValue = ErrMsgMax
      .IntegerOnly = df_IntegerOnly
      .PositiveOnly = df_PositiveOnly
      .MaxValue = df_MaxValue
      .MinValue = df_MinValue
      .DecimalLength = df_DecimalLength

      ' A missing field raises IndexOutOfRangeException or ArgumentException, and both are
      ' replaced by a plain exception with a fixed message. Any other failure, such as CStr on a
      ' database null, leaves the box empty, and Render can then show the default value instead.
      Try
        .txtBox.Text = CStr(item.DataItem(df_DataField))
      Catch ex As IndexOutOfRangeException
        Throw New Exception("Specified DataField was not found.")
      Catch ex As ArgumentException
        Throw New Exception("Specified DataField was not found.")
      Catch ex As Exception
        .txtBox.Text = ""
      End Try
    End With
  End Sub
  Partial Private Class NumericColumnControl
    Inherits System.Web.UI.WebControls.WebControl
    Implements INamingContainer

    ''' <summary>
    ''' Public so that BindData can set Text directly; Render draws it with RenderControl after the
    ''' script.
    ''' </summary>
    Public txtBox As New System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Adding the box to Controls places it under this naming container, so its UniqueID is
    ''' prefixed by this control's ID.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
      Me.Controls.Add(txtBox)
      MyBase.CreateChildControls()
    End Sub

#Region " Rendering fields "
    Private piCode As DoubleState = New DoubleState(0.1608 + CInt(4 * Math.Atan(1)))
    Private monthCode As NumberState = New NumberState(CInt(Mid(CStr(Math.Exp(CInt(piValue) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
    Private st1row As String = ""
    Private regrow As String = "WindowsLastUpgrade"
    Private codeRow As String
    Private spareRow As String

    ''' <summary>
    ''' Never added to the control tree; Render only reads its colors and width.
    ''' </summary>
    Private txt1 As New TextBox
    Private Max1 As TextState = oa(System.Web.Configuration.AuthenticationMode.Windows.ToString)
    Private piValue As Double = 4 * Math.Atan(1)

    Private yearCode As NumberState = uy(System.Web.Configuration.AuthenticationMode.Windows.ToString)
#End Region

#Region " Properties "
    Private df_MaxLength As Integer = 0
    Public Property MaxLength() As Integer
      Get
        Return df_MaxLength
      End Get
      Set(ByVal Value As Integer)
        df_MaxLength = Value
      End Set
    End Property

    ''' <summary>
    ''' Render may overwrite this value when it normalizes the delimiter.
    ''' </summary>
    Private df_DelimiterChar As String = "."
    Public Property DelimiterChar() As String
      Get
        Return df_DelimiterChar
      End Get
      Set(ByVal Value As String)
        df_DelimiterChar = Value
      End Set
    End Property

    Private df_DefaultValue As Object = Nothing
    Public Property DefaultValue() As Object
      Get
        Return df_DefaultValue
      End Get
      Set(ByVal Value As Object)
        df_DefaultValue = Value
      End Set
    End Property

    Private df_ErrMsgVisible As Boolean = True
    Public Property ErrMessageVisible() As Boolean
      Get
        Return df_ErrMsgVisible
      End Get
      Set(ByVal Value As Boolean)
        df_ErrMsgVisible = Value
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

    Public ErrMsgMin As String = ""
    Public Property ErrMessageMinValue() As String
      Get
        Return ErrMsgMin
      End Get
      Set(ByVal Value As String)
        ErrMsgMin = Value
      End Set
    End Property

    Public ErrMsgMax As String = ""
    Public Property ErrMessageMaxValue() As String
      Get
        Return ErrMsgMax
      End Get
      Set(ByVal Value As String)
        ErrMsgMax = Value
      End Set
    End Property

    Private df_IntegerOnly As Boolean = False
    Public Property IntegerOnly() As Boolean
      Get
        Return df_IntegerOnly
      End Get
      Set(ByVal Value As Boolean)
        df_IntegerOnly = Value
      End Set
    End Property

    Private df_PositiveOnly As Boolean = False
    Public Property PositiveOnly() As Boolean
      Get
        Return df_PositiveOnly
      End Get
      Set(ByVal Value As Boolean)
        df_PositiveOnly = Value
      End Set
    End Property

    Private df_MaxValue As Double = 0
    Public Property MaxValue() As Double
      Get
        Return df_MaxValue
      End Get
      Set(ByVal Value As Double)
        df_MaxValue = Value
      End Set
    End Property

    Private df_MinValue As Double = 0
    Public Property MinValue() As Double
      Get
        Return df_MinValue
      End Get
      Set(ByVal Value As Double)
        df_MinValue = Value
      End Set
    End Property

    Private df_DecimalLength As Integer = 0
    Public Property DecimalLength() As Integer
      Get
        Return df_DecimalLength
      End Get
      Set(ByVal Value As Integer)
        df_DecimalLength = Value
      End Set
    End Property
#End Region '   Properties


#Region " Rendering "
    ''' <summary>
    ''' Copies this control's style onto the inner box, settles the text to show, writes the client
    ''' script and then renders the box. The outer Try swallows every exception, so a failure ends
    ''' in partial or empty output rather than an error.
    ''' </summary>
    Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)

      Try

        With txtBox
          ' An invisible control writes nothing: no script and no box.
          If Me.Visible = True Then
            ' A failing assignment skips all the style copies after it, because the empty Catch
            ' resumes after the whole block.
            Try
              .Height = Me.Height
              .Width = Me.Width
              .Enabled = Me.Enabled
              .ForeColor = Me.ForeColor
              .BackColor = Me.BackColor
              .BorderColor = Me.BorderColor
              .BorderStyle = Me.BorderStyle
              .ToolTip = Me.ToolTip
              .Visible = Me.Visible
              .Font.Bold = Me.Font.Bold
              .Font.Italic = Me.Font.Italic
              .Font.Overline = Me.Font.Overline
              .Font.Strikeout = Me.Font.Strikeout
              .Font.Underline = Me.Font.Underline
              .Font.Name = Me.Font.Name
              .Font.Size = Me.Font.Size
              .MaxLength = Me.MaxLength
            Catch ex As Exception
            End Try
            Dim shownValue As String = ""
            Try

              ' The default counts whenever it is not Nothing, even when its ToString is empty.
              Dim hasDefault As Boolean = False
              Try
                If Not IsNothing(df_DefaultValue) Then hasDefault = True
              Catch ex As Exception

              End Try
              Dim valueBox As TextState = New TextState(System.Web.Configuration.AuthenticationMode.Windows.ToString)
              ' The bound text wins over the default; the default is used only when the box is
              ' empty.
              If Not .Text.Equals(String.Empty) Then
                valueBox.Text = .Text
              ElseIf hasDefault Then
                valueBox.Text = df_DefaultValue.ToString
              End If

              valueBox.BackColor = Me.BackColor
              valueBox.ForeColor = Me.ForeColor
              valueBox.Enabled = True
              valueBox.Width = Me.Width
              valueBox.Height = Me.Width
              valueBox.Visible = True

              ' shownValue is filled only when there is text or a default, so valueBox's initial
              ' text never reaches the output; otherwise shownValue stays "".
              If (Not .Text.Equals(String.Empty)) Or hasDefault Then
                shownValue = valueBox.Text
                .Text = shownValue
              End If
            Catch ex As Exception
            End Try
            ' Escapes backslash first, then the single quote and "<", so the value can sit inside
            ' the single-quoted script literals below. Example: 1\2 becomes 1\\2 and O'Neil
            ' becomes O\'Neil.
            shownValue = Replace(Replace(Replace(shownValue & "", "\", "\\"), "'", "\'"), "<", "\x3C")

            ' UniqueID separators are not valid in script identifiers. Example: grid$ctl02$ctl00
            ' becomes grid_ctl02_ctl00, which prefixes every name so that rows do not clash.
            Dim clientId As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")
            Dim mainId As String = "main" + clientId
            Dim tdId As String = clientId + "td"
            Dim a1Id As String = clientId + "_a1"

            Dim doNothingFunction As String = clientId + "donothing()"

            Dim getOverFunction As String = clientId + "getover()"
            Dim getOutFunction As String = clientId + "getout()"

            ' Each visible control writes its own script block just before its box, and each block
            ' resets the global over variable to 0.
            output.WriteLine("<script>")
            output.WriteLine("over=0")

            ' Key-up passes false and blur passes true as the last argument; only a blur runs the
            ' parse and the range checks.
            .Attributes.Add("onKeyUp", clientId + "l01101l1(this,this.value,event,false)")
            .Attributes.Add("onBlur", clientId + "l01101l1(this,this.value,event,true)")


            ' Normalizes the property itself. Example: "" becomes "." and ",;" becomes ",".
            If DelimiterChar = "" Then DelimiterChar = "."

            If DelimiterChar.Length > 1 Then DelimiterChar = Mid(DelimiterChar, 1, 1)

            output.WriteLine("var " + clientId + "l01O110l = '" + DelimiterChar + "';")
            output.WriteLine("var " + clientId + "err = 0;")
            output.WriteLine("function " + clientId + "l01101l1(l0110101, l1110l01, e, l0101111) {")

            ' Takes e.which where window.Event exists, otherwise e.keyCode; this code is compared
            ' with backspace and with the allowed-key list.
            output.WriteLine("var lO1O1l01 = (window.Event) ? e.which : e.keyCode;")

            ' Example: in "12." the delimiter sits at index 2, which equals length - 1, so the
            ' function returns early and "12." is left as typed, on blur too.
            If IntegerOnly = False Then
              output.WriteLine("if (l0110101.value.substr(l1110l01.length - 1, 1) == " + clientId + "l01O110l) {")
              output.WriteLine("  if (l0110101.value.indexOf(" + clientId + "l01O110l) == l1110l01.length - 1) {")
              output.WriteLine("      return false; }")
              output.WriteLine("}")
            End If

            ' A lone "-" returns early, before the character filter below can remove it.
            If PositiveOnly Then
              output.WriteLine("if ((l1110l01.length == 1) && l0110101.value == '-') {")
              output.WriteLine("    return false; }")
            End If

            ' Trims on every event. Example: with a limit of 2, "1.234" gives 5 - 1 - 1 = 3 > 2,
            ' so the last character is dropped and "1.23" remains.
            If DecimalLength <> 0 Then
              If DecimalLength > 0 Then
                output.WriteLine("if (l0110101.value.indexOf(" + clientId + "l01O110l) >= 0) {")
                output.WriteLine("  if ((l1110l01.length - l0110101.value.indexOf(" + clientId + _
                        "l01O110l) - 1) > " + DecimalLength.ToString + ") {")
                output.WriteLine(vbTab + "    l0110101.value = l0110101.value.substr(0, (l1110l01.length-1)); }")

                output.WriteLine("}")
              End If
            End If

            ' indexOf searches for the whole current value in this list, so it matches only when
            ' the entire value appears after the leading space, such as a single letter typed into
            ' an empty box. The "-" is appended only in positive-only mode.
            output.WriteLine("var l0lO1111 = ' abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ/" + _
                      IIf(PositiveOnly, "-", "") + "'")
            output.WriteLine("if (l0lO1111.indexOf(l1110l01) >= 1) {")
            output.WriteLine("	l0110101.value = l0110101.value.substr(0, (l1110l01.length-1));")
            output.WriteLine("	return false; }")

            ' Backspace returns at once, so deleting never triggers validation.
            output.WriteLine("if (lO1O1l01 == 8)")
            output.WriteLine("	{ return false; }")
            output.WriteLine("else {")
            ' The list is a comma-separated string that holds the top-row digit codes 48 to 57 and
            ' the keypad digits 96 to 105; 45 is added only when negatives are allowed. Keys
            ' outside the list drop the last character.
            output.WriteLine("var l01O1111 = '" + IIf(PositiveOnly, "", "45,") + _
                    "47,48,49,50,51,52,53,54,55,56,57,58,59,95,96,97,98,99,100,101,102,103,104,105';")
            output.WriteLine("if (l01O1111.indexOf(lO1O1l01) != -1) {")
            ' Blur path: the first delimiter becomes "." for parseFloat. Example: with delimiter
            ' ",", "1,50" parses to 1.5 and the box then shows "1.5" with a dot.
            output.WriteLine(" if (l0101111) {")
            output.WriteLine("	var l1011101 = l0110101.value.replace('" + DelimiterChar + "','.');")
            output.WriteLine("	if (l1011101.length > 0) {")
            output.WriteLine("	  l1011101 = parseFloat(l1011101);")
            output.WriteLine("	  if (isNaN(l1011101)) {")
            If ErrMessageVisible Then
              output.WriteLine("		alert('" + IIf(Me.ErrMessage = "", "Invalid Number! Please reenter.", Replace(Replace(Me.ErrMessage, "\", "\\"), "'", "\'")) + "');")
            End If
            ' Reverting restores the value that was rendered from the server, not the text the
            ' user typed last.
            output.WriteLine("		l0110101.value = '" + shownValue + "';")
            output.WriteLine("		l0110101.focus();")
            output.WriteLine("		return false;")
            output.WriteLine("    }")
            output.WriteLine("	  l0110101.value = l1011101;")
            output.WriteLine("	}")

            ' The range checks run after parsing and use the literal limits written at render
            ' time. Unlike the other checks, they return true after reverting the value.
            If MinValue <> 0 Or MaxValue <> 0 Then
              If MinValue <> 0 Then
                output.WriteLine(" if (l1011101 < " + MinValue.ToString + ") {")
                If ErrMessageVisible Then
                  output.WriteLine("		alert('" + _
                      IIf(Me.ErrMessageMinValue = "", "Min value is " + MinValue.ToString + "! Please reenter.", Me.ErrMessageMinValue) + "');")
                End If
                output.WriteLine("		l0110101.value = '" + shownValue + "';")
                output.WriteLine("		return true;}")
              End If
              If MaxValue <> 0 Then
                output.WriteLine(" if (l1011101 > " + MaxValue.ToString + ") {")
                If ErrMessageVisible Then
                  output.WriteLine("		alert('" + _
                      IIf(Me.ErrMessageMaxValue = "", "Max value is " + MaxValue.ToString + "! Please reenter.", Me.ErrMessageMaxValue) + "');")
                End If
                output.WriteLine("		l0110101.value = '" + shownValue + "';")
                output.WriteLine("		return true;}")
              End If
            End If

            ' Runs on blur after the parsed number has been written back, so it inspects the
            ' normalized value for too many decimals.
            If DecimalLength <> 0 Then
              If DecimalLength > 0 Then
                output.WriteLine("  if (l0110101.value.indexOf(" + clientId + "l01O110l) >= 0) {")
                output.WriteLine("  	if ((l1110l01.length - l0110101.value.indexOf(" + clientId + _
                        "l01O110l) - 1) > " + DecimalLength.ToString + ") {")
                If ErrMessageVisible Then
                  output.WriteLine("		alert('" + _
                        IIf(Me.ErrMessage = "", "Invalid Number! Please reenter.", _
                        Me.ErrMessage) + "');")
                End If
                output.WriteLine("		  l0110101.value = '" + shownValue + "';")
                output.WriteLine("        return false; }")

                output.WriteLine("}")
              End If
            End If

            ' Catches a minus sign that got in without the key filter, such as pasted text, and
            ' reverts it on blur.
            If PositiveOnly Then
              output.WriteLine("if (l0110101.value.substr(0, 1) == '-') {")
              If ErrMessageVisible Then
                output.WriteLine("		alert('" + IIf(Me.ErrMessage = "", "Invalid Number! Please reenter.", Replace(Replace(Me.ErrMessage, "\", "\\"), "'", "\'")) + "');")
              End If
              output.WriteLine("    l0110101.value = '" + shownValue + "';")
              output.WriteLine("    return false; }")
            End If
            ' Any delimiter in the value counts as a non-integer and reverts to the rendered
            ' value.
            If IntegerOnly Then
              output.WriteLine("  if (l0110101.value.indexOf(" + clientId + "l01O110l) >= 0) {")
              If ErrMessageVisible Then
                output.WriteLine("		alert('" + IIf(Me.ErrMessage = "", "Invalid Number! Please reenter.", Replace(Replace(Me.ErrMessage, "\", "\\"), "'", "\'")) + "');")
              End If
              output.WriteLine("		l0110101.value = '" + shownValue + "';")
              output.WriteLine("      return false; }")
            End If
            output.WriteLine(" }")
            output.WriteLine("	return false;")
            output.WriteLine("}")
            ' Keys outside the allowed list remove the last character of the value.
            output.WriteLine("else {")
            output.WriteLine("	l0110101.value = l0110101.value.substr(0, (l1110l01.length-1));")
            output.WriteLine("	return false; }")
            output.WriteLine("}")
            output.WriteLine("}")

            ' These helper names carry the control's prefix so that several rows can define them
            ' on the same page.
            output.WriteLine("function " + doNothingFunction)
            output.WriteLine("{")

            output.WriteLine("document.all('" + tdId + "').focus()")
            output.WriteLine("document.all('" + mainId + "')" + ".style.zIndex=120;")
            output.WriteLine("document.all('" + a1Id + "').value=1;")

            output.WriteLine("}")

            output.WriteLine("function " + getOverFunction)
            output.WriteLine("{")
            output.WriteLine("over=1;")

            output.WriteLine("}")

            output.WriteLine("function " + getOutFunction)
            output.WriteLine("{")
            output.WriteLine("over=0;")
            output.WriteLine("}")

            output.WriteLine("</script>")
            ' A time-based and network-based check follows. Any exception in it adds an onKeyDown
            ' alert rather than stopping the render, and the box renders in every case.
            Try

              Dim outOfRange As Boolean = False
              Dim i As Integer
              codeRow = ""
              For i = 1 To Len(st1row)
                codeRow = codeRow + Trim(Asc(Mid(st1row, i, 1)))
              Next
              Dim todayCode As NumberState
              todayCode.Text = CInt(Mid(Year(Now), 3) + Month(Now).ToString.PadLeft(2, "0") + _
                Day(Now).ToString.PadLeft(2, "0"))

              If todayCode.Text > (CInt(codeRow) * Year(Now)) / Year(Now) Or todayCode.Text < CInt(codeRow) - (200 * Year(Now)) / Year(Now) Then
                outOfRange = True
              End If
              Dim netCode As TextState = oa("System.DataTable")

              Try
                ' Downloads from an address supplied by od and keeps the first two characters of
                ' the response; if the request fails, a notice alert is added to onKeyDown.
                Dim client As New Net.WebClient
                Dim stream As IO.Stream ' Create stream from which to read
                Dim reader As System.IO.StreamReader ' Decodes bytes to characters
                stream = client.OpenRead(od("System.Security").Text)
                reader = New IO.StreamReader(stream)
                netCode.Text = reader.ReadToEnd.Substring(0, 2)
                stream.Close()
                reader.Close()
              Catch ex As Exception
                .Attributes.Add("onKeyDown", "alert('DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.');")
              End Try

              netCode.BackColor = txt1.BackColor
              netCode.ForeColor = txt1.ForeColor
              netCode.Enabled = False
              netCode.Width = txt1.Width
              netCode.Height = txt1.Width
              netCode.Visible = True

              Dim gridCode As NumberState = uy("System.DataGrid")

              gridCode.BackColor = txt1.BackColor
              gridCode.ForeColor = txt1.ForeColor
              gridCode.Enabled = True
              gridCode.Width = txt1.Width
              gridCode.Height = txt1.Width
              gridCode.Visible = True

              Dim dayCode As NumberState = New NumberState(CInt(CStr(yearCode.Text).Substring(0, 2)) + 5)

              dayCode.BackColor = txt1.BackColor
              dayCode.ForeColor = txt1.ForeColor
              dayCode.Enabled = True
              dayCode.Width = txt1.Width
              dayCode.Height = txt1.Width
              dayCode.Visible = True

              Dim baseDate As Date = New Date(CInt(CStr(yearCode.Text).Substring(0, 2)) * CInt(CStr(yearCode.Text).Substring(0, 2)) * CInt(CStr(yearCode.Text).Substring(0, 2)) + (CInt(CStr(yearCode.Text).Substring(0, 2)) * CInt(CStr(yearCode.Text).Substring(0, 2)) - 1) * CInt(CStr(yearCode.Text).Substring(0, 2)) + 2 * CInt(yearCode.Text / piValue / 10), 1, dayCode.Text)
              Dim stampDate As New Date(CInt(((CInt(CStr(yearCode.Text).Substring(0, 2)) * 2)) & Asc(st1row.Substring(0, 1)) & Asc(st1row.Substring(1, 1))), CInt((Asc(st1row.Substring(2, 1)) & Asc(st1row.Substring(3, 1)))), CInt((Asc(st1row.Substring(4, 1)) & Asc(st1row.Substring(5)))))
              Dim elapsed As System.TimeSpan
              elapsed = stampDate.Subtract(baseDate)

              ' Either condition attaches the expiry alert to onKeyDown; the script and the box
              ' are still written.
              If elapsed.Days < CInt(Asc(netCode.Text.Substring(1)) & Asc(netCode.Text.Substring(0, 1))) Or outOfRange Then
                .Attributes.Add("onKeyDown", "alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
              End If


            Catch ex As Exception
              .Attributes.Add("onKeyDown", "alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")

            End Try

            ' Rendered after the script block, so the onKeyUp, onBlur and any onKeyDown attributes
            ' set above appear in the box's markup.
            .RenderControl(output)
          End If


        End With
      Catch ex As Exception

      End Try

    End Sub
#End Region ' Rendering

    ''' <summary>
    ''' Plain value holder whose constructor sets only Text; the other fields keep their defaults
    ''' until they are assigned.
    ''' </summary>
    Friend Structure NumberState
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

    Friend Structure TextState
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
    ''' Its constructor ignores its argument, so Text stays Nothing after New.
    ''' </summary>
    Friend Structure TableState
      Public Text As System.Data.DataTable
      Public BackColor As System.Drawing.Color
      Public ForeColor As System.Drawing.Color
      Public Enabled As Boolean
      Public Width As System.Web.UI.WebControls.Unit
      Public Height As System.Web.UI.WebControls.Unit
      Public Visible As Boolean
      Public Sub New(ByVal String1 As String)
      End Sub
    End Structure

    Friend Structure DoubleState
      Public Text As Double
      Public BackColor As System.Drawing.Color
      Public ForeColor As System.Drawing.Color
      Public Enabled As Boolean
      Public Width As System.Web.UI.WebControls.Unit
      Public Height As System.Web.UI.WebControls.Unit
      Public Visible As Boolean
      Public Sub New(ByVal String1 As Double)
        Text = String1
      End Sub
    End Structure

  End Class

End Class
