''' <summary>
''' Shared helpers that run caller-supplied SQL text against the MySqlCon connection and reduce the
''' result to a string, a row count or a status code, plus a menu link shown only after login.
''' </summary>
Public Class myDataClass

    Public Shared ConStr As String = ConfigurationManager.ConnectionStrings("MySqlCon").ConnectionString

    Public Function DynamicMenuList(ByVal mLogin As Object) As String
        If (mLogin = True) Then Return "<a href=""changepwd.aspx"">Change Password</a>"
        Return ""
    End Function

    Public Function Return_Scalar(ByVal MySqlInf As String) As String
        ' A NULL or missing scalar becomes an empty string through Convert.ToString.
        Return Convert.ToString(MySqlHelper.ExecuteScalar(ConStr, MySqlInf))
    End Function

    Public Function DuplicateChecking(ByVal MySqlInf As String) As Integer
        Return MySqlHelper.ExecuteDataset(ConStr, MySqlInf).Tables(0).Rows.Count
    End Function

    Public Function Data_Process(ByVal MySqlInf As String) As Integer
        Try
            MySqlHelper.ExecuteNonQuery(ConStr, MySqlInf)
            Return 0
        Catch
            ' The exception is discarded, so callers see only 0 for success and 1 for failure.
            Return 1
        End Try
    End Function

End Class
