' The page behind DatePickerObject.aspx, the calendar that DatePickerColumn's button opens.
' Choosing a date writes CommandService.TextChanged, which hands the date to the opener and
' closes the dialog.
Public Class DatePickerObject
    Inherits Page

    Protected WithEvents Calendar1 As Calendar

    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Calendar1.SelectionChanged
        Response.Write(New CommandService().TextChanged(Calendar1.SelectedDate))
    End Sub

End Class
