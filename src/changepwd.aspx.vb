Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports MySql.Data.MySqlClient

''' <summary>
''' Lets a logged-in user replace their password in the usermast table. Each request first sends
''' users without a Login session flag to the login page, copies the user code, type and name from
''' session into public fields, and fills the code and name boxes from them. On submit, the page
''' validators must pass, then UpdateStatus checks that the current password in TextBox3 matches the
''' stored one before the new password from TextBox4 is written. Values put into SQL text pass
''' through EscapeSql. Results and errors are shown in lblMsg.
''' </summary>
Public Class _changepwd
    Inherits System.Web.UI.Page

    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator01 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TextBox5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CompareValidator1 As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ValidationSummary01 As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents cmdSubmit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents cmdCancel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim MySqlCmd As MySqlCommand
    Dim MySqlInf As String
    Dim mErrorNo As Integer
    Dim MyDataView As DataView
    Dim objDataClass As New myDataClass

    Public mpassUserType, mPassUserCode, mpassUesrName As String
    Public mUserPanel As String

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect with one argument ends the response, so no later code runs for users
        ' who are not logged in. The page remembers itself in mLastLink beforehand.
        If (Session("Login") = False) Then
            Session("mLastLink") = "changepwd.aspx"
            Response.Redirect("Login.aspx")
        End If
        Title = "::CSE:: Change Password"

        mUserPanel = objDataClass.DynamicMenuList(Session("Login"))
        Set_Variable()
        If (Page.IsPostBack = False) Then
            Reset_Text()
            lblMsg.Text = ""
        End If
        ' Set_Text runs on postbacks too and before click handlers. This overwrites TextBox1 with
        ' the session user code, so the update always targets the session user whatever was
        ' posted.
        Set_Text()

    End Sub

    Protected Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click

        Try

            lblMsg.Text = ""
            ' AndAlso skips the password check when a validator fails. When UpdateStatus fails, it
            ' has already written its own message to lblMsg.
            If (Page.IsValid AndAlso UpdateStatus()) Then
                If (TextBox1.Text = "") Then Return
                MySqlInf = "Update usermast set UserPass = '" & EscapeSql(TextBox4.Text) & "' where UserCode = '" & EscapeSql(TextBox1.Text) & "'"
                mErrorNo = objDataClass.Data_Process(MySqlInf)
                If (mErrorNo = 0) Then
                    lblMsg.Text = "Update Successfully"
                Else
                    lblMsg.Text = "Updation Failed"
                End If
            End If
            ' Reached on every path except the early return above, so the password boxes are
            ' cleared whether the update succeeded, failed or was refused.
            Reset_Text()
        Catch
            lblMsg.Text = "Record Update Operation - Error:" & Err().Description
        End Try

    End Sub

    Private Sub Reset_Text()
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox3.Focus()
    End Sub

    Private Sub Set_Text()
        TextBox1.Text = mPassUserCode
        TextBox2.Text = objDataClass.Return_Scalar("select UserName from usermast where UserCode='" & EscapeSql(mPassUserCode) & "'")
        TextBox3.Focus()
    End Sub

    Private Function UpdateStatus() As Boolean

        Dim mErrorNo As Integer

        Try
            UpdateStatus = False

            mErrorNo = objDataClass.DuplicateChecking("select UserName from usermast where UserCode='" & EscapeSql(mPassUserCode) & "' and UserPass = '" & EscapeSql(TextBox3.Text) & "'")
            ' Any result other than exactly 1 counts as a failed match, including no rows and
            ' several rows.
            If (mErrorNo <> 1) Then
                lblMsg.Text = "Wrong Password, Please Try Again!"
                TextBox3.Focus()
                Return False
            End If

            UpdateStatus = True
        Catch
            UpdateStatus = False
            ' Rethrowing passes database errors to the Catch in cmdSubmit_Click, which shows their
            ' description.
            Throw
        End Try

    End Function

    Private Function EscapeSql(ByVal value As String) As String
        ' A missing session value becomes an empty string instead of raising an error inside the
        ' query builders.
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(value)
    End Function

    Protected Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        lblMsg.Text = ""
        Reset_Text()

    End Sub

    Public Sub Set_Variable()

        mpassUserType = Session("mpassUserType")
        mPassUserCode = Session("mPassUserCode")
        mpassUesrName = Session("mpassUesrName")

    End Sub

End Class
