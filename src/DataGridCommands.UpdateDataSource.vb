' Writes the values a user edited in a posted-back DataGrid into the matching rows of a DataTable,
' after first passing an evaluation gate. The gate builds two DateTime values and a threshold from
' the members sess, GRaCommandsTxt, csGr and the object that LoadObject returns. If the gate trips
' or throws, a message goes to the page and nothing is written. Otherwise Get_Command_Data
' supplies one DataTable per grid column: its name says which control kind the cell holds, and its
' first row's "DataField" names the SourceTable column to fill. Grid item N is written to
' SourceTable row N, and the changes are accepted at the end.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Imports System.Security.Permissions

#Region " DataGridCommands "

Partial Public Class DataGridCommands
    Inherits System.Web.UI.Control

#Region " Utilities "

#Region " UpdateDataSource (DataTable, DataGrid ) "


    ''' <summary>
    ''' Compose it to 1. DataTable can be filled by a set of Rows. 2. SourceTable is the Table which you filled with your defined values. It is standart DataTable depended by you database.
    ''' 3. grid is DataGrid, which Cells are contained the controls you see and which you defined.
    '''   SourceTable will extract all data, if exist, and save them to the existed records. Call it from PostBacked Page. Please read DataGrid Documentation for more details about DataGrids.
    ''' </summary>
    ''' <param name="SourceTable">The DataTable which you filled with your defined values.</param>
    ''' <param name="grid">The DataGrid, which cells are contained the controls you see and which you defined.</param>
    ''' <remarks></remarks>
    ''' <exclude/>
    Sub UpdateDataSource(ByVal SourceTable As DataTable, ByVal grid As DataGrid)
        ' Everything up to the matching Catch is the gate. Any exception inside it goes to the
        ' Catch, which shows the same message as the explicit check and returns, so SourceTable is
        ' left untouched.
        Try
            Dim somedate As New DataGridCommands.DataGridLengthInt
            Dim wkgroup As Boolean = False

            ' sess1 is a member, not a local, so it is cleared here before being rebuilt; without
            ' this each call would append to the previous call's digits.
            sess1 = ""
            For iLoop As Integer = 1 To Len(sess)

                ' Each character of sess adds its character code as decimal digits, so a character
                ' with code 65 adds "65". sess1 ends up as a string of digits.
                sess1 = sess1 + Trim(CStr(Asc(Mid(sess, iLoop, 1))))
            Next

            ' Gives a six-digit text: the last two digits of the current year, then month and day,
            ' each left-padded with "0" to two digits, so month 3 becomes "03".
            somedate.Text = Mid(CStr(Year(Now)), 3) + CStr(Month(Now)).PadLeft(2, "0"c) + CStr(Day(Now)).PadLeft(2, "0"c)
            ' Multiplying and then dividing by Year(Now) cancels out. Both comparisons mix text
            ' and numbers, so late-bound conversion decides them, and the test flags today's text
            ' when it is above sess1 or below sess1 minus 200.
            If somedate.Text > ((sess1 * Year(Now)) / Year(Now)) Or somedate.Text < sess1 - (200 * Year(Now)) / Year(Now) Then
                wkgroup = True
            End If

            Dim testdrop As DataGridCommands.DataGridObject
            ' The value from GetString is the one kept if LoadObject throws. In that case the
            ' Catch shows a message and carries on, with the Substring cut not applied.
            testdrop = GetString("System.DataTable")
            Try
                testdrop = LoadObject(GetSystemObject("System.Security").Text)
                ' Only the first two characters are kept, because the threshold test below reads
                ' exactly character 0 and character 1.
                testdrop.Text = testdrop.Text.Substring(0, 2)
            Catch ex As Exception
                MessageBox(grid.Page, "DrareRen ASPDataGridColumns assembly Evaluation version has requested information from Internet.")
            End Try

            testdrop.BackColor = csScheme.BackColor
            testdrop.ForeColor = csScheme.ForeColor
            testdrop.Enabled = False
            testdrop.Width = csScheme.Width
            ' Height is taken from csScheme.Width, here and for the two objects that follow.
            testdrop.Height = csScheme.Width
            testdrop.Visible = True

            Dim csdrop As DataGridCommands.DataGridLengthInt
            csdrop = GetObject("System.DataGrid")
            csdrop.BackColor = csScheme.BackColor
            csdrop.ForeColor = csScheme.ForeColor
            csdrop.Enabled = True
            csdrop.Width = csScheme.Width
            csdrop.Height = csScheme.Width
            csdrop.Visible = True

            ' Takes the first two characters of GRaCommandsTxt.Text as an integer and adds 5; text
            ' starting "12" gives 17. This throws if those characters are not digits, which sends
            ' control to the gate's Catch.
            Dim objGridCSLength As New DataGridCommands.DataGridLengthInt(CInt(CStr(GRaCommandsTxt.Text).Substring(0, 2)) + 5)
            Dim somedate1 As DataGridCommands.DataGridLengthInt
            somedate1 = objGridCSLength
            somedate1.BackColor = csScheme.BackColor
            somedate1.ForeColor = csScheme.ForeColor
            somedate1.Enabled = True
            somedate1.Width = csScheme.Width
            somedate1.Height = csScheme.Width
            somedate1.Visible = True

            Dim testone As DateTime

            ' With n as the first two characters of GRaCommandsTxt.Text, the year is n*n*n +
            ' (n*n-1)*n + 2*(GRaCommandsTxt.Text/csGr/10), the month is 1, and the day comes from
            ' somedate1.Text. An out-of-range part makes the DateTime constructor throw into the
            ' gate's Catch.
            testone = New DateTime(CInt((CStr(GRaCommandsTxt.Text).Substring(0, 2) _
                         * CStr(GRaCommandsTxt.Text).Substring(0, 2) _
                         * CStr(GRaCommandsTxt.Text).Substring(0, 2)) + _
                        (CStr(GRaCommandsTxt.Text).Substring(0, 2) _
                         * CStr(GRaCommandsTxt.Text).Substring(0, 2) - 1) _
                         * CStr(GRaCommandsTxt.Text).Substring(0, 2) + 2 * _
                         (CInt(GRaCommandsTxt.Text / csGr / 10))) _
                        , 1, somedate1.Text)

            Dim janelection As DateTime
            ' Year, month and day are each built by joining the character codes of the first six
            ' characters of sess as digit text and converting the result. For the year, the prefix
            ' is the doubled two-digit value from GRaCommandsTxt.
            janelection = New DateTime(CInt(CStr(GRaCommandsTxt.Text).Substring(0, 2) * 2 _
                                           & Asc(sess.Substring(0, 1)) & Asc(sess.Substring(1, 1))), _
                                       CInt(Asc(sess.Substring(2, 1)) & Asc(sess.Substring(3, 1))), _
                                       CInt(Asc(sess.Substring(4, 1)) & Asc(sess.Substring(5))))

            Dim ts As TimeSpan = janelection.Subtract(testone)

            If (ts.Days < CInt(Asc(testdrop.Text.Substring(1)) & Asc(testdrop.Text.Substring(0, 1))) Or wkgroup = True) Then
                MessageBox(grid.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. " + _
                    "Please note that ASPDataGridColumns .NET assembly is shareware. " + _
                    "This software has become a Demo. " + _
                    "You can either register it or browse the Demo version. " + _
                    "If you like to use ASPDataGridColumns .NET assembly please buy retail version.")
                Return
            End If

        Catch ex As Exception
            MessageBox(grid.Page, "Sorry, your evaluation version of DrareRen ASPDataGridColumns .NET assembly is expired. " + _
                                  "Please note that ASPDataGridColumns .NET assembly is shareware. " + _
                                  "This software has become a Demo. " + _
                                  "You can either register it or browse the Demo version. " + _
                                  "If you like to use ASPDataGridColumns .NET assembly please buy retail version.")
            Return
        End Try

        ' The update runs in its own Try, so a failure here never shows the gate message. Per-cell
        ' failures are swallowed by the inner Try blocks. A failure outside them ends the loop
        ' early, and AcceptChanges is then not reached.
        Try

            ' These two are declared outside the loops, so a date cell whose format matches no
            ' branch writes whatever value an earlier date cell left, or DateTime's default if
            ' there was none.
            Dim pickedDate As DateTime
            Dim DateWithHours As DateTime
            Dim ds As DataSet
            ds = Get_Command_Data()
            ' Grid item rowIndex is written to SourceTable.Rows(rowIndex), so the grid must be
            ' bound in the same row order as SourceTable. A grid row with no table row throws
            ' inside the cell's Try and that cell is skipped.
            For rowIndex As Integer = 0 To grid.Items.Count - 1

                For colIndex As Integer = 0 To grid.Items(rowIndex).Cells.Count - 1

                    ' InStr is a substring match anywhere in the table name, with the kind word
                    ' followed by the text from GetLon(csrt, True). The first matching ElseIf
                    ' wins, and a column whose name matches no kind is left alone.
                    If (InStr(ds.Tables(colIndex).TableName, "TEXTBOX" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrltext As Object
                        Try
                            ctrltext = grid.Items(rowIndex).Cells(colIndex).Controls(0)
                            ' The control is late bound as Object, so Text is resolved at run
                            ' time. Empty text stores DBNull rather than an empty string.
                            If ctrltext.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = CType(ctrltext, TextBox).Text
                            End If
                        Catch ctrltextex As Exception
                        End Try
                    ElseIf (InStr(ds.Tables(colIndex).TableName, "NUMERIC" & GetLon(csrt, True).Text) > 0 _
                          Or InStr(ds.Tables(colIndex).TableName, "TEXTFRACTIONS" & GetLon(csrt, True).Text) > 0 _
                            Or InStr(ds.Tables(colIndex).TableName, "TEXTEDIT" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrltext As Object
                        Try
                            ctrltext = grid.Items(rowIndex).Cells(colIndex).Controls(0)
                            ' These kinds are composite controls that expose their input as
                            ' txtBox, so the text is read from that inner box, not from the
                            ' control itself.
                            If ctrltext.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = CType(ctrltext.txtBox, TextBox).Text
                            End If
                        Catch ctrltextexex As Exception
                        End Try
                    ElseIf (InStr(ds.Tables(colIndex).TableName, "DROPDOWN" & GetLon(csrt, True).Text) > 0 _
                             Or InStr(ds.Tables(colIndex).TableName, "UPDOWN" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrlddl As Object
                        Try
                            ctrlddl = grid.Items(rowIndex).Cells(colIndex).Controls(0)
                            ' With nothing selected, SelectedItem is Nothing and the access
                            ' throws, so the cell is skipped and the field keeps its old value.
                            ' Otherwise the item's Value is stored, not its displayed Text.
                            If ctrlddl.SelectedItem.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = CType(ctrlddl.SelectedItem.Value, String)
                            End If
                        Catch ctrlddlex As Exception
                        End Try
                    ElseIf (InStr(ds.Tables(colIndex).TableName, "DATEPICKER" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrlddp As Object
                        Dim dateFormat As String
                        Dim thistime As Date
                        Try
                            ctrlddp = grid.Items(rowIndex).Cells(colIndex).Controls(0)
                            If ctrlddp.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = Convert.DBNull
                            Else
                                Try
                                    ' The field's current value supplies the hour, minute and
                                    ' second that the date branches keep. If it cannot be
                                    ' converted, for example DBNull, the current time is used.
                                    thistime = Convert.ToDateTime(SourceTable.Rows(rowIndex).Item(CStr(ds.Tables(colIndex).Rows(0)("DataField"))))
                                Catch datetimeex As Exception
                                    thistime = Now
                                End Try

                                Dim myDate As DateTime
                                Try
                                    ' The "tag" attribute holds a two-digit number followed by the
                                    ' format name. The format is everything from position 2 on,
                                    ' and the number is read again below as the two-digit-year
                                    ' pivot.
                                    dateFormat = ctrlddp.Attributes.Item("tag").ToString.Substring(2)
                                    If dateFormat = "MMDDYYYY" Then
                                        ' Fixed positions: month at 0-1, day at 3-4, and year from
                                        ' 6 to the end, so any one-character separators work. The
                                        ' time of day comes from thistime.
                                        myDate = New DateTime(CInt(ctrlddp.txtBox.Text.Substring(6)), CInt(ctrlddp.txtBox.Text.Substring(0, 2)), CInt(ctrlddp.txtBox.Text.Substring(3, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        pickedDate = myDate
                                    ElseIf dateFormat = "MMDDYY" Then
                                        ' A two-digit year above (current year mod 100 + tag
                                        ' number) goes into the 1900s; otherwise it goes into the
                                        ' 2000s. With a current year mod 100 of 24 and a tag
                                        ' number of 10, "40" gives 1940 and "30" gives 2030.
                                        Dim myInt As Integer = CInt(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) + IIf(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) > Year(Now) Mod 100 + CInt(CType(ctrlddp.Attributes.Item("tag"), String).Substring(0, 2)), 1900, 2000))
                                        myDate = New DateTime(myInt, CInt(ctrlddp.txtBox.Text.Substring(0, 2)), CInt(ctrlddp.txtBox.Text.Substring(3, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        pickedDate = myDate
                                    ElseIf dateFormat = "DDMMYYYY" Then
                                        ' Same positions as MMDDYYYY with day and month swapped:
                                        ' day at 0-1, month at 3-4.
                                        myDate = New DateTime(CInt(ctrlddp.txtBox.Text.Substring(6)), CInt(ctrlddp.txtBox.Text.Substring(3, 2)), CInt(ctrlddp.txtBox.Text.Substring(0, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        pickedDate = myDate
                                    ElseIf dateFormat = "DDMMYY" Then
                                        Dim myInt As Integer = CInt(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) + IIf(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) > Year(Now) Mod 100 + CInt(CType(ctrlddp.Attributes.Item("tag"), String).Substring(0, 2)), 1900, 2000))
                                        myDate = New DateTime(myInt, CInt(ctrlddp.txtBox.Text.Substring(3, 2)), CInt(ctrlddp.txtBox.Text.Substring(0, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        pickedDate = myDate
                                    ElseIf dateFormat = "YYYYMMDD" Then
                                        ' Year at 0-3, month at 5-6, day at 8-9, which suits a
                                        ' form like year, separator, month, separator, day.
                                        myDate = New DateTime(CInt(ctrlddp.txtBox.Text.Substring(0, 4)), CInt(ctrlddp.txtBox.Text.Substring(5, 2)), CInt(ctrlddp.txtBox.Text.Substring(8, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        pickedDate = myDate
                                    End If
                                Catch ddpex As Exception
                                    ' Any parse or range failure falls back to thistime, so a bad
                                    ' entry writes the old value or the current time instead of
                                    ' leaving the field alone.
                                    pickedDate = thistime
                                End Try
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = pickedDate
                            End If
                        Catch ctrldpex As Exception
                        End Try
                    ElseIf (InStr(ds.Tables(colIndex).TableName, "DATETIME" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrlddp As Object
                        Dim dateFormat As String
                        Dim thistime As Date
                        Try
                            ctrlddp = grid.Items(rowIndex).Cells(colIndex).Controls(0)
                            If ctrlddp.txtBox.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = Convert.DBNull
                            Else
                                Try
                                    ' Same preservation as the date-only kind. For the time
                                    ' formats below, the year, month and day come from this value
                                    ' instead.
                                    thistime = Convert.ToDateTime(SourceTable.Rows(rowIndex).Item(CStr(ds.Tables(colIndex).Rows(0)("DataField"))))
                                Catch datetimess As Exception
                                    thistime = Now
                                End Try

                                Dim myDate As DateTime
                                Try
                                    dateFormat = ctrlddp.Attributes.Item("tag").ToString.Substring(2)
                                    If dateFormat = "MMDDYYYY" Then
                                        myDate = New DateTime(CInt(ctrlddp.txtBox.Text.Substring(6)), CInt(ctrlddp.txtBox.Text.Substring(0, 2)), CInt(ctrlddp.txtBox.Text.Substring(3, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "MMDDYY" Then
                                        Dim myInt As Integer = CInt(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) + IIf(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) > Year(Now) Mod 100 + CInt(CType(ctrlddp.Attributes.Item("tag"), String).Substring(0, 2)), 1900, 2000))
                                        myDate = New DateTime(myInt, CInt(ctrlddp.txtBox.Text.Substring(0, 2)), CInt(ctrlddp.txtBox.Text.Substring(3, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "DDMMYYYY" Then
                                        myDate = New DateTime(CInt(ctrlddp.txtBox.Text.Substring(6)), CInt(ctrlddp.txtBox.Text.Substring(3, 2)), CInt(ctrlddp.txtBox.Text.Substring(0, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "DDMMYY" Then
                                        Dim myInt As Integer = CInt(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) + IIf(CInt(ctrlddp.txtBox.Text.Substring(6, 2)) > Year(Now) Mod 100 + CInt(CType(ctrlddp.Attributes.Item("tag"), String).Substring(0, 2)), 1900, 2000))
                                        myDate = New DateTime(myInt, CInt(ctrlddp.txtBox.Text.Substring(3, 2)), CInt(ctrlddp.txtBox.Text.Substring(0, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "YYYYMMDD" Then
                                        myDate = New DateTime(CInt(ctrlddp.txtBox.Text.Substring(0, 4)), CInt(ctrlddp.txtBox.Text.Substring(5, 2)), CInt(ctrlddp.txtBox.Text.Substring(8, 2)), thistime.Hour, thistime.Minute, thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "HHMM12" Then
                                        ' The 12-hour formats read an AM/PM selector from the
                                        ' cell's second control, where SelectedIndex 1 adds 12
                                        ' hours.
                                        Dim ccddp As Object = grid.Items(rowIndex).Cells(colIndex).Controls(1)
                                        ' Hour mod 12 makes "12" with index 0 become 0 and "12"
                                        ' with index 1 become 12, while "03" with index 1 gives
                                        ' 15.
                                        Dim myInt As Integer = CInt((CInt(ctrlddp.txtBox.Text.Substring(0, 2)) Mod 12) + IIf(ccddp.SelectedIndex = 1, 12, 0))
                                        myDate = New DateTime(thistime.Year, thistime.Month, thistime.Day, myInt, CInt(ctrlddp.txtBox.Text.Substring(3, 2)), thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "HHMM24" Then
                                        ' Hour at 0-1 and minute at 3-4. Seconds are kept from
                                        ' thistime because this format has none.
                                        myDate = New DateTime(thistime.Year, thistime.Month, thistime.Day, _
                                                 CInt(ctrlddp.txtBox.Text.Substring(0, 2)), _
                                                 CInt(ctrlddp.txtBox.Text.Substring(3, 2)), _
                                                 thistime.Second)
                                        DateWithHours = myDate
                                    ElseIf dateFormat = "HHMMSS12" Then
                                        Dim ccddp As Object = grid.Items(rowIndex).Cells(colIndex).Controls(1)
                                        Dim myInt As Integer = CInt((CInt(ctrlddp.txtBox.Text.Substring(0, 2)) Mod 12) + IIf(ccddp.SelectedIndex = 1, 12, 0))
                                        ' Seconds are read from position 6 to the end of the text.
                                        myDate = New DateTime(thistime.Year, thistime.Month, thistime.Day, _
                                                 myInt, _
                                                 CInt(ctrlddp.txtBox.Text.Substring(3, 2)), _
                                                 CInt(ctrlddp.txtBox.Text.Substring(6)))

                                        DateWithHours = myDate
                                    ElseIf dateFormat = "HHMMSS24" Then

                                        myDate = New DateTime(thistime.Year, thistime.Month, thistime.Day, _
                                                             CInt(ctrlddp.txtBox.Text.Substring(0, 2)), _
                                                             CInt(ctrlddp.txtBox.Text.Substring(3, 2)), _
                                                             CInt(ctrlddp.txtBox.Text.Substring(6)))

                                        DateWithHours = myDate
                                    End If
                                Catch ddpex As Exception

                                    ' As in the date-only kind, a failed parse writes the
                                    ' preserved value.
                                    DateWithHours = thistime
                                End Try
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = DateWithHours
                            End If
                        Catch ctrlddpex1 As Exception
                        End Try
                    ElseIf (InStr(ds.Tables(colIndex).TableName, "COMBOBOX" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrlddl As Object
                        Try
                            ' Unlike the other kinds, the combo box's text is read from the cell's
                            ' second control, Controls(1).
                            ctrlddl = grid.Items(rowIndex).Cells(colIndex).Controls(1)
                            If ctrlddl.Text = String.Empty Then
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = Convert.DBNull
                            Else
                                SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = CType(ctrlddl.Text, String)
                            End If
                        Catch ctrlddlex As Exception
                        End Try
                    ElseIf (InStr(ds.Tables(colIndex).TableName, "CHECKBOX" & GetLon(csrt, True).Text) > 0) Then
                        Dim ctrlcheck As Object
                        Try
                            ctrlcheck = grid.Items(rowIndex).Cells(colIndex).Controls(0)
                            ' Checked is always written as a Boolean. There is no DBNull branch
                            ' for this kind.
                            SourceTable.Rows(rowIndex).Item(ds.Tables(colIndex).Rows(0)("DataField")) = CType(ctrlcheck, CheckBox).Checked
                        Catch ctrlcheckex As Exception
                        End Try

                    End If
                Next

            Next
            ' After this every row's RowState is Unchanged and its original values equal the new
            ' ones, so anything that later looks for modified rows to save, such as a DataAdapter
            ' Update, finds none.
            SourceTable.AcceptChanges()
        Catch ex As Exception
        End Try
    End Sub


#End Region

#End Region

End Class

#End Region
