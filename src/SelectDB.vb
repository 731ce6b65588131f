Imports System.Data.SqlClient

Namespace Global.ZENLAVEL
    ''' <summary>
    ''' Lists the databases of the server the connection points at. DBName stays "" on Cancel or when
    ''' no database is selected; Timeout is the command timeout in seconds.
    ''' </summary>
    Public Class SelectDB
        Public DBName As String = ""
        Dim SrvConn As SqlConnection

        Public Sub New(ByVal conn As SqlConnection)
            InitializeComponent()
            SrvConn = conn
        End Sub

        Public ReadOnly Property Timeout() As Integer
            Get
                Return NumericUpDown1.Value
            End Get
        End Property

        Private Sub SelectDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' список баз сервера
            Try
                SrvConn.Open()
                Dim R As SqlDataReader = New SqlCommand("SELECT name FROM sys.databases ORDER BY name", SrvConn).ExecuteReader
                Do While R.Read
                    ListBox1.Items.Add(R.GetString(0))
                Loop
                R.Close()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                SrvConn.Close()
            End Try
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            If ListBox1.SelectedItem IsNot Nothing Then DBName = ListBox1.SelectedItem
            Me.Close()
        End Sub
    End Class
End Namespace
