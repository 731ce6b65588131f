Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs 2, 5 and 6 against the SQL Server stand-in, through the real connection dialogs.
''' </summary>
Public Class ServerTests
    Implements IClassFixture(Of StandIn)
    ReadOnly Server As StandIn
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts with an empty list of
    ''' message-box texts.
    ''' </summary>
    ReadOnly Messages As New List(Of String)

    Public Sub New(ByVal Server As StandIn)
        Me.Server = Server
    End Sub

    Function Connected(ByVal F As Global.SQLBatch.SQLBatch) As Boolean
        ' SQLExec returns whether "SELECT 1" ran on the form's current connection. It serves as a
        ' probe for being connected.
        Return F.SQLExec("SELECT 1", "")
    End Function

    <Fact>
    Public Sub ConnectOpensTheChosenDatabase()
        Dim Db As String = Server.NewDb("connect")
        Using F = Open(Login(Server, StandIn.Password, Db, Messages), "SELECT 1" & vbLf & "GO" & vbLf)
            Assert.Contains("Initial Catalog=" & Db & ";", F.ToolStripTextBox1.Text)
            Assert.True(Connected(F))
            Assert.Empty(Messages)
            ' no database chosen leaves the connection as it was
            Answering(Login(Server, StandIn.Password, Nothing, Messages), AddressOf F.ToolStripButton3.PerformClick)
            Assert.DoesNotContain("Initial Catalog", F.ToolStripTextBox1.Text)
            Assert.True(Connected(F))
            ' Cancel in ServerConnect empties the box
            Answering(AddressOf Cancel, AddressOf F.ToolStripButton3.PerformClick)
            Assert.Equal("", F.ToolStripTextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AFailedConnectShowsTheReasonAndLeavesNoConnection()
        Dim Db As String = Server.NewDb("gone")
        Using F = Open(Login(Server, "wrong", Db, Messages), "SELECT 1" & vbLf & "GO" & vbLf)
            Assert.StartsWith("Login failed for user 'sa'.", Assert.Single(Messages))
            Assert.False(Connected(F))
            ' the database is listed, then gone when the form opens it
            Dim Answer As Action(Of Form) = Login(Server, StandIn.Password, Db, Messages)
            Answering(Sub(D As Form)
                          ' SelectDB's Load has already listed "gone" by the time the dialog
                          ' shows. The file is removed before the choice is confirmed, so the
                          ' later login to it fails.
                          If TypeOf D Is ZENLAVEL.SelectDB Then File.Delete(Path.Combine(Server.Folder, Db & ".db"))
                          Answer(D)
                      End Sub, AddressOf F.ToolStripButton3.PerformClick)
            ' Index 1, because index 0 still holds the wrong-password message from the first
            ' connect.
            Assert.StartsWith("Ошибка коннекта к базе" & vbCrLf & "Cannot open database ""gone""", Messages(1))
            Assert.False(Connected(F))
        End Using
    End Sub

    <Fact>
    Public Sub RunCurrentMarksTheBatchAndMovesOn()
        ' The second batch fails because its table does not exist. The failure lets the test check
        ' that running still moves on past an error.
        Using F = Open(Login(Server, StandIn.Password, Server.NewDb("current"), Messages),
                       "CREATE TABLE r (id int)" & vbLf & "GO" & vbLf & "INSERT INTO nosuch VALUES (1)" & vbLf & "GO" & vbLf & "SELECT 1" & vbLf & "GO" & vbLf)
            Dim B As TreeNodeCollection = F.TreeView1.Nodes(0).Nodes
            Dim Res = Function(N As TreeNode) DirectCast(N.Tag, StringDictionary)("res")
            ' nothing selected: the first batch of the first file
            F.ToolStripButton1.PerformClick()
            ' Success stores this text as the result, sets i3.ico and selects the next batch.
            Assert.Equal("Command(s) completed successfully.", Res(B(0)))
            Assert.Equal("i3.ico", B(0).ImageKey)
            Assert.Same(B(1), F.TreeView1.SelectedNode)
            F.ToolStripButton1.PerformClick()
            Assert.Contains("no such table: nosuch", Res(B(1)))
            Assert.Equal("i4.ico", B(1).ImageKey)
            Assert.Same(B(2), F.TreeView1.SelectedNode)
            ' the lower box shows the result of the selected batch; the edited text is what runs
            F.TreeView1.SelectedNode = B(1)
            Assert.Equal(Res(B(1)), F.TextBox1.Text)
            ' Replacing the box text changes what runs. The edited INSERT succeeds because batch 0
            ' created r, so B(1) turns to i3.ico.
            F.RichTextBox1.Text = "INSERT INTO r VALUES (1)"
            F.ToolStripButton1.PerformClick()
            Assert.Equal("i3.ico", B(1).ImageKey)
        End Using
    End Sub

    <Fact>
    Public Sub GoRunsTheSelectedBatchAndEveryLaterOneAcrossFiles()
        Using F = Open(Login(Server, StandIn.Password, Server.NewDb("all"), Messages),
                       "SELECT * FROM nosuch" & vbLf & "GO" & vbLf & "CREATE TABLE g (id int)" & vbLf & "GO" & vbLf,
                       "INSERT INTO g VALUES (1)" & vbLf & "GO" & vbLf & "SELECT * FROM nosuch" & vbLf & "GO" & vbLf & "INSERT INTO g VALUES (2)" & vbLf & "GO" & vbLf)
            Dim First As TreeNodeCollection = F.TreeView1.Nodes(0).Nodes
            Dim Second As TreeNodeCollection = F.TreeView1.Nodes(1).Nodes
            ' Starting at First(1) leaves First(0), the failing SELECT, unrun with its i5.ico.
            F.TreeView1.SelectedNode = First(1)
            F.GO.PerformClick()
            ' The failure in Second(1) does not stop Second(2). The run crosses from the first
            ' file into the second.
            Assert.Equal({"i5.ico", "i3.ico", "i3.ico", "i4.ico", "i3.ico"},
                         {First(0).ImageKey, First(1).ImageKey, Second(0).ImageKey, Second(1).ImageKey, Second(2).ImageKey})
            ' The lower box ends up showing a success text after the run.
            Assert.Equal("Command(s) completed successfully.", F.TextBox1.Text)
        End Using
    End Sub
End Class
