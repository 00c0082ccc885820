' Pick.aspx: the popup of the TextEdit and ComboBox columns. Choosing a value hands it, with
' its text, back to the opener.
Public Class PickPage
    Inherits Page

    Friend Shared Function Cities() As ListItem()
        Return New ListItem() {New ListItem("Paris", "1"), New ListItem("Rome", "2"), New ListItem("Oslo", "3")}
    End Function

    Protected WithEvents Values As ListBox

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not IsPostBack Then Values.Items.AddRange(Cities)
    End Sub

    Private Sub Values_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Values.SelectedIndexChanged
        Response.Write(New CommandService().ValueChanged(Values.SelectedValue, Values.SelectedItem.Text))
    End Sub

End Class
