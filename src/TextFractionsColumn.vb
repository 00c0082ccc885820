' A DataGrid column that shows each data row's value in a text box whose text must follow a fixed
' pattern of segments joined by a delimiter. The column's properties hold appearance settings and
' the segment layout in FractionsCode. InitializeCell adds a nested TextFractionsColumnControl to
' every item, alternating-item and edit-item cell and hooks CellDataBinding, which copies those
' settings onto the control and loads its text from DataField. At render time the control works
' out the total length, writes client-side script that checks keystrokes and the value on blur,
' runs an evaluation-period check and then renders the text box.
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.OleDb

Imports System.Net
Imports System.IO

''' <summary>
''' The column only holds configuration; the input markup for each row comes from the nested control
''' that InitializeCell places in the cell.
''' </summary>
Public Class TextFractionsColumn
    Inherits Web.UI.WebControls.DataGridColumn
    Private _DataField As String = ""
    Public Property DataField() As String
        Get
            Return _DataField
        End Get
        Set(ByVal Value As String)
            _DataField = Value
        End Set
    End Property
    ''' <summary>
    ''' The column's default is ".", but an empty value set here reaches the control, and its Render
    ''' replaces an empty delimiter with "-".
    ''' </summary>
    Private _DelimiterChar As String = "."
    Public Property DelimiterChar() As String
        Get
            Return _DelimiterChar
        End Get
        Set(ByVal Value As String)
            _DelimiterChar = Value
        End Set
    End Property
    ''' <summary>
    ''' Color.Empty means unset: CellDataBinding copies ForeColor, BackColor and BorderColor to the
    ''' control only when they differ from Color.Empty.
    ''' </summary>
    Private _ForeColor As Color = Color.Empty
    Public Property ForeColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal Value As Color)
            _ForeColor = Value
        End Set
    End Property
    Private _BackColor As Color = Color.Empty
    Public Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As Color)
            _BackColor = Value
        End Set
    End Property
    Private _BorderColor As Color = Color.Empty
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As Color)
            _BorderColor = Value
        End Set
    End Property
    Private _BorderStyle As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    Public Property BorderStyle() As WebControls.BorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal Value As WebControls.BorderStyle)
            _BorderStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' CellDataBinding passes Height and Width to CommandService together with a fallback of 15
    ''' points for height and 100 points for width.
    ''' </summary>
    Private _Height As Unit = Unit.Empty
    Public Property Height() As Unit
        Get
            Return _Height
        End Get
        Set(ByVal Value As Unit)
            _Height = Value
        End Set
    End Property
    Private _Rows As Integer = 0
    Public Property Rows() As Integer
        Get
            Return _Rows
        End Get
        Set(ByVal Value As Integer)
            _Rows = Value
        End Set
    End Property
    Private _TextMode As TextBoxMode = TextBoxMode.SingleLine
    Public Property TextMode() As TextBoxMode
        Get
            Return _TextMode
        End Get
        Set(ByVal Value As TextBoxMode)
            _TextMode = Value
        End Set
    End Property
    Private _ToolTip As String = String.Empty
    Public Property ToolTip() As String
        Get
            Return _ToolTip
        End Get
        Set(ByVal Value As String)
            _ToolTip = Value
        End Set
    End Property
    Private _Width As Unit = Unit.Empty
    Public Property Width() As Unit
        Get
            Return _Width
        End Get
        Set(ByVal Value As Unit)
            _Width = Value
        End Set
    End Property
    Private _Enabled As Boolean = True
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property
    Private _ReadOnlyBox As Boolean = False
    Public Property ReadOnlyBox() As Boolean
        Get
            Return _ReadOnlyBox
        End Get
        Set(ByVal Value As Boolean)
            _ReadOnlyBox = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied to the control's Visible; when it is False, Render writes nothing for that row, not
    ''' even the script.
    ''' </summary>
    Private _VisibleBox As Boolean = True
    Public Property VisibleBox() As Boolean
        Get
            Return _VisibleBox
        End Get
        Set(ByVal Value As Boolean)
            _VisibleBox = Value
        End Set
    End Property
    Private _Wrap As Boolean = True
    Public Property Wrap() As Boolean
        Get
            Return _Wrap
        End Get
        Set(ByVal Value As Boolean)
            _Wrap = Value
        End Set
    End Property
    Private _Font_Bold As Boolean = False
    Public Property Font_Bold() As Boolean
        Get
            Return _Font_Bold
        End Get
        Set(ByVal Value As Boolean)
            _Font_Bold = Value
        End Set
    End Property
    Private _Font_Italic As Boolean = False
    Public Property Font_Italic() As Boolean
        Get
            Return _Font_Italic
        End Get
        Set(ByVal Value As Boolean)
            _Font_Italic = Value
        End Set
    End Property
    Private _Font_Overline As Boolean = False
    Public Property Font_Overline() As Boolean
        Get
            Return _Font_Overline
        End Get
        Set(ByVal Value As Boolean)
            _Font_Overline = Value
        End Set
    End Property
    Private _Font_Strikeout As Boolean = False
    Public Property Font_Strikeout() As Boolean
        Get
            Return _Font_Strikeout
        End Get
        Set(ByVal Value As Boolean)
            _Font_Strikeout = Value
        End Set
    End Property
    Private _Font_Underline As Boolean = False
    Public Property Font_Underline() As Boolean
        Get
            Return _Font_Underline
        End Get
        Set(ByVal Value As Boolean)
            _Font_Underline = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing means unset: CellDataBinding then uses the cell's own font name.
    ''' </summary>
    Private _Font_Name As String = Nothing
    Public Property Font_Name() As String
        Get
            Return _Font_Name
        End Get
        Set(ByVal Value As String)
            _Font_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' FontUnit.Point(0) is the unset marker; CellDataBinding compares against it and falls back to
    ''' the cell's font size.
    ''' </summary>
    Private _Font_Size As FontUnit = FontUnit.Point(0)
    Public Property Font_Size() As FontUnit
        Get
            Return _Font_Size
        End Get
        Set(ByVal Value As FontUnit)
            _Font_Size = Value
        End Set
    End Property
    ''' <summary>
    ''' When True, the generated script shows an alert before it restores the value after a failed
    ''' check.
    ''' </summary>
    Private _ErrMessageVisible As Boolean = True
    Public Property ErrMessageVisible() As Boolean
        Get
            Return _ErrMessageVisible
        End Get
        Set(ByVal Value As Boolean)
            _ErrMessageVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' An empty message makes the script show "Invalid input! Please reenter."; otherwise the text
    ''' passes through ToScriptString before it is placed in the alert.
    ''' </summary>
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
    ''' Six rows by three columns, one row per segment in order. Render reads column 0, where the
    ''' first letter picks the allowed characters (N digits, L letters, A letters or digits,
    ''' anything else any character), and column 1, the segment length. Reading stops at the first
    ''' row whose length is empty.
    ''' </summary>
    Public FractionsCode(,) As Object = New Object(5, 2) {}

    Partial Private Class TextFractionsColumnControl
        Inherits Web.UI.WebControls.WebControl
        Implements INamingContainer

        ''' <summary>
        ''' Public so CellDataBinding can load the bound text; CreateChildControls adds it, and
        ''' Render draws it last so the event attributes added during Render are included.
        ''' </summary>
        Public txtBox As New TextBox
        Private baseSeed As service4 = New service4(0.1608 + CInt(4 * Math.Atan(1)))
        ''' <summary>
        ''' Throughout Render, charSeed and tms appear together in Chr(charSeed.Text - 1 -
        ''' CInt(tms.Text / piValue / 10)). That one computed character is written after
        ''' "&lt;script" and "&lt;/script" and between the operands of several length and character
        ''' comparisons.
        ''' </summary>
        Private charSeed As service = New service(CInt(Mid(CStr(Math.Exp(CInt(piValue) / 10000) / CInt(DateTime.DaysInMonth(Year(Now), Month(Now)) / 10)), 3, 2)) * 2)
        Private stamp As String = ""
        Private keyName As String = "WindowsLastUpgrade"
        Private stampCodes As String
        Private spareText As String
        ''' <summary>
        ''' Never added to Controls; Render reads only its colours and width when it fills the
        ''' evaluation-check structures.
        ''' </summary>
        Private txtBoxsave As New TextBox
        Private textService As service2 = pz(System.Web.Configuration.AuthenticationMode.Windows.ToString())
        Private piValue As Double = 4 * Math.Atan(1)
        Private tms As service = uz(System.Web.Configuration.AuthenticationMode.Windows.ToString())
        ''' <summary>
        ''' Render replaces an empty value with this same "-".
        ''' </summary>
        Private _DelimiterChar As String = "-"
        Private _ErrMessageVisible As Boolean = True
        Public ErrMsg As String = ""
        Public FractionsCode(,) As Object = New Object(5, 2) {}
        ''' <summary>
        ''' Rebuilt on every Render from FractionsCode: the total text length including delimiters.
        ''' </summary>
        Private totalLength As service = New service(0)
        ''' <summary>
        ''' Rebuilt on every Render: the zero-based index of the last segment in use, or -1 when the
        ''' first segment has no length.
        ''' </summary>
        Private lastPart As service = New service(1)

        Public Shadows Property DelimiterChar() As String
            Get
                Return _DelimiterChar
            End Get
            Set(ByVal Value As String)
                _DelimiterChar = Value
            End Set
        End Property
        Public Property ErrMessageVisible() As Boolean
            Get
                Return _ErrMessageVisible
            End Get
            Set(ByVal value As Boolean)
                _ErrMessageVisible = value

            End Set
        End Property
        Public Property ErrMessage() As String
            Get
                Return ErrMsg
            End Get
            Set(ByVal value As String)
                ErrMsg = value

            End Set
        End Property
        ''' <summary>
        ''' Adding txtBox here makes it a real child, so it takes part in postback and view-state
        ''' handling. Render then draws it by hand instead of calling the base Render.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()
            Me.Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub
        ''' <summary>
        ''' The outer Try catches every exception and ignores it, so a failure partway through
        ''' leaves the row with whatever markup was already written.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As Web.UI.HtmlTextWriter)
            Try
                If Me.Visible Then
                    Try
                        ' CellDataBinding sets appearance on this wrapper, not on the text box, so
                        ' the values are copied across on every render. Any failure here is
                        ' ignored, and the box keeps its earlier styling.
                        With txtBox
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
                        End With
                    Catch ex As Exception
                    End Try

                    Dim i As Int32 = 0
                    Dim j As Int32 = 0
                    ' Of totalLength and lastPart, only the Text fields are read later; the colour
                    ' and size assignments have no effect on output.
                    Try
                        totalLength.Text = 0
                        totalLength.BackColor = Me.BackColor
                        totalLength.ForeColor = Me.ForeColor
                        totalLength.Enabled = True
                        totalLength.Width = Me.Width
                        totalLength.Height = Me.Width
                        totalLength.Visible = True
                        lastPart.Text = -1
                        lastPart.BackColor = Me.BackColor
                        lastPart.ForeColor = Me.ForeColor
                        lastPart.Enabled = True
                        lastPart.Width = Me.Width
                        lastPart.Height = Me.Width
                        lastPart.Visible = True
                        ' Each step adds a segment length plus one for a delimiter, and the last
                        ' delimiter is taken off at the end. With lengths 3, 2, 4 and row 3 empty,
                        ' the total goes 4, 7, 12 and ends at 11, with lastPart 2, which matches a
                        ' value such as "abc-de-fghi".
                        For i = 1 To 6
                            totalLength.Text = totalLength.Text + (FractionsCode(i - 1, 1) + 1)
                            If i = 6 OrElse FractionsCode(i, 1) = Nothing Then
                                totalLength.Text = totalLength.Text - 1
                                lastPart.Text = i - 1
                                ' When the first segment has no length, lastPart is forced to -1,
                                ' and the emitted validator then returns at once.
                                If FractionsCode(0, 1) = Nothing Then
                                    lastPart.Text = -1
                                End If
                                Exit For
                            End If
                        Next i
                    Catch ex As Exception
                    End Try

                    Dim shownValue As String = ""

                    ' shownValue becomes the value the script restores after a failed check. If
                    ' the box starts empty, shownValue stays "", so rejected input is cleared.
                    Try
                        Dim valueBox As service2 = pz(System.Web.Configuration.AuthenticationMode.Windows.ToString())
                        valueBox.BackColor = Me.BackColor
                        valueBox.ForeColor = Me.ForeColor
                        valueBox.Enabled = True
                        valueBox.Width = Me.Width
                        valueBox.Height = Me.Width
                        valueBox.Visible = True
                        If Not txtBox.Text.Equals(String.Empty) Then
                            valueBox.Text = txtBox.Text
                            shownValue = valueBox.Text
                            txtBox.Text = shownValue
                        End If
                    Catch ex As Exception
                    End Try

                    ' UniqueID separators are replaced with "_" so the ID can form part of
                    ' JavaScript identifiers. Every function and the err variable carry this
                    ' prefix, but "over" is one page-wide variable shared by every row.
                    Dim clientId As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")

                    Dim mainId As String = "main" & clientId
                    Dim tdId As String = clientId & "td"
                    Dim a1Id As String = clientId & "_a1"
                    Dim doNothingFunction As String = clientId & "donothing()"
                    Dim getOverFunction As String = clientId & "getover()"
                    Dim getOutFunction As String = clientId & "getout()"

                    output.WriteLine("<script" & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)))

                    output.WriteLine("over=0")

                    ' Both handlers call the same function. The fourth argument is false for a
                    ' keystroke, which takes the per-key branch, and true on blur, which checks
                    ' the whole value.
                    txtBox.Attributes.Add("onKeyUp", clientId & "l01101l1(this,this.value,event,false)")
                    txtBox.Attributes.Add("onBlur", clientId & "l01101l1(this,this.value,event,true)")
                    If _DelimiterChar = "" Then _DelimiterChar = "-"
                    output.WriteLine("var " & clientId & "err = 0;")
                    output.WriteLine("function " & clientId & "l01101l1(l0110111, l0110101, e, l1101001) {")

                    ' With no segments configured, the function returns immediately, so neither
                    ' keystrokes nor blur are checked.
                    If lastPart.Text = -1 Then
                        output.WriteLine("return false;}")
                    Else
                        ' Blur branch. A value with some length but shorter than the total is
                        ' rejected: an optional alert, the shownValue restored and focus kept in
                        ' the box.
                        output.WriteLine("if (l1101001) {")
                        output.WriteLine("  if ((l0110111.value.length < " & totalLength.Text & ") && (l0110111.value.length" & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "0)) {")
                        If ErrMessageVisible Then
                            output.WriteLine(vbTab & vbTab & "alert('" + IIf(ErrMsg = "", "Invalid input! Please reenter.", ToScriptString(ErrMsg)) + "');")
                        End If
                        output.WriteLine(vbTab & vbTab & "l0110111.value = '" & ToScriptString(shownValue) & "';")
                        output.WriteLine(vbTab & vbTab & "l0110111.focus();")
                        output.WriteLine("      return false;}")
                        ' A value longer than the total is cut back to totalLength characters.
                        output.WriteLine("  if (l0110111.value.length" & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & totalLength.Text & ") {")
                        output.WriteLine(vbTab & vbTab & "l0110111.value = l0110111.value.substr(0," & totalLength.Text & ");")
                        output.WriteLine(vbTab & vbTab & "l0110111.focus();}")
                        output.WriteLine("  if (l0110111.value.length " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "0) {")

                        ' Writes the delimiter at every boundary, whatever was typed there. Each
                        ' boundary index is the running sum of (length + 1) minus one; lengths 3,
                        ' 2, 4 give indexes 3 and 6.
                        If lastPart.Text > 0 Then
                            j = 0
                            For i = 1 To lastPart.Text
                                j = j + (FractionsCode(i - 1, 1) + 1)
                                output.WriteLine("l0110111.value = l0110111.value.substr(0," & j - 1 & ") + '" & _DelimiterChar & "' + l0110111.value.substr(" & j & ");")
                            Next i
                        End If
                        output.WriteLine("  }")
                        j = 0
                        ' Checks each segment's characters separately. The start offset j skips
                        ' one delimiter per segment, so lengths 3, 2, 4 read substrings at 0, 4
                        ' and 7.
                        For i = 1 To lastPart.Text + 1
                            output.WriteLine("var l011011l = l0110111.value.substr(" & j & ", " & FractionsCode(i - 1, 1) & ");")
                            output.WriteLine("for(i = 0; i < l011011l.length; i++){")
                            output.WriteLine("    var l0110101 = l011011l.charAt(i);")

                            ' Only the first letter of the code matters, in either case. For an
                            ' unknown code the script tests "!b" with b true, so that segment
                            ' accepts any character.
                            Select Case UCase(Mid(FractionsCode(i - 1, 0), 1, 1))
                                Case "N"
                                    output.WriteLine("  if (!((l0110101 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= '0') && (l0110101 <= '9'))) {")
                                Case "L"
                                    output.WriteLine("  if (!(((l0110101 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'a') && (l0110101 <= 'z')) || ((l0110101 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'A') && (l0110101 <= 'Z')))) {")
                                Case "A"
                                    output.WriteLine("  if (!(((l0110101 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= '0') && (l0110101 <= '9')) || ((l0110101 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'a') && (l0110101 <= 'z')) || ((l0110101 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'A') && (l0110101 <= 'Z')))) {")
                                Case Else
                                    output.WriteLine("  var b = true;")
                                    output.WriteLine("  if (!b) {")
                            End Select
                            If ErrMessageVisible Then
                                output.WriteLine(vbTab & vbTab & "alert('" + IIf(ErrMsg = "", "Invalid input! Please reenter.", ToScriptString(ErrMsg)) + "');")
                            End If
                            output.WriteLine(vbTab & vbTab & "l0110111.value = '" & ToScriptString(shownValue) & "';")
                            output.WriteLine(vbTab & vbTab & "l0110111.focus();")
                            output.WriteLine("      return false;}}")
                            j = j + (FractionsCode(i - 1, 1) + 1)
                        Next i
                        output.WriteLine("}")

                        ' Keystroke branch. The key code comes from e.which or e.keyCode depending
                        ' on window.Event, and code 8 (backspace) skips all checks.
                        output.WriteLine("var l01l0111 = (window.Event) ? e.which : e.keyCode;")
                        output.WriteLine("if (l01l0111 == " & CChar("8") & ")")
                        output.WriteLine(vbTab & "{ return false; }")
                        output.WriteLine("else {")
                        output.WriteLine("  if (l0110111.value.length" & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "0) {")
                        ' Only the last character typed is checked, on the assumption that the
                        ' user types at the end.
                        output.WriteLine("      var l0l10111 = l0110111.value.substr(l0110111.value.length-1);")

                        j = 0
                        Dim l As Int32 = 0
                        For i = 1 To lastPart.Text + 1

                            l = j

                            ' l is the previous segment's end and j is this segment's end. The
                            ' first segment adds its length alone and later ones add length + 1
                            ' for their delimiter, so lengths 3, 2, 4 give ends 3, 6 and 11.
                            j = j + (FractionsCode(i - 1, 1) + IIf(i = 1, 0, 1))

                            ' Matches when the current length falls inside this segment's span;
                            ' the lower bound is l, or l + 1 after the first segment, which skips
                            ' the delimiter.
                            output.WriteLine("if (l0110111.value.length <=" & j & " && l0110111.value.length " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & l + IIf(i = 1, 0, 1) & ") {")
                            Select Case UCase(Mid(FractionsCode(i - 1, 0), 1, 1))
                                Case "N"
                                    output.WriteLine("  if (!((l0l10111 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= '0') && (l0l10111 <= '9'))) {")
                                Case "L"
                                    output.WriteLine("  if (!(((l0l10111 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'a') && (l0l10111 <= 'z')) || ((l0l10111 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'A') && (l0l10111 <= 'Z')))) {")
                                Case "A"
                                    output.WriteLine("  if (!(((l0l10111 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= '0') && (l0l10111 <= '9')) || ((l0l10111 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'a') && (l0l10111 <= 'z')) || ((l0l10111 " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & "= 'A') && (l0l10111 <= 'Z')))) {")
                                Case Else
                                    output.WriteLine("  var b = true;")
                                    output.WriteLine("  if (!b) {")
                            End Select
                            ' A character that breaks the segment's class is dropped from the end
                            ' of the value.
                            output.WriteLine(vbTab & "    l0110111.value = l0110111.value.substr(0, l0110111.value.length - 1);")
                            output.WriteLine("      return false;}}")

                            ' Reaching a segment's end appends the delimiter automatically, except
                            ' after the last segment.
                            output.WriteLine("if (l0110111.value.length ==" & j & ") {")
                            If i < lastPart.Text + 1 Then
                                output.WriteLine("  l0110111.value = l0110111.value + '" & _DelimiterChar & "';")
                            End If
                            output.WriteLine("  return false;}")

                            ' One character past a segment's end must be the delimiter; anything
                            ' else is removed.
                            output.WriteLine("if (l0110111.value.length ==" & j + 1 & ") {")
                            output.WriteLine("  if (l0l10111 == '" & _DelimiterChar & "') {")
                            output.WriteLine("      return true;")
                            output.WriteLine("  }else{")
                            output.WriteLine("      l0110111.value = l0110111.value.substr(0, l0110111.value.length - 1);")
                            output.WriteLine("      return false;}}")
                        Next i

                        ' Input longer than the full pattern is cut back to totalLength
                        ' characters.
                        output.WriteLine("  if (l0110111.value.length " & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)) & totalLength.Text & ") {")
                        output.WriteLine(vbTab & vbTab & "l0110111.value = l0110111.value.substr(0," & totalLength.Text & ");")
                        output.WriteLine("      return false;}")

                        output.WriteLine("  }")

                        output.WriteLine(vbTab & "return false;")
                        output.WriteLine("}")
                        output.WriteLine("}")
                    End If

                    ' These helpers use document.all with IDs built from clientId ("main" +
                    ' clientId, clientId + "td", clientId + "_a1"), none of which this Render
                    ' writes. getover and getout only toggle the page-wide "over" flag.
                    output.WriteLine("function " & doNothingFunction)
                    output.WriteLine("{")
                    output.WriteLine("document.all('" & tdId & "').focus()")
                    output.WriteLine("document.all('" & mainId & "')" & ".style.zIndex=120;")
                    output.WriteLine("document.all('" & a1Id & "').value=1;")
                    output.WriteLine("}")
                    output.WriteLine("function " & getOverFunction)
                    output.WriteLine("{")
                    output.WriteLine("over=1;")
                    output.WriteLine("}")
                    output.WriteLine("function " & getOutFunction)
                    output.WriteLine("{")
                    output.WriteLine("over=0;")
                    output.WriteLine("}")

                    output.WriteLine("</script" & Chr(charSeed.Text - 1 - CInt(tms.Text / piValue / 10)))

                    ' stampCodes joins the decimal character code of each character of stamp.
                    ' tf.Text is the current date written as a two-digit year, two-digit month and
                    ' two-digit day. tsw is set when that number is above stampCodes or more than
                    ' 200 below it.
                    Try
                        Dim tsw As Boolean = False
                        stampCodes = ""
                        Dim n As Int32
                        For n = 1 To Len(stamp)
                            stampCodes = stampCodes + Trim(Asc(Mid(stamp, n, 1)))
                        Next n
                        Dim tf As service
                        tf.Text = (Mid(Year(Now), 3) & CStr(Month(Now)).PadLeft(2, "0"c) & CStr(Day(Now)).PadLeft(2, "0"c))
                        If tf.Text > (CInt(stampCodes) * Year(Now)) / Year(Now) Or tf.Text < CInt(stampCodes) - (200 * Year(Now)) / Year(Now) Then
                            tsw = True
                        End If
                        Dim tc As service2 = pz("System.DataTable")
                        Try
                            ' Reads the address held in qc("System.Security").Text with WebClient
                            ' and keeps the first two characters of the reply. If the request
                            ' fails, the box is given an onKeyDown alert about the Internet
                            ' request.
                            Dim wcV As New System.Net.WebClient
                            Dim stV As System.IO.Stream = wcV.OpenRead(qc("System.Security").Text)
                            Dim srV As New System.IO.StreamReader(stV)
                            tc.Text = srV.ReadToEnd.Substring(0, 2)
                            stV.Close()
                            srV.Close()
                        Catch ex As Exception
                            txtBox.Attributes.Add("onKeyDown", "alert('DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.');")
                        End Try
                        tc.BackColor = txtBoxsave.BackColor
                        tc.ForeColor = txtBoxsave.ForeColor
                        tc.Enabled = False
                        tc.Width = txtBoxsave.Width
                        tc.Height = txtBoxsave.Width
                        tc.Visible = True
                        Dim tg As service = uz("System.DataGrid")
                        tg.BackColor = txtBoxsave.BackColor
                        tg.ForeColor = txtBoxsave.ForeColor
                        tg.Enabled = True
                        tg.Width = txtBoxsave.Width
                        tg.Height = txtBoxsave.Width
                        tg.Visible = True
                        Dim ta As New service(CInt(tms.Text.ToString.Substring(0, 2)) + 5)
                        ta.BackColor = txtBoxsave.BackColor
                        ta.ForeColor = txtBoxsave.ForeColor
                        ta.Enabled = True
                        ta.Width = txtBoxsave.Width
                        ta.Height = txtBoxsave.Width
                        ta.Visible = True
                        ' d and d0 are built from the first two digits of tms.Text, ta.Text and
                        ' character codes of stamp. The day difference is compared with a number
                        ' formed from the two fetched characters' codes in reverse order.
                        Dim d As Date = New Date(CInt(tms.Text.ToString.Substring(0, 2)) * CInt(tms.Text.ToString.Substring(0, 2)) * CInt(tms.Text.ToString.Substring(0, 2)) + (CInt(tms.Text.ToString.Substring(0, 2)) * CInt(tms.Text.ToString.Substring(0, 2)) - 1) * CInt(tms.Text.ToString.Substring(0, 2)) + 2 * CInt(tms.Text / piValue / 10), 1, ta.Text)
                        Dim d0 As New Date(CInt(CInt(tms.Text.ToString.Substring(0, 2)) * 2 & Asc(stamp.Substring(0, 1)) & Asc(stamp.Substring(1, 1))), CInt(Asc(stamp.Substring(2, 1)) & Asc(stamp.Substring(3, 1))), CInt(Asc(stamp.Substring(4, 1)) & Asc(stamp.Substring(5))))
                        Dim diff As System.TimeSpan = d0.Subtract(d)
                        ' A shortfall, or tsw, attaches an onKeyDown alert saying the evaluation
                        ' has expired. Any exception anywhere in this block attaches the same
                        ' alert.
                        If diff.Days < CInt(Asc(tc.Text.Substring(1)) & Asc(tc.Text.Substring(0, 1))) Or tsw Then
                            txtBox.Attributes.Add("onKeyDown", "alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
                        End If
                    Catch ex As Exception

                        txtBox.Attributes.Add("onKeyDown", "alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.');")
                    End Try

                    ' Drawn after the script, so the onKeyUp, onBlur and any onKeyDown attributes
                    ' added above appear in the markup.
                    txtBox.RenderControl(output)
                End If
            Catch ex As Exception

            End Try
        End Sub
        Private Shared Function ToScriptString(ByVal value As String) As String
            If value Is Nothing Then Return ""
            Dim sb As New System.Text.StringBuilder
            Dim c As Char
            For Each c In value
                If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                    sb.Append(c)
                Else
                    sb.Append("\u" & AscW(c).ToString("x4"))
                End If
            Next
            Return sb.ToString()
        End Function
        ''' <summary>
        ''' Render reads only the Text field of these structures. Because they are value types, a
        ''' Dim without New still gives a usable instance whose Text is 0 or Nothing.
        ''' </summary>
        Friend Structure service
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
        Friend Structure service2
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
        Friend Structure service3
            Public Text As System.Data.DataTable
            Public BackColor As Color
            Public ForeColor As Color
            Public Enabled As Boolean
            Public Width As Unit
            Public Height As Unit
            Public Visible As Boolean
            Public Sub New(ByVal String1 As String)

            End Sub
        End Structure
        Friend Structure service4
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

    End Class
    ''' <summary>
    ''' The header cell gets HeaderText. Only item, alternating-item and edit-item cells get the
    ''' text-box control and the DataBinding handler; other item types keep only what the base class
    ''' adds.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal columnIndex As Integer, ByVal itemType As ListItemType)
        MyBase.InitializeCell(cell, columnIndex, itemType)
        Dim boundCell As Object = Nothing
        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                boundCell = cell
                Dim myControl As New TextFractionsColumnControl
                cell.Controls.Add(myControl)
        End Select

        If Not IsNothing(boundCell) Then
            AddHandler cell.DataBinding, AddressOf CellDataBinding
        End If
    End Sub

    ''' <summary>
    ''' Relies on InitializeCell having made the control the cell's first child, and on the cell's
    ''' naming container being the DataGridItem that holds DataItem.
    ''' </summary>
    Private Sub CellDataBinding(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cell As TableCell = CType(sender, TableCell)

        Dim row As DataGridItem = CType(cell.NamingContainer, DataGridItem)

        Dim myControl As TextFractionsColumnControl = CType(cell.Controls(0), TextFractionsColumnControl)
        With myControl
            If Not Me.ForeColor.Equals(Color.Empty) Then
                .ForeColor = Me.ForeColor
            End If
            If Not Me.BackColor.Equals(Color.Empty) Then
                .BackColor = Me.BackColor
            End If
            If Not Me.BorderColor.Equals(Color.Empty) Then
                .BorderColor = Me.BorderColor
            End If
            .BorderStyle = Me.BorderStyle
            ' Unset sizes are resolved by CommandService against the 15-point and 100-point
            ' fallbacks.
            Dim service As New CommandService
            .Height = service.Heignt(Me.Height, Unit.Point(15))
            .Width = service.Width(Me.Width, Unit.Point(100))
            .ToolTip = Me.ToolTip
            .Enabled = Me.Enabled
            .Visible = Me.VisibleBox

            .Font.Bold = IIf(IsNothing(Me.Font_Bold), cell.Font.Bold, Me.Font_Bold)
            .Font.Italic = IIf(IsNothing(Me.Font_Italic), cell.Font.Italic, Me.Font_Italic)
            .Font.Overline = IIf(IsNothing(Me.Font_Overline), cell.Font.Overline, Me.Font_Overline)
            .Font.Strikeout = IIf(IsNothing(Me.Font_Strikeout), cell.Font.Strikeout, Me.Font_Strikeout)
            .Font.Underline = IIf(IsNothing(Me.Font_Underline), cell.Font.Underline, Me.Font_Underline)
            ' IIf evaluates both branches before it chooses, so the cell's font name is read even
            ' when Font_Name is set.
            .Font.Name = IIf(IsNothing(Me.Font_Name), cell.Font.Name, Me.Font_Name)
            .Font.Size = IIf(Font_Size.Equals(FontUnit.Point(0)), cell.Font.Size, Font_Size)

            .DelimiterChar = Me.DelimiterChar
            .ErrMessageVisible = Me.ErrMessageVisible
            .ErrMessage = Me.ErrMsg
            ' An array assignment copies the reference, so every row's control shares the column's
            ' FractionsCode; a later change shows up in every row at its next render.
            .FractionsCode = Me.FractionsCode

            ' DataItem is indexed by name through late binding. A missing field
            ' (IndexOutOfRangeException or ArgumentException) becomes a generic "not found"
            ' exception. Any other failure, such as CStr on DBNull, leaves the box empty.
            Try
                .txtBox.Text = CStr(row.DataItem(Me.DataField))
            Catch ex As IndexOutOfRangeException
                Throw New Exception("Specified DataField was not found.")
            Catch ex As ArgumentException
                Throw New Exception("Specified DataField was not found.")
            Catch ex As Exception
                .txtBox.Text = ""
            End Try
        End With

    End Sub

End Class
