Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs 1, 3 and 4: loading the scripts, viewing a batch and editing it, with no server (the
''' connection dialogs are cancelled).
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' Reads the "raw" entry of the StringDictionary that a batch node carries in its Tag. The
    ''' harness writes scripts with Environment.NewLine, so every expected raw text below uses it
    ''' too.
    ''' </summary>
    Shared Function Raw(ByVal Node As TreeNode) As String
        Return DirectCast(Node.Tag, StringDictionary)("raw")
    End Function

    <Fact>
    Public Sub LoadSplitsScriptsAtGoLinesAndNumbersOnAcrossFiles()
        ' In the first script, "go" and "GO " (trailing space) stay inside the second batch, and
        ' only the bare "GO" lines split it. Nothing follows the last GO, so no empty third batch
        ' is made. The second script ends without GO, yet its tail still becomes a batch with a
        ' line break added.
        Using F = Open(AddressOf Cancel, "CREATE TABLE t1 (id int)\nGO\nSELECT 1 AS one\ngo\nGO \nGO\n".Replace("\n", vbLf),
                       "INSERT INTO t1 VALUES (1)\nGO\nDROP TABLE t2 -- no GO".Replace("\n", vbLf))
            Dim N As TreeNodeCollection = F.TreeView1.Nodes
            Assert.Equal(2, N.Count)
            ' Node text is a three-digit sequence number, a colon and the batch name. "1" is the
            ' name of "SELECT 1 AS one" because SELECT is reserved and "1" is not. Numbering
            ' carries on into the second file as 003 and 004.
            Assert.Equal({"001:t1", "002:1"}, N(0).Nodes.Cast(Of TreeNode).Select(Function(B) B.Text))
            Assert.Equal("CREATE TABLE t1 (id int)" & Environment.NewLine, Raw(N(0).Nodes(0)))
            Assert.Equal(String.Join(Environment.NewLine, "SELECT 1 AS one", "go", "GO ", ""), Raw(N(0).Nodes(1)))
            ' text after the last GO is the file's last batch
            Assert.Equal({"003:t1", "004:t2"}, N(1).Nodes.Cast(Of TreeNode).Select(Function(B) B.Text))
            Assert.Equal("DROP TABLE t2 -- no GO" & Environment.NewLine, Raw(N(1).Nodes(1)))
        End Using
    End Sub

    <Fact>
    Public Sub BatchNameIsTheFirstWordThatIsNotReserved()
        Using F As New Global.SQLBatch.SQLBatch
            ' Keywords match in any case. The line break between "v1" and "AS" is dropped rather
            ' than treated as a separator, so the two words join into one name.
            Assert.Equal("v1AS", F.GetBatchName("create View v1" & vbCrLf & "AS"))
            Assert.Equal("dbo.t", F.GetBatchName("DROP TABLE dbo.t"))
            ' A batch made only of reserved words has no name, so Nothing is expected.
            Assert.Null(F.GetBatchName("SELECT NULL"))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingABatchShowsItColouredAndCachesTheColours()
        ' One line holds a function call, a string literal with a space, and a comment that
        ' contains a keyword. The next line holds the TABLE keyword and a type name.
        Dim Sql As String = "SELECT LEN('a b') FROM t -- select" & vbLf & "CREATE TABLE t2 (v varchar (9))" & vbLf
        Using F = Open(AddressOf Cancel, Sql & "GO" & vbLf)
            Dim Node As TreeNode = F.TreeView1.Nodes(0).Nodes(0)
            F.TreeView1.SelectedNode = Node
            Assert.Equal(Sql, F.RichTextBox1.Text)
            Dim Tag As StringDictionary = Node.Tag
            Assert.NotNull(Tag("rtf"))
            ' Read the cached colours in a box of their own: a selection in the form's box is painted.
            Using Box As New RichTextBox
                Box.Rtf = Tag("rtf")
                Dim ColourOf = Function(Word As String) As Integer
                                   ' IndexOf finds the first match. "SELECT" lands at offset 0,
                                   ' not inside the lowercase comment, and "t2" is found only in
                                   ' the second line.
                                   Box.Select(Sql.IndexOf(Word), Word.Length)
                                   Return Box.SelectionColor.ToArgb
                               End Function
                Assert.Equal(Color.Blue.ToArgb, ColourOf("SELECT"))
                Assert.Equal(Color.Magenta.ToArgb, ColourOf("LEN"))
                Assert.Equal(Color.Brown.ToArgb, ColourOf("'a b'"))
                ' The keyword inside the comment takes the comment's green, not the keyword blue.
                Assert.Equal(Color.Green.ToArgb, ColourOf("-- select"))
                Assert.Equal(Color.BlueViolet.ToArgb, ColourOf("TABLE"))
                Assert.Equal(Color.BlueViolet.ToArgb, ColourOf("varchar"))
                Assert.Equal(Color.Black.ToArgb, ColourOf("t2"))
            End Using
            ' reselecting shows the cache, not the raw text
            Tag("raw") = "changed"
            ' A fake result lets the check below show that the lower box reads the "res" entry.
            Tag("res") = "last result"
            ' Selecting the file node first makes the return to Node a real selection change.
            F.TreeView1.SelectedNode = F.TreeView1.Nodes(0)
            F.TreeView1.SelectedNode = Node
            ' The box shows Sql and not "changed", so a reselected batch is drawn from the cached
            ' "rtf", not re-coloured from "raw".
            Assert.Equal(Sql.TrimEnd, F.RichTextBox1.Text.TrimEnd)
            Assert.Equal("last result", F.TextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AnEditMarksTheBatchAndSurvivesReselection()
        Using F = Open(AddressOf Cancel, "SELECT 1" & vbLf & "GO" & vbLf & "SELECT 2" & vbLf & "GO" & vbLf)
            Dim Node As TreeNode = F.TreeView1.Nodes(0).Nodes(0)
            F.TreeView1.SelectedNode = Node
            ' "SELECT" is the first six characters. Selected text in the form's box shows yellow
            ' behind red bold.
            F.RichTextBox1.Select(0, 6)
            Assert.Equal(Color.Yellow.ToArgb, F.RichTextBox1.SelectionBackColor.ToArgb)
            Assert.Equal(Color.Red.ToArgb, F.RichTextBox1.SelectionColor.ToArgb)
            Assert.True(F.RichTextBox1.SelectionFont.Bold)
            F.RichTextBox1.Select(F.RichTextBox1.TextLength, 0)
            F.RichTextBox1.SelectedText = "0"
            ' Typing one character switches the edited batch to i6.ico. Its untouched sibling
            ' keeps i5.ico, the icon a loaded, unrun batch shows.
            Assert.Equal("i6.ico", Node.ImageKey)
            Assert.Equal("i5.ico", F.TreeView1.Nodes(0).Nodes(1).ImageKey)
            F.TreeView1.SelectedNode = F.TreeView1.Nodes(0).Nodes(1)
            F.TreeView1.SelectedNode = Node
            ' After moving away and back, the box still shows the edit, not the batch's loaded
            ' text.
            Assert.Equal("SELECT 1" & vbLf & "0", F.RichTextBox1.Text.TrimEnd())
        End Using
    End Sub
End Class
