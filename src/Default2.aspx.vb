' Shows the session's UserID value in Label1 each time the page loads.
Partial Class Default2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Label1.Text = Session("UserID")
    End Sub
End Class
