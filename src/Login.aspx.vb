''' <summary>
''' Authenticates a user by looking up a usermast row whose code and password both match the two
''' text boxes. On a match it records the user's code, type and name in session state and redirects.
''' </summary>
Public Class _Login
    Inherits System.Web.UI.Page

    Protected WithEvents TextBox1 As TextBox
    Protected WithEvents TextBox2 As TextBox
    Protected WithEvents lblMsg As Label
    Protected WithEvents cmdLogin As Button

    Protected Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogin.Click

        Dim MyDataRow As DataRow = MySqlHelper.ExecuteDataRow(myDataClass.ConStr, "select UserCode, UserName, UserType from usermast where UserCode = @code and UserPass = @pass", New MySqlParameter("@code", TextBox1.Text), New MySqlParameter("@pass", TextBox2.Text))
        ' An empty password is refused even when a row matched.
        If (MyDataRow Is Nothing Or TextBox2.Text = "") Then
            lblMsg.Text = "Wrong User Code or Password"
            Return
        End If
        Session("Login") = True
        Session("mPassUserCode") = MyDataRow("UserCode")
        Session("mpassUserType") = MyDataRow("UserType")
        Session("mpassUesrName") = MyDataRow("UserName")
        ' Returns to the session's mLastLink when it is set, otherwise to changepwd.aspx.
        Response.Redirect(If(Session("mLastLink"), "changepwd.aspx"))

    End Sub

End Class
