Imports System.Data.SqlClient

Namespace Global.ZENLAVEL
    ''' <summary>
    ''' Asks for the server, the login and the password. ServerConn stays Nothing on Cancel. It is not
    ''' opened here, because an opened SqlConnection no longer returns the password in its
    ''' ConnectionString, and SQLBatch copies that string for its own connection.
    ''' </summary>
    Public Class ServerConnect
        Public ServerConn As SqlConnection

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            Dim SB As New SqlConnectionStringBuilder
            SB.DataSource = TextBox1.Text
            SB.UserID = TextBox2.Text
            SB.Password = TextBox3.Text
            ServerConn = New SqlConnection(SB.ConnectionString)
            Me.Close()
        End Sub
    End Class
End Namespace
