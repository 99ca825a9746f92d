'Stand-in for the program's sign-in page, which is not part of this code: it checks no password
'and keeps no users; it only puts the user code and HO code into the session, as the screens read them.
Partial Public Class Login
    Inherits System.Web.UI.Page

    Protected WithEvents txtUserCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHoCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSignIn As System.Web.UI.WebControls.Button
    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label

    Protected Sub btnSignIn_Click(sender As Object, e As EventArgs) Handles btnSignIn.Click
        If txtUserCode.Text.Trim() = "" Then
            lblMessage.Text = "Enter a user code."
            Return
        End If
        Session("UserCode") = txtUserCode.Text.Trim()
        Session("HoCode") = txtHoCode.Text.Trim()
        Response.Redirect("~/ItemAmendment.aspx")
    End Sub
End Class
