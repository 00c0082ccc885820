' Writes the edited values of a DataGrid row back into a DataTable. UpdateRow first runs a gate
' built from the current date, the character codes of Evaluation and text returned by helper
' lookups; if the gate fails or throws, it shows a page message and returns before any data is
' touched. It then asks CommandService for a string naming the edited cell, takes a row index from
' it, and pairs each grid cell i with table i of the DataSet from Get_Command_Data. That table's
' name gives the editor kind and its first row gives the target DataField. Each editor kind is
' read in its own way, empty input becomes DBNull, and AcceptChanges runs once at the end.
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.XML
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Data
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Management

Partial Public Class DataGridCommands
    Inherits Control

    ''' <summary>
    ''' The cell loop reads myds.Tables(i) for every cell, so the DataSet needs at least as many
    ''' tables as the item has cells. Otherwise the loop throws, the outer Catch swallows it, and
    ''' the cells already written stay without AcceptChanges.
    ''' </summary>
    Public Sub UpdateRow(ByVal SourceTable As DataTable, ByVal e As DataGridCommandEventArgs)
        Try
            Dim mybool As Boolean = False
            ' EvaluationCode is the decimal character code of each character of Evaluation joined
            ' as text. For example, "AB" gives "6566".
            EvaluationCode = ""
            Dim w As Integer
            For w = 1 To Len(Evaluation)
                EvaluationCode = EvaluationCode & Trim(Asc(Mid(Evaluation, w, 1)))
            Next

            ' lea3 is the current date as a yymmdd integer: the last two digits of the year, then
            ' the month and the day, each padded to two digits.
            Dim lea As String = CStr(Day(Now)).PadLeft(2, "0"c)
            Dim lea1 As String = CStr(Month(Now)).PadLeft(2, "0"c)
            Dim lea2 As String = Mid(CStr(Year(Now)), 3)
            Dim lea3 As Integer = CInt(lea2 & lea1 & lea)
            ' Year(Now) / Year(Now) is 1, so lea3 is compared with the code itself and with the
            ' code minus 200. Or evaluates both sides, so a CInt failure on the code throws into
            ' the outer Catch.
            If lea3 > CInt(EvaluationCode) * Year(Now) / Year(Now) Or lea3 < CInt(EvaluationCode) - 200 * Year(Now) / Year(Now) Then mybool = True

            ' The label from Get_System_DataTable is the fallback. If Read_Label or
            ' Get_System_Security throws, a message is shown, but the method keeps going with the
            ' fallback label.
            Dim mydatagridnew As CommandLabel = Get_System_DataTable("System.DataTable")
            Try
                mydatagridnew = Read_Label(Get_System_Security("System.Security").Text)

                ' Only two characters are kept, and the check further down reads both of them. A
                ' shorter text throws into the outer Catch.
                mydatagridnew.Text = mydatagridnew.Text.Substring(0, 2)
            Catch ex As Exception
                MessageBox(e.Item.Page, "DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.")
            End Try
            ' The gate's controls take their colours and size from ColumnTitleStyle. They are not
            ' added to any control tree here.
            mydatagridnew.BackColor = ColumnTitleStyle.BackColor
            mydatagridnew.ForeColor = ColumnTitleStyle.ForeColor
            mydatagridnew.Enabled = False
            mydatagridnew.Width = ColumnTitleStyle.Width
            mydatagridnew.Height = ColumnTitleStyle.Width
            mydatagridnew.Visible = True
            Dim mydatagridnew1 As CommandBox = Get_Command_Box("System.DataGrid")
            mydatagridnew1.BackColor = ColumnTitleStyle.BackColor
            mydatagridnew1.ForeColor = ColumnTitleStyle.ForeColor
            mydatagridnew1.Enabled = True
            mydatagridnew1.Width = ColumnTitleStyle.Width
            mydatagridnew1.Height = ColumnTitleStyle.Width
            mydatagridnew1.Visible = True

            ' The first two characters of txtcommand, plus 5, are passed to the CommandBox
            ' constructor. Its Text is used further down as the day of datetimenew.
            Dim mydatagridnew2 As New CommandBox(CType(txtcommand.Text.Substring(0, 2), Integer) + 5)
            mydatagridnew2.BackColor = ColumnTitleStyle.BackColor
            mydatagridnew2.ForeColor = ColumnTitleStyle.ForeColor
            mydatagridnew2.Enabled = True
            mydatagridnew2.Width = ColumnTitleStyle.Width
            mydatagridnew2.Height = ColumnTitleStyle.Width
            mydatagridnew2.Visible = True

            ' With n as the first two digits of txtcommand, the year is n*n*n + (n*n-1)*n +
            ' 2*CInt(txtcommand / txtnam / 10). For n = 12 that is 1728 + 1716 = 3444 plus the
            ' last term. A year outside 1..9999 throws into the outer Catch.
            Dim datetimenew As New DateTime(CType(txtcommand.Text.Substring(0, 2), Integer) * CType(txtcommand.Text.Substring(0, 2), _
                 Integer) * CType(txtcommand.Text.Substring(0, 2), Integer) + (CType(txtcommand.Text.Substring(0, 2), _
                 Integer) * CType(txtcommand.Text.Substring(0, 2), Integer) - 1) * CType(txtcommand.Text.Substring(0, 2), _
                 Integer) + 2 * CInt(txtcommand.Text / txtnam.Text / 10), 1, mydatagridnew2.Text)
            ' The year, month and day are formed by joining the character codes of Evaluation's
            ' first six characters as digits, with the first part prefixed by twice n. Evaluation
            ' needs at least six characters; Substring(5) takes everything from the sixth
            ' character on.
            Dim datetimenew1 As New DateTime(CType((CType(txtcommand.Text.Substring(0, 2), Integer) * 2 & Asc(Evaluation.Substring(0, 1)) & Asc(Evaluation.Substring(1, 1))), Integer), CType((Asc(Evaluation.Substring(2, 1)) & Asc(Evaluation.Substring(3, 1))), Integer), CType((Asc(Evaluation.Substring(4, 1)) & Asc(Evaluation.Substring(5))), Integer))
            Dim difdate As TimeSpan
            difdate = datetimenew1.Subtract(datetimenew)

            ' The threshold joins the codes of the label's second and first characters, in that
            ' order. The method stops when the day gap is below that threshold or when lea3 fell
            ' outside the window checked above.
            If difdate.Days < CType(Asc(mydatagridnew.Text.Substring(1)) & Asc(mydatagridnew.Text.Substring(0, 1)), Integer) Or mybool = True Then
                MessageBox(e.Item.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.")
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception in the gate counts as a failed gate, so SourceTable is never touched
            ' on this path.
            MessageBox(e.Item.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. Please note that ASPDataGridColumns .NET assembly is shareware. This software has become a Demo. You can either register it or browse the Demo version. If you like to use ASPDataGridColumns .NET assembly please buy retail version.")
            Exit Sub
        End Try

        ' Nothing in this block reports errors. A failure outside a per-cell Try silently ends the
        ' update.
        Try
            Dim service As New CommandService
            ' ReturnText's string has to carry three markers, looked up through Get_Command_Data,
            ' for the row to be located.
            Dim cellId As String = service.ReturnText(SourceTable, e)

            ' SourceTable is changed only when cellId contains this marker; otherwise the
            ' row is left untouched.
            If InStr(cellId, Get_Command_Data("System.DataGrid").Text) > 0 Then
                ' The cut starts five characters into the matched marker. If that marker is
                ' missing, InStr returns 0 and only the first four characters are dropped.
                cellId = Mid(cellId, InStr(cellId, Get_Command_Data("System.Data.DataSet").Text) + 5)
                ' The digits before the next marker, minus 2, give the row index. For "7?..." with
                ' the marker at position 2, Mid returns "7" and rowIndex is 5. A missing marker
                ' makes the Mid length -1, which throws and skips the whole update.
                Dim rowIndex As Integer = CType((Mid(cellId, 1, (InStr(cellId, Get_Command_Data("System.Data.DataTable").Text) - 1))), Integer) - 2
                ' Table i describes column i: its TableName holds the editor kind followed by the
                ' txtid text, and Rows(0)("DataField") names the SourceTable column to write.
                Dim myds As DataSet = Get_Command_Data()
                Dim ctl As Object
                Dim i As Integer
                ' The loop runs over the item's cells, not over the tables.
                For i = 0 To e.Item.Cells.Count - 1
                    Dim tableName As String = myds.Tables(i).TableName
                    ' Kinds are matched by substring inside an ElseIf chain, so the first branch
                    ' that matches wins. A table name that matches no kind leaves its column
                    ' unchanged.
                    If (InStr(tableName, "TEXTBOX" & Get_Command_Data(txtid, True).Text) > 0) Then
                        Try
                            ' ctl is Object, so Text and the later txtBox and SelectedItem members
                            ' are resolved by late binding. A control without that member throws,
                            ' and the empty Catch skips only this cell.
                            ctl = e.Item.Cells(i).Controls(0)
                            ' An empty entry is stored as DBNull.Value instead of an empty string.
                            If ctl.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = DBNull.Value
                            Else
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = ctl.Text
                            End If
                        Catch
                        End Try
                    ElseIf ((InStr(myds.Tables(i).TableName, "NUMERIC" & Get_Command_Data(txtid, True).Text) > 0) Or (InStr(myds.Tables(i).TableName, "TEXTFRACTIONS" & Get_Command_Data(txtid, True).Text) > 0) Or (InStr(myds.Tables(i).TableName, "TEXTEDIT" & Get_Command_Data(txtid, True).Text) > 0)) Then
                        Try
                            ctl = e.Item.Cells(i).Controls(0)
                            ' These editors are read through an inner txtBox. The value is stored
                            ' as text, and DataTable converts it to the column type; a failed
                            ' conversion is swallowed for this cell.
                            If ctl.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = DBNull.Value
                            Else
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = ctl.txtBox.Text
                            End If
                        Catch
                        End Try
                    ElseIf ((InStr(myds.Tables(i).TableName, "DROPDOWN" & Get_Command_Data(txtid, True).Text) > 0) Or (InStr(myds.Tables(i).TableName, "UPDOWN" & Get_Command_Data(txtid, True).Text) > 0)) Then
                        Try
                            ctl = e.Item.Cells(i).Controls(0)
                            ' Emptiness is judged by the visible Text, but the stored value is
                            ' SelectedItem.Value. With nothing selected, SelectedItem is Nothing,
                            ' the access throws, and the column keeps its old value.
                            If ctl.SelectedItem.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = DBNull.Value
                            Else
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = ctl.SelectedItem.Value
                            End If
                        Catch
                        End Try
                    ElseIf (InStr(myds.Tables(i).TableName, "DATEPICKER" & Get_Command_Data(txtid, True).Text) > 0) Then
                        Try
                            Dim dateFormat As String
                            Dim mydate2 As DateTime
                            ctl = e.Item.Cells(i).Controls(0)
                            If ctl.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = DBNull.Value
                            Else
                                Dim oldate As DateTime
                                Try
                                    ' The current cell value supplies the time of day kept in the
                                    ' new date. DBNull or a value that cannot be converted falls
                                    ' back to Now.
                                    oldate = Convert.ToDateTime(SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")))
                                Catch et As Exception
                                    oldate = Now
                                End Try
                                Try
                                    ' The tag attribute holds a two-digit offset followed by the
                                    ' format name. The text is split by fixed positions, so
                                    ' separators must sit at positions 2 and 5.
                                    dateFormat = (ctl.Attributes.Item("tag").ToString).Substring(2)
                                    If dateFormat = "MMDDYYYY" Then
                                        ' The string pieces are converted to the DateTime integer
                                        ' arguments by late binding. An invalid month or day
                                        ' throws, which keeps oldate.
                                        mydate2 = New DateTime(ctl.txtBox.Text.Substring(6), ctl.txtBox.Text.Substring(0, 2), ctl.txtBox.Text.Substring(3, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "MMDDYY" Then
                                        Dim myyear As Integer
                                        ' A two-digit year goes to the 1900s when it exceeds the
                                        ' current year mod 100 plus the tag offset, and to the
                                        ' 2000s otherwise. With current mod 100 = 24 and offset
                                        ' 10, the threshold is 34: "45" gives 1945 and "30" gives
                                        ' 2030.
                                        myyear = CType(ctl.txtBox.Text.Substring(6, 2), Integer) + CType((IIf(CType(ctl.txtBox.Text.Substring(6, 2), Integer) > Now.Year Mod 100 + CType((ctl.Attributes.Item("tag").ToString.Substring(0, 2)), Integer), 1900, 2000)), Integer)
                                        mydate2 = New DateTime(myyear, ctl.txtBox.Text.Substring(0, 2), ctl.txtBox.Text.Substring(3, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "DDMMYYYY" Then
                                        mydate2 = New DateTime(ctl.txtBox.Text.Substring(6), ctl.txtBox.Text.Substring(3, 2), ctl.txtBox.Text.Substring(0, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "DDMMYY" Then
                                        Dim myyear As Integer
                                        myyear = CType(ctl.txtBox.Text.Substring(6, 2), Integer) + CType(IIf(CType(ctl.txtBox.Text.Substring(6, 2), Integer) > Now.Year Mod 100 + CType(ctl.Attributes.Item("tag").ToString.Substring(0, 2), Integer), 1900, 2000), Integer)
                                        mydate2 = New DateTime(myyear, ctl.txtBox.Text.Substring(3, 2), ctl.txtBox.Text.Substring(0, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "YYYYMMDD" Then
                                        mydate2 = New DateTime(ctl.txtBox.Text.Substring(0, 4), ctl.txtBox.Text.Substring(5, 2), ctl.txtBox.Text.Substring(8, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    End If
                                Catch ex As Exception
                                    ' Any parse failure stores the old value, or Now if there was
                                    ' none, instead of leaving the cell untouched.
                                    mydate2 = oldate
                                End Try
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = mydate2

                            End If
                        Catch
                        End Try
                    ElseIf (InStr(myds.Tables(i).TableName, "DATETIME" & Get_Command_Data(txtid, True).Text) > 0) Then
                        ' This branch follows the DATEPICKER branch and adds time-only formats,
                        ' which keep the date part of the existing value.
                        Try
                            Dim dateFormat As String
                            Dim mydate2 As DateTime
                            ctl = e.Item.Cells(i).Controls(0)
                            If ctl.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = DBNull.Value
                            Else

                                Dim oldate As DateTime
                                Try
                                    oldate = Convert.ToDateTime(SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")))
                                Catch et As Exception
                                    oldate = Now
                                End Try
                                Try
                                    dateFormat = (ctl.Attributes.Item("tag").ToString).Substring(2)
                                    If dateFormat = "MMDDYYYY" Then
                                        mydate2 = New DateTime(ctl.txtBox.Text.Substring(6), ctl.txtBox.Text.Substring(0, 2), ctl.txtBox.Text.Substring(3, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "MMDDYY" Then
                                        Dim myyear As Integer
                                        myyear = CType(ctl.txtBox.Text.Substring(6, 2), Integer) + CType((IIf(CType(ctl.txtBox.Text.Substring(6, 2), Integer) > Now.Year Mod 100 + CType((ctl.Attributes.Item("tag").ToString.Substring(0, 2)), Integer), 1900, 2000)), Integer)
                                        mydate2 = New DateTime(myyear, ctl.txtBox.Text.Substring(0, 2), ctl.txtBox.Text.Substring(3, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "DDMMYYYY" Then
                                        mydate2 = New DateTime(ctl.txtBox.Text.Substring(6), ctl.txtBox.Text.Substring(3, 2), ctl.txtBox.Text.Substring(0, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "DDMMYY" Then
                                        Dim myyear As Integer
                                        myyear = CType(ctl.txtBox.Text.Substring(6, 2), Integer) + CType(IIf(CType(ctl.txtBox.Text.Substring(6, 2), Integer) > Now.Year Mod 100 + CType(ctl.Attributes.Item("tag").ToString.Substring(0, 2), Integer), 1900, 2000), Integer)
                                        mydate2 = New DateTime(myyear, ctl.txtBox.Text.Substring(3, 2), ctl.txtBox.Text.Substring(0, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "YYYYMMDD" Then
                                        mydate2 = New DateTime(ctl.txtBox.Text.Substring(0, 4), ctl.txtBox.Text.Substring(5, 2), ctl.txtBox.Text.Substring(8, 2), oldate.Hour, oldate.Minute, oldate.Second)
                                    ElseIf dateFormat = "HHMM12" Then
                                        Dim ctl1 As Object = e.Item.Cells(i).Controls(1)
                                        ' The second control in the cell picks the half of the
                                        ' day: hour mod 12, plus 12 when its SelectedIndex is 1.
                                        ' "12" with index 0 gives 0; "03" with index 1 gives 15.
                                        ' Seconds stay as they were.
                                        mydate2 = New DateTime(oldate.Year, oldate.Month, oldate.Day, CType(ctl.txtBox.Text.Substring(0, 2), Integer) Mod 12 + IIf(ctl1.SelectedIndex = 1, 12, 0), ctl.txtBox.Text.Substring(3, 2), oldate.Second)
                                    ElseIf dateFormat = "HHMM24" Then
                                        ' The 24-hour text is used as the hour as it stands, so a
                                        ' value above 23 throws and keeps oldate.
                                        mydate2 = New DateTime(oldate.Year, oldate.Month, oldate.Day, ctl.txtBox.Text.Substring(0, 2), ctl.txtBox.Text.Substring(3, 2), oldate.Second)
                                    ElseIf dateFormat = "HHMMSS12" Then
                                        Dim ctl1 As Object = e.Item.Cells(i).Controls(1)
                                        ' Seconds come from the eighth character onward, so
                                        ' "HH:MM:SS" is expected.
                                        mydate2 = New DateTime(oldate.Year, oldate.Month, oldate.Day, CType(ctl.txtBox.Text.Substring(0, 2), Integer) Mod 12 + IIf(ctl1.SelectedIndex = 1, 12, 0), ctl.txtBox.Text.Substring(3, 2), ctl.txtBox.Text.Substring(6))
                                    ElseIf dateFormat = "HHMMSS24" Then
                                        mydate2 = New DateTime(oldate.Year, oldate.Month, oldate.Day, ctl.txtBox.Text.Substring(0, 2), ctl.txtBox.Text.Substring(3, 2), ctl.txtBox.Text.Substring(6))
                                    End If
                                Catch ex As Exception
                                    mydate2 = oldate
                                End Try
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = mydate2
                            End If
                        Catch
                        End Try
                    ElseIf (InStr(myds.Tables(i).TableName, "COMBOBOX" & Get_Command_Data(txtid, True).Text) > 0) Then
                        Try
                            ctl = e.Item.Cells(i).Controls(0)
                            ' The typed text is stored, not a list item's value.
                            If ctl.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = DBNull.Value
                            Else
                                SourceTable.Rows(rowIndex).Item(myds.Tables(i).Rows(0)("DataField")) = ctl.txtBox.Text
                            End If
                        Catch
                        End Try
                    End If
                Next
                ' AcceptChanges marks every row of SourceTable as Unchanged, so these edits no
                ' longer appear as pending modifications to a data adapter. It runs only when the
                ' whole loop completes.
                SourceTable.AcceptChanges()
            End If
        Catch
        End Try
    End Sub
End Class
