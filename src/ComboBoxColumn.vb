' Adds a DataGrid column whose item cells each hold a composite control (a text box plus a button
' that runs client script) and a zero-sized text box that carries the raw bound value.
' InitializeCell builds these controls for item, alternating and edit rows and hooks the cell's
' DataBinding event. cell_DataBinding then reapplies the column's style settings and fills both
' text boxes from the row's DataField, translating the value through DataSource when that is a
' DataTable. At render time the nested cbBox copies its own style onto its inner text box and
' writes a script function, the text box, and a button that calls the function. The same render
' step computes dates from its fields and from a downloaded value, and it can add alert calls to
' the emitted function.
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data
Imports System
Imports System.Web.UI
Imports System.ComponentModel
Imports System.Reflection
Imports System.Management


Imports System.Net
Imports System.IO


Partial Public Class ComboBoxColumn
    Inherits System.Web.UI.WebControls.DataGridColumn
    ''' <summary>
    ''' Backing fields for the column's settings. InitializeCell and cell_DataBinding read them
    ''' again for every cell, so a change made before binding reaches every row.
    ''' </summary>
    Dim _DataField As String = ""
    Dim _DisplayMember As String = ""
    Dim _ValueMember As String = ""
    Dim _InterfacePageName As String = ""
    ''' <summary>
    ''' Defaults of 205 by 220 and no scrolling are copied into each cbBox, which passes them, with
    ''' the page name, to Decode when it builds the dialog script.
    ''' </summary>
    Dim _InterfacePageWidth As Integer = 205
    Dim _InterfacePageHeight As Integer = 220
    Dim _InterfacePageScroll As Boolean = False
    ''' <summary>
    ''' Color.Empty is the "not set" value: the copy steps skip these three colours while they are
    ''' Empty, so the cbBox keeps its own colours.
    ''' </summary>
    Dim _ForeColor As System.Drawing.Color = System.Drawing.Color.Empty
    Dim _BackColor As System.Drawing.Color = System.Drawing.Color.Empty
    Dim _BorderColor As System.Drawing.Color = System.Drawing.Color.Empty
    ''' <summary>
    ''' Unlike the colours, BorderStyle is always copied, so the default None overrides any border
    ''' the cbBox would otherwise have.
    ''' </summary>
    Dim _BorderStyle As System.Web.UI.WebControls.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
    ''' <summary>
    ''' Empty height and width are handed to CommandService with fallbacks of 15pt and 100pt.
    ''' </summary>
    Dim _Height As System.Web.UI.WebControls.Unit = System.Web.UI.WebControls.Unit.Empty
    Dim _MaxLength As Integer = 0

    Dim _Rows As Integer = 0
    Dim _TextMode As System.Web.UI.WebControls.TextBoxMode = System.Web.UI.WebControls.TextBoxMode.SingleLine
    Dim _ToolTip As String = System.String.Empty
    Dim _Width As System.Web.UI.WebControls.Unit = System.Web.UI.WebControls.Unit.Empty
    Dim _Enabled As Boolean = True
    Dim _ReadOnlyBox As Boolean = False
    Dim _VisibleBox As Boolean = True
    Dim _Wrap As Boolean = True
    Dim _Font_Bold As Boolean = False
    Dim _Font_Italic As Boolean = False
    Dim _Font_Overline As Boolean = False
    Dim _Font_Strikeout As Boolean = False
    Dim _Font_Underline As Boolean = False
    ''' <summary>
    ''' Nothing here means "use the cell's font name"; it is the only font field whose fallback can
    ''' actually be taken.
    ''' </summary>
    Dim _Font_Name As String = Nothing
    ''' <summary>
    ''' Point(0) is the sentinel for "inherit the cell's font size"; any other size is applied as
    ''' given.
    ''' </summary>
    Dim _Font_Size As System.Web.UI.WebControls.FontUnit = System.Web.UI.WebControls.FontUnit.Point(0)
    ''' <summary>
    ''' The button's width in points; cbBox subtracts it from the overall width to size the inner
    ''' text box.
    ''' </summary>
    Dim _ButtonWidth As Integer = 14


    ''' <summary>
    ''' Used only when its runtime type name contains "System.Data.DataTable"; any other object
    ''' leaves the bound value untranslated.
    ''' </summary>
    Public DataSource As Object

    ''' <summary>
    ''' Column name looked up in each row's DataItem. A name the item lacks surfaces as "Specified
    ''' DataField was not found."
    ''' </summary>
    Public Property DataField() As String
        Get
            Return _DataField
        End Get
        Set(ByVal Value As String)
            _DataField = Value
        End Set
    End Property

    ''' <summary>
    ''' Column of DataSource whose text is shown once a row matches on ValueMember; if it equals
    ''' ValueMember, no lookup is made.
    ''' </summary>
    Public Property DisplayMember() As String
        Get
            Return _DisplayMember
        End Get
        Set(ByVal Value As String)
            _DisplayMember = Value
        End Set
    End Property


    ''' <summary>
    ''' Column of DataSource compared with the bound DataField value in a DataTable.Select filter.
    ''' </summary>
    Public Property ValueMember() As String
        Get
            Return _ValueMember
        End Get
        Set(ByVal Value As String)
            _ValueMember = Value
        End Set
    End Property


    ''' <summary>
    ''' Passed unchanged through cbBox into the dialog script that the button's function runs.
    ''' </summary>
    Public Property InterfacePageName() As String
        Get
            Return _InterfacePageName
        End Get
        Set(ByVal Value As String)
            _InterfacePageName = Value
        End Set
    End Property

    Public Property InterfacePageWidth() As Integer
        Get
            Return _InterfacePageWidth
        End Get
        Set(ByVal Value As Integer)
            _InterfacePageWidth = Value

        End Set
    End Property

    Public Property InterfacePageHeight() As Integer
        Get
            Return _InterfacePageHeight
        End Get
        Set(ByVal Value As Integer)
            _InterfacePageHeight = Value

        End Set
    End Property

    Public Property InterfacePageScroll() As Boolean
        Get
            Return _InterfacePageScroll
        End Get
        Set(ByVal Value As Boolean)
            _InterfacePageScroll = Value

        End Set
    End Property

    Public Property ForeColor() As System.Drawing.Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _ForeColor = Value
        End Set
    End Property
    Public Property BackColor() As System.Drawing.Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _BackColor = Value
        End Set
    End Property
    Public Property BorderColor() As System.Drawing.Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _BorderColor = Value
        End Set
    End Property
    Public Property BorderStyle() As System.Web.UI.WebControls.BorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.BorderStyle)
            _BorderStyle = Value
        End Set
    End Property



    Public Property Height() As System.Web.UI.WebControls.Unit

        Get
            Return _Height
        End Get

        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            _Height = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; the shown cell-building code never applies MaxLength, Rows, TextMode or Wrap.
    ''' </summary>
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


    Public Property TextMode() As System.Web.UI.WebControls.TextBoxMode

        Get
            Return _TextMode
        End Get

        Set(ByVal Value As System.Web.UI.WebControls.TextBoxMode)
            _TextMode = Value
        End Set
    End Property


    Public Property ToolTip() As System.String
        Get
            Return _ToolTip
        End Get

        Set(ByVal Value As System.String)
            _ToolTip = Value
        End Set
    End Property

    Public Property Width() As System.Web.UI.WebControls.Unit

        Get
            Return _Width
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            _Width = Value
        End Set
    End Property

    Public Property Enabled() As Boolean


        Get
            Return _Enabled
        End Get

        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Becomes the inner text box's ReadOnly flag when cbBox renders.
    ''' </summary>
    Public Property ReadOnlyBox() As Boolean

        Get
            Return _ReadOnlyBox
        End Get

        Set(ByVal Value As Boolean)
            _ReadOnlyBox = Value
        End Set
    End Property


    ''' <summary>
    ''' Becomes the cbBox's Visible flag; a hidden cbBox writes neither its script nor its button.
    ''' </summary>
    Public Property VisibleBox() As Boolean

        Get
            Return _VisibleBox
        End Get


        Set(ByVal Value As Boolean)
            _VisibleBox = Value
        End Set
    End Property

    Public Property Wrap() As Boolean


        Get
            Return _Wrap
        End Get

        Set(ByVal Value As Boolean)
            _Wrap = Value
        End Set
    End Property

    Public Property Font_Bold() As Boolean
        Get
            Return _Font_Bold
        End Get

        Set(ByVal Value As Boolean)
            _Font_Bold = Value
        End Set
    End Property


    Public Property Font_Italic() As Boolean
        Get
            Return _Font_Italic
        End Get
        Set(ByVal Value As Boolean)
            _Font_Italic = Value

        End Set
    End Property


    Public Property Font_Overline() As Boolean
        Get
            Return _Font_Overline
        End Get
        Set(ByVal Value As Boolean)
            _Font_Overline = Value

        End Set
    End Property

    Public Property Font_Strikeout() As Boolean
        Get
            Return _Font_Strikeout
        End Get
        Set(ByVal Value As Boolean)
            _Font_Strikeout = Value

        End Set
    End Property

    Public Property Font_Underline() As Boolean
        Get
            Return _Font_Underline
        End Get
        Set(ByVal Value As Boolean)
            _Font_Underline = Value

        End Set
    End Property

    Public Property Font_Name() As String
        Get
            Return _Font_Name
        End Get
        Set(ByVal Value As String)
            _Font_Name = Value
        End Set
    End Property

    Public Property Font_Size() As System.Web.UI.WebControls.FontUnit
        Get
            Return _Font_Size
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.FontUnit)
            _Font_Size = Value
        End Set
    End Property

    ''' <summary>
    ''' The default 14 also sets the emitted button's CSS width in points.
    ''' </summary>
    Public Property ButtonWidth() As Integer
        Get
            Return _ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            _ButtonWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Header cells get HeaderText only. Item, alternating and edit cells get the cbBox at
    ''' Controls(0) and the hidden TextBox at Controls(1), and cell_DataBinding relies on that index
    ''' order. Footer and other row types are left as the base class made them.
    ''' </summary>
    Public Overrides Sub InitializeCell(ByVal cell As Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As Web.UI.WebControls.ListItemType)
        ' The base call runs first, so the HeaderText assignment and the added controls act on the
        ' cell it has already prepared.
        MyBase.InitializeCell(cell, columnIndex, itemType)
        ' Stays Nothing for header and other rows, which keeps the DataBinding handler off cells
        ' that lack the two controls.
        Dim boundCell As Object = Nothing
        Select Case itemType
            Case ListItemType.Header
                cell.Text = HeaderText
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                boundCell = cell
                Dim ComboBox1 As New cbBox
                Dim TextBox1 As New System.Web.UI.WebControls.TextBox
                With TextBox1
                    ' Zero-point size hides this box visually while keeping it in the posted form,
                    ' so the raw value still travels with the row.
                    .Height = System.Web.UI.WebControls.Unit.Point(0)
                    .Width = System.Web.UI.WebControls.Unit.Point(0)
                End With
                With ComboBox1

                    If Not _ForeColor.Equals(System.Drawing.Color.Empty) Then .ForeColor = _ForeColor
                    If Not _BackColor.Equals(System.Drawing.Color.Empty) Then .BackColor = _BackColor
                    If Not _BorderColor.Equals(System.Drawing.Color.Empty) Then .BorderColor = _BorderColor

                    .ReadOnlyBox = _ReadOnlyBox

                    .InterfacePageName = _InterfacePageName
                    .InterfacePageWidth = _InterfacePageWidth
                    .InterfacePageHeight = _InterfacePageHeight
                    .InterfacePageScroll = _InterfacePageScroll

                    .BorderStyle = _BorderStyle
                    Dim cs As New CommandService
                    ' The method name is spelled Heignt on CommandService; the column's value and
                    ' a 15pt fallback go in, and the result becomes the cbBox height.
                    .Height = cs.Heignt(_Height, System.Web.UI.WebControls.Unit.Point(15))
                    .Width = cs.Width(_Width, System.Web.UI.WebControls.Unit.Point(100))
                    .ButtonWidth = _ButtonWidth
                    .ToolTip = _ToolTip
                    .Enabled = _Enabled
                    .Visible = _VisibleBox


                    ' A Boolean is never Nothing, so each of these five lines always takes the
                    ' column's own flag; only Font_Name can fall back to the cell's value.
                    .Font.Bold = IIf(IsNothing(_Font_Bold), cell.Font.Bold, _Font_Bold)
                    .Font.Italic = IIf(IsNothing(_Font_Italic), cell.Font.Italic, _Font_Italic)
                    .Font.Overline = IIf(IsNothing(_Font_Overline), cell.Font.Overline, _Font_Overline)
                    .Font.Strikeout = IIf(IsNothing(_Font_Strikeout), cell.Font.Strikeout, _Font_Strikeout)
                    .Font.Underline = IIf(IsNothing(_Font_Underline), cell.Font.Underline, _Font_Underline)
                    .Font.Name = IIf(IsNothing(_Font_Name), cell.Font.Name, _Font_Name)
                    ' Example: with Font_Size left at Point(0) the cell's font size is used; with
                    ' Point(10) the box gets 10pt.
                    .Font.Size = IIf(_Font_Size.Equals(System.Web.UI.WebControls.FontUnit.Point(0)), cell.Font.Size, _Font_Size)
                    ' Sizes the cell to the combo's width value read as points. With the 100pt
                    ' fallback, the cell becomes 100pt wide.
                    cell.Width = System.Web.UI.WebControls.Unit.Point(CInt(.Width.Value))
                End With
                cell.Controls.Add(ComboBox1)
                cell.Controls.Add(TextBox1)
        End Select

        If Not IsNothing(boundCell) Then
            ' Deferred to DataBinding because DataItem is only available once the grid binds the
            ' row.
            AddHandler cell.DataBinding, AddressOf cell_DataBinding
        End If
    End Sub

    ''' <summary>
    ''' Runs once per data row at bind time. It reapplies every setting made in InitializeCell, so
    ''' changes made between cell creation and binding take effect, and then fills the two text
    ''' boxes.
    ''' </summary>
    Private Sub cell_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cell As System.Web.UI.WebControls.TableCell = CType(sender, System.Web.UI.WebControls.TableCell)
        ' The cell's NamingContainer is the DataGridItem, whose DataItem supplies the row's field
        ' values.
        Dim dgi As System.Web.UI.WebControls.DataGridItem = CType(cell.NamingContainer, System.Web.UI.WebControls.DataGridItem)
        ' Index 0 and 1 match the order in which InitializeCell added the cbBox and the hidden
        ' TextBox; reordering those Add calls would make these casts fail.
        Dim cbx As cbBox = CType(cell.Controls(0), cbBox)
        Dim tb1 As System.Web.UI.WebControls.TextBox = CType(cell.Controls(1), System.Web.UI.WebControls.TextBox)
        With tb1
            .Height = System.Web.UI.WebControls.Unit.Point(0)
            .Width = System.Web.UI.WebControls.Unit.Point(0)
        End With
        With cbx
            If Not _ForeColor.Equals(System.Drawing.Color.Empty) Then .ForeColor = _ForeColor
            If Not _BackColor.Equals(System.Drawing.Color.Empty) Then .BackColor = _BackColor
            If Not _BorderColor.Equals(System.Drawing.Color.Empty) Then .BorderColor = _BorderColor

            .ReadOnlyBox = _ReadOnlyBox

            .InterfacePageName = _InterfacePageName
            .InterfacePageWidth = _InterfacePageWidth
            .InterfacePageHeight = _InterfacePageHeight
            .InterfacePageScroll = _InterfacePageScroll

            .BorderStyle = _BorderStyle
            Dim cs As New CommandService
            .Height = cs.Heignt(_Height, System.Web.UI.WebControls.Unit.Point(15))
            .Width = cs.Width(_Width, System.Web.UI.WebControls.Unit.Point(100))
            .ButtonWidth = _ButtonWidth
            .ToolTip = _ToolTip
            .Enabled = _Enabled
            .Visible = _VisibleBox


            .Font.Bold = IIf(IsNothing(_Font_Bold), cell.Font.Bold, _Font_Bold)
            .Font.Italic = IIf(IsNothing(_Font_Italic), cell.Font.Italic, _Font_Italic)
            .Font.Overline = IIf(IsNothing(_Font_Overline), cell.Font.Overline, _Font_Overline)

            .Font.Strikeout = IIf(IsNothing(_Font_Strikeout), cell.Font.Strikeout, _Font_Strikeout)
            .Font.Underline = IIf(IsNothing(_Font_Underline), cell.Font.Underline, _Font_Underline)
            .Font.Name = IIf(IsNothing(_Font_Name), cell.Font.Name, _Font_Name)
            .Font.Size = IIf(_Font_Size.Equals(System.Web.UI.WebControls.FontUnit.Point(0)), cell.Font.Size, _Font_Size)


            ' The hidden box always receives the raw field value first; the visible text may then
            ' differ when a display lookup succeeds.
            Try
                tb1.Text = dgi.DataItem(_DataField)
                ' The type check is a substring test on the type name, so a DataTable subclass
                ' whose name lacks that text is treated like any other source.
                If Not IsNothing(DataSource) AndAlso InStr(DataSource.GetType.ToString, "System.Data.DataTable") > 0 Then
                    If _DisplayMember <> _ValueMember Then
                        Try
                            ' Single quotes are doubled so the value stays one string literal in
                            ' the filter. Example: ValueMember "Code" and value O'Hara give the
                            ' filter Code='O''Hara'.
                            Dim drow() As DataRow = DataSource.Select(_ValueMember + "='" & dgi.DataItem(_DataField).ToString.Replace("'", "''") & "'")
                            ' When no row matches, drow(0) throws, the empty Catch below swallows
                            ' it, and the visible text keeps whatever it held before.
                            cbx.txtBox.Text = drow(0).Item(_DisplayMember).ToString
                        Catch ex As Exception

                        End Try
                    Else
                        cbx.txtBox.Text = dgi.DataItem(_DataField)
                    End If
                Else
                    cbx.txtBox.Text = dgi.DataItem(_DataField)
                End If
            Catch ex As System.IndexOutOfRangeException
                Throw New System.Exception("Specified DataField was not found.")
            Catch ex As System.ArgumentException
                Throw New System.Exception("Specified DataField was not found.")
            Catch ex As Exception
                cbx.txtBox.Text = ""
            End Try

        End With

    End Sub

    Partial Private Class cbBox
        Inherits System.Web.UI.WebControls.WebControl
        Implements System.Web.UI.INamingContainer
        ''' <summary>
        ''' Public, so the column can set its Text directly during binding. As a child of a naming
        ''' container, its UniqueID is prefixed with this control's UniqueID.
        ''' </summary>
        Public txtBox As New System.Web.UI.WebControls.TextBox
        Dim CurrentYearName2 As _Data3 = New _Data3(0.1608 + CInt(4 * Math.Atan(1)))
        Dim CurrentYearName1 As _Data = New _Data(CInt(Mid(CStr(Math.Exp(CInt(dPi) / 10000) / CInt(System.DateTime.DaysInMonth(Year(System.DateTime.Now), Month(System.DateTime.Now)) / 10)), 3, 2)) * 2)
        Dim sTextCode As String = ""

        ''' <summary>
        ''' sTextNumber and sTextKey start empty and are rebuilt in Render; sTextCode keeps its
        ''' initial value because nothing shown assigns it.
        ''' </summary>
        Dim sRegistrationKey As String = "WindowsLastUpgrade"
        Dim sTextNumber As String
        Dim sTextKey As String
        ''' <summary>
        ''' Its colours and width are copied into the UserKey structures in Render.
        ''' </summary>
        Dim ConstantYearName As New System.Web.UI.WebControls.TextBox
        Dim valn As _Data1 = DecodeKey(System.Web.Configuration.AuthenticationMode.Windows.ToString)
        Dim dPi As Double = 4 * Math.Atan(1)
        Dim CurrentYearName As _Data = DecodeNumber(System.Web.Configuration.AuthenticationMode.Windows.ToString)

        Dim _Value As String = ""
        Dim _InterfacePageName As String = ""

        Dim _InterfacePageWidth As Integer = 205
        Dim _InterfacePageHeight As Integer = 220
        Dim _InterfacePageScroll As Boolean = False
        Dim _ButtonWidth As Integer = 14
        Dim _ReadOnlyBox As Boolean = False


        Public Property Value() As String
            Get
                Return _Value
            End Get
            Set(ByVal Value As String)
                _Value = Value
            End Set
        End Property

        Public Property InterfacePageName() As String
            Get
                Return _InterfacePageName
            End Get
            Set(ByVal Value As String)
                _InterfacePageName = Value
            End Set
        End Property


        Public Property InterfacePageWidth() As Integer
            Get
                Return _InterfacePageWidth
            End Get
            Set(ByVal Value As Integer)
                _InterfacePageWidth = Value

            End Set
        End Property

        Public Property InterfacePageHeight() As Integer
            Get
                Return _InterfacePageHeight
            End Get
            Set(ByVal Value As Integer)
                _InterfacePageHeight = Value

            End Set
        End Property

        Public Property InterfacePageScroll() As Boolean
            Get
                Return _InterfacePageScroll
            End Get
            Set(ByVal Value As Boolean)
                _InterfacePageScroll = Value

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
        Public Property ReadOnlyBox() As Boolean
            Get
                Return _ReadOnlyBox
            End Get

            Set(ByVal Value As Boolean)
                _ReadOnlyBox = Value
            End Set
        End Property


        ''' <summary>
        ''' Adding txtBox here makes it a child control, so it takes part in view state and postback
        ''' under this container's ID.
        ''' </summary>
        Protected Overrides Sub CreateChildControls()
            Me.Controls.Add(txtBox)
            MyBase.CreateChildControls()
        End Sub


        ''' <summary>
        ''' Copies this control's style onto txtBox, writes a script block defining the button's
        ''' click function, then writes txtBox and the button. The outer Try swallows every error,
        ''' so a failure anywhere can leave the output for this control partial or empty.
        ''' </summary>
        Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
            Try

            If Visible Then
                Try
                    With txtBox
                        .Height = Height
                        ' The text box gives up the button's width. Example: width 100 and
                        ' ButtonWidth 14 give CInt(87.5) = 88pt, because CInt rounds halves to
                        ' even.
                        .Width = System.Web.UI.WebControls.Unit.Point(CInt(Width.Value - _ButtonWidth + 1.5))
                        .Enabled = Enabled
                        .ReadOnly = _ReadOnlyBox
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

                ' Colons and dollar signs become underscores so the ID can form part of a script
                ' function name. Example: Grid1:_ctl2:_ctl0 becomes Grid1__ctl2__ctl0.
                Dim clientId As String = Me.UniqueID.Replace(":", "_").Replace("$", "_")


                Dim buttonId As String = clientId & "btn"
                ' Stays empty unless the marker returned by Decode occurs in UniqueID; in that
                ' case the script writes to an element with an empty name.
                Dim valueBoxId As String = ""

                If InStrRev(Me.UniqueID, Decode("System.DataGrid").Text) > 0 Then
                    ' Parses the digits starting five characters past the last marker position,
                    ' adds 1, then rebuilds the prefix through position+4 with that index, so it
                    ' targets a sibling control numbered one higher.
                    Dim valueBoxIndex As Integer = CInt(Mid(Me.UniqueID, InStrRev(Me.UniqueID, Decode("System.Data.DataSet").Text) + 5)) + 1
                    valueBoxId = Mid(Me.UniqueID, 1, InStrRev(Me.UniqueID, Decode("System.Data.DataTable").Text) + 4) & valueBoxIndex
                End If

                ' Both the function name and the button's onclick use this string, so the two
                ' always match.
                Dim focusFunction As String = clientId & "setfocusonclick()"


                ' The character that ends this tag is computed from CurrentYearName1,
                ' CurrentYearName and dPi; the same expression ends every tag written below.
                output.WriteLine("<script" & Chr(CurrentYearName1.Text - 1 - CInt(CurrentYearName.Text / dPi / 10)))

                output.WriteLine("function " & focusFunction)
                output.WriteLine("{")
                ' Reads the value of an element named from UniqueID, a Decode result and a
                ' trailing "0", before the dialog script runs.
                output.WriteLine("var l0l1011l = document.all('" & Me.UniqueID & Decode("System.DataGrid").Text & "0').value;")


                ' Decode receives the interface page name and the dialog size and scroll settings;
                ' its Text is written verbatim into the function.
                Dim dialogScript As _Data1 = Decode(_InterfacePageName, _InterfacePageWidth, _InterfacePageHeight, _InterfacePageScroll)

                output.WriteLine(dialogScript.Text)
                ' The emitted code expects the dialog script to have defined RetArgs: element 0
                ' goes to the sibling value box and element 1 back to the element read above.
                output.WriteLine("if (!(RetArgs == null)) {")
                output.WriteLine("document.all('" & valueBoxId & "').value=RetArgs[0].toString();")
                output.WriteLine("document.all('" & Me.UniqueID & Decode("System.DataGrid").Text & "0').value=RetArgs[1].toString(); }")


                Try

                    Dim isExpired As Boolean = False
                    sTextNumber = ""
                    ' Builds a digit string from the character codes of sTextCode. Example: "AB"
                    ' gives "65" & "66" = "6566".
                    For i As Integer = 1 To Len(sTextCode)
                        sTextNumber = sTextNumber & Trim(Asc(Mid(sTextCode, i, 1)))
                    Next i

                    Dim CurrentYear As _Data
                    ' A yyMMdd number: the two-digit year, then month and day each padded to two
                    ' digits, so month 3 and day 7 end in 0307.
                    CurrentYear.Text = CInt(Mid(CStr(Year(System.DateTime.Now)), 3) & CStr(Month(System.DateTime.Now)).PadLeft(2, "0"c) & CStr(Day(System.DateTime.Now)).PadLeft(2, "0"c))

                    ' Multiplying and dividing by the year cancels out, so the test marks
                    ' isExpired when today's number is above sTextNumber or more than 200 below
                    ' it. Example: with 500100, values above 500100 or below 499900 set it.
                    If CurrentYear.Text > ((CInt(sTextNumber) * Year(System.DateTime.Now)) / Year(System.DateTime.Now)) Or _
                    CurrentYear.Text < (CInt(sTextNumber) - ((200 * Year(System.DateTime.Now)) / Year(System.DateTime.Now))) Then
                        isExpired = True

                    End If

                    Dim UserKey As _Data1 = DecodeKey("System.DataTable")
                    Try
                        ' Downloads from the address DecodeAddress returns and keeps the first two
                        ' characters of the response. Any failure, including a response shorter
                        ' than two characters, is caught and adds an alert call to the emitted
                        ' function.
                        Dim task1 As New WebClient
                        Dim fooStream As System.IO.Stream = task1.OpenRead(DecodeAddress("System.Security").Text)
                        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(fooStream)
                        UserKey.Text = reader.ReadToEnd().Substring(0, 2)

                        ' The stream is closed before the reader; neither is closed if ReadToEnd
                        ' or Substring throws.
                        fooStream.Close()
                        reader.Close()
                    Catch ex As Exception
                        output.WriteLine("alert('DrareRen ASPDataGridColumns assembly Evaluation version has requested information " & _
                        "from Internet.')")
                    End Try

                    ' Only the Text members of these structures feed the later date arithmetic;
                    ' the style members set here are not read again in this method.
                    UserKey.BackColor = ConstantYearName.BackColor
                    UserKey.ForeColor = ConstantYearName.ForeColor
                    UserKey.Enabled = False
                    UserKey.Width = ConstantYearName.Width
                    UserKey.Height = ConstantYearName.Width
                    UserKey.Visible = True

                    Dim UserKey1 As _Data = DecodeNumber("System.DataGrid")
                    UserKey1.BackColor = ConstantYearName.BackColor
                    UserKey1.ForeColor = ConstantYearName.ForeColor
                    UserKey1.Enabled = True
                    UserKey1.Width = ConstantYearName.Width
                    UserKey1.Height = ConstantYearName.Width
                    UserKey1.Visible = True


                    ' Takes the first two digits of CurrentYearName and adds 5; the result becomes
                    ' the day of ExpirationDate.
                    Dim UserKey2 As _Data = New _Data(CInt(CStr(CurrentYearName.Text).Substring(0, 2)) + 5)
                    UserKey2.BackColor = ConstantYearName.BackColor
                    UserKey2.ForeColor = ConstantYearName.ForeColor
                    UserKey2.Enabled = True
                    UserKey2.Width = ConstantYearName.Width
                    UserKey2.Height = ConstantYearName.Width
                    UserKey2.Visible = True

                    ' With n as the first two digits of CurrentYearName, the year is n³ + (n² −
                    ' 1)·n, which is 2n³ − n, plus twice CInt(CurrentYearName.Text / dPi / 10);
                    ' the month is January. An out-of-range year or day throws into the Catch
                    ' below.
                    Dim ExpirationDate As DateTime = New DateTime( _
                    CInt(CStr(CurrentYearName.Text).Substring(0, 2)) * CInt(CStr(CurrentYearName.Text).Substring(0, 2)) * CInt(CStr(CurrentYearName.Text).Substring(0, 2)) _
                    + (CInt(CStr(CurrentYearName.Text).Substring(0, 2)) * CInt(CStr(CurrentYearName.Text).Substring(0, 2)) - 1) * CInt(CStr(CurrentYearName.Text).Substring(0, 2)) _
                    + 2 * CInt(CurrentYearName.Text / dPi / 10), 1, UserKey2.Text)

                    ' The year joins 2n with the codes of sTextCode's first two characters, the
                    ' month joins the codes of characters 2 and 3, and the day joins the code of
                    ' character 4 with the code of the first character from position 5. sTextCode
                    ' needs at least six characters, and the codes must form a valid date, or the
                    ' outer Catch runs.
                    Dim FirstDate As DateTime = New DateTime( _
                            CInt(CStr(CInt(CStr(CurrentYearName.Text).Substring(0, 2)) * 2) & Asc(sTextCode.Substring(0, 1)) & Asc(sTextCode.Substring(1, 1))), _
                            CInt(Asc(sTextCode.Substring(2, 1)) & Asc(sTextCode.Substring(3, 1))), _
                            CInt(Asc(sTextCode.Substring(4, 1)) & Asc(sTextCode.Substring(5))))

                    Dim dateTimeDiff As Int32
                    Dim timeSpanDiff As TimeSpan
                    timeSpanDiff = FirstDate.Subtract(ExpirationDate)

                    ' The threshold is the code of UserKey's second character followed by the code
                    ' of its first, so the order is swapped. The alert is written if the day
                    ' difference is below that threshold or if the numeric test already set
                    ' isExpired.
                    If (timeSpanDiff.Days) < CInt(Asc(UserKey.Text.Substring(1)) & Asc(UserKey.Text.Substring(0, 1))) Or _
                    isExpired = True Then
                        output.WriteLine("alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns " & _
                                         ".NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. " & _
                                         "This software has become a Demo. You can either register it or browse the Demo version. " & _
                                         "If you like to use ASPDataGridColumns .NET assembly please buy retail version.')" & ";")
                    End If

                Catch ex As Exception
                    output.WriteLine("alert('Sorry, your evaluation version of DrareRen ASPDataGridColumns " & _
                                     ".NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. " & _
                                     "This software has become a Demo. You can either register it or browse the Demo version. " & _
                                     "If you like to use ASPDataGridColumns .NET assembly please buy retail version.')" & ";")
                End Try
                output.WriteLine("}")
                output.WriteLine("</script" & Chr(CurrentYearName1.Text - 1 - CInt(CurrentYearName.Text / dPi / 10)))

                ' txtBox is written after the script, so the function exists before the button
                ' that calls it.
                txtBox.RenderControl(output)
                ' The button is absolutely positioned, 1.5pt taller than the control (15pt gives
                ' 16.5pt), ButtonWidth points wide, and clicking it calls the generated function.
                output.Write("<button id='" & buttonId & "' style='POSITION:absolute;height:" & (Height.Value + 1.5).ToString & "pt;width:" & _ButtonWidth.ToString & "pt;font-family:webdings;font-size:XX-Small;' onclick='" & focusFunction & "'" & Chr(CurrentYearName1.Text - 1 - CInt(CurrentYearName.Text / dPi / 10)))
                ' The button's only content is the character "2", drawn in the webdings font set
                ' on the button.
                output.Write("2")
                output.WriteLine("</button" & Chr(CurrentYearName1.Text - 1 - CInt(CurrentYearName.Text / dPi / 10)))
            End If

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Value types used as small holders: Text carries the value and the other members copy
        ''' display settings. A Dim without New, as for CurrentYear, starts with Text = 0.
        ''' </summary>
        Friend Structure _Data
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

        Friend Structure _Data1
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
        Friend Structure _Data2
            Public Text As Data.DataTable
            Public BackColor As System.Drawing.Color
            Public ForeColor As System.Drawing.Color
            Public Enabled As Boolean
            Public Width As System.Web.UI.WebControls.Unit
            Public Height As System.Web.UI.WebControls.Unit
            Public Visible As Boolean

            Public Sub New(ByVal String1 As String)
            End Sub
        End Structure

        ''' <summary>
        ''' Like _Data, but its Text holds a Double.
        ''' </summary>
        Friend Structure _Data3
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
