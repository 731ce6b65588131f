' Loads every .sql script in the application folder into a tree, with one child node per batch
' split at GO lines, and lets the user view, edit and run those batches against a chosen SQL
' Server database. Each batch node's Tag is a StringDictionary that holds its raw text, its cached
' highlighted RTF and its last run result, so selecting, editing and executing all read and write
' the same per-node record. Selecting a node loads its text into the editor. Execution then runs
' whatever the editor holds through one shared connection and command. The Format flag marks
' editor changes made by code, so the selection and text-change handlers ignore them.
Imports System.Data.SqlClient
Imports ZENLAVEL

Public Class SQLBatch
    ''' <summary>
    ''' One connection and one command serve the whole form: ToolStripButton3_Click opens and
    ''' attaches them, SQLExec reuses the command, and closing the form closes the connection.
    ''' </summary>
    Dim CN As New SqlConnection
    Dim CMD As New SqlCommand
    ''' <summary>
    ''' True while TreeView1_AfterSelect fills and colors the editor; while it is set, the
    ''' SelectionChanged and TextChanged handlers do nothing, so the coloring's own Select calls are
    ''' not turned into yellow highlight and the node is not marked as edited.
    ''' </summary>
    Dim Format As Boolean = False
    ''' <summary>
    ''' Words colored blue by MarkKey; GetBatchName also skips these, compared case-insensitively,
    ''' when it picks a batch's display name.
    ''' </summary>
    Dim SQLReserved() As String = {"ADD", "ALL", "ALTER", "AND", "ANY", "AS", "ASC", "AUTHORIZATION", "BACKUP", "BEGIN", "BETWEEN", "BREAK", "BROWSE", "BULK", "BY", "CASCADE", "CASE", "CHECK", "CHECKPOINT", "CLOSE", "CLUSTERED", "COALESCE", "COLLATE", "COLUMN", "COMMIT", "COMPUTE", "CONSTRAINT", "CONTAINS", "CONTAINSTABLE", "CONTINUE", "CONVERT", "CREATE", "CROSS", "CURRENT", "CURRENT_DATE", "CURRENT_TIME", "CURRENT_TIMESTAMP", "CURRENT_USER", "CURSOR", "DATABASE", "DBCC", "DEALLOCATE", "DECLARE", "DEFAULT", "DELETE", "DENY", "DESC", "DISK", "DISTINCT", "DISTRIBUTED", "DOUBLE", "DROP", "DUMMY", "DUMP", "ELSE", "END", "ERRLVL", "ESCAPE", "EXCEPT", "EXEC", "EXECUTE", "EXISTS", "EXIT", "FETCH", "FILE", "FILLFACTOR", "FOR", "FOREIGN", "FREETEXT", "FREETEXTTABLE", "FROM", "FULL", "FUNCTION", "GOTO", "GRANT", "GROUP", "HAVING", "HOLDLOCK", "IDENTITY", "IDENTITY_INSERT", "IDENTITYCOL", "IF", "IN", "INDEX", "INNER", "INSERT", "INTERSECT", "INTO", "IS", "JOIN", "KEY", "KILL", "LEFT", "LIKE", "LINENO", "LOAD", "NATIONAL", "NOCHECK", "NONCLUSTERED", "NOT", "NULL", "NULLIF", "OF", "OFF", "OFFSETS", "ON", "OPEN", "OPENDATASOURCE", "OPENQUERY", "OPENROWSET", "OPENXML", "OPTION", "OR", "ORDER", "OUTER", "OVER", "PERCENT", "PLAN", "PRECISION", "PRIMARY", "PRINT", "PROC", "PROCEDURE", "PUBLIC", "RAISERROR", "READ", "READTEXT", "RECONFIGURE", "REFERENCES", "REPLICATION", "RESTORE", "RESTRICT", "RETURN", "REVOKE", "RIGHT", "ROLLBACK", "ROWCOUNT", "ROWGUIDCOL", "RULE", "SAVE", "SCHEMA", "SELECT", "SESSION_USER", "SET", "SETUSER", "SHUTDOWN", "SOME", "STATISTICS", "SYSTEM_USER", "TABLE", "TEXTSIZE", "THEN", "TO", "TOP", "TRAN", "TRANSACTION", "TRIGGER", "TRUNCATE", "TSEQUAL", "UNION", "UNIQUE", "UPDATE", "UPDATETEXT", "USE", "USER", "VALUES", "VARYING", "VIEW", "WAITFOR", "WHEN", "WHERE", "WHILE", "WITH", "WRITETEXT"}
    Dim SQLDataType() As String = {"bigint", "binary", "bit", "char", "cursor", "datetime", "decimal", "float", "image", "int", "money", "nchar", "ntext", "numeric", "nvarchar", "real", "smalldatetime", "smallint", "smallmoney", "sql_variant", "table", "text", "timestamp", "tinyint", "uniqueidentifier", "varbinary", "varchar", "xml"}
    Dim SQLFunction() As String = {"@@TIMETICKS", "@@TOTAL_ERRORS", "@@TOTAL_READ", "@@TOTAL_WRITE", "@@TRANCOUNT", "@@VERSION", "ABS", "ACOS", "APP_NAME", "ASCII", "ASIN", "ASSEMBLYPROPERTY", "ATAN", "ATN2", "AVG", "CASEexpression", "CASTandCONVERT", "CEILING", "CHAR", "CHARINDEX", "CHECKSUM_AGG", "COALESCE", "COL_LENGTH", "COL_NAME", "COLLATIONPROPERTY", "COLUMNPROPERTY", "COLUMNS_UPDATED", "CONTAINSTABLE", "COS", "COT", "COUNT", "COUNT_BIG", "CURRENT_TIMESTAMP", "CURRENT_USER", "CURRENT_USER", "CURSOR_STATUS", "DATABASEPROPERTY", "DATABASEPROPERTYEX", "DATALENGTH", "DATEADD", "DATEDIFF", "DATENAME", "DATEPART", "DAY", "DB_ID", "DB_NAME", "DEGREES", "DENSE_RANK", "DIFFERENCE", "ERROR_LINE", "ERROR_MESSAGE", "ERROR_NUMBER", "ERROR_PROCEDURE", "ERROR_SEVERITY", "ERROR_STATE", "EXP", "FILE_ID", "FILE_IDEX", "FILE_NAME", "FILEGROUP_ID", "FILEGROUP_NAME", "FILEGROUPPROPERTY", "FILEPROPERTY", "FLOOR", "fn_helpcollations", "fn_listextendedproperty", "fn_servershareddrives", "fn_virtualfilestats", "fn_virtualfilestats", "FORMATMESSAGE", "FREETEXTTABLE", "FULLTEXTCATALOGPROPERTY", "FULLTEXTSERVICEPROPERTY", "GETANSINULL", "GETDATE", "GETUTCDATE", "GROUPING", "Has_Perms_By_Name", "HOST_ID", "HOST_NAME", "IDENT_CURRENT", "IDENT_INCR", "IDENT_SEED", "IDENTITY(Function)", "INDEX_COL", "INDEXKEY_PROPERTY", "INDEXPROPERTY", "IS_MEMBER", "IS_SRVROLEMEMBER", "ISDATE", "ISNULL", "ISNUMERIC", "LEFT", "LEN", "LOG", "LOG10", "LOWER", "LTRIM", "MAX", "MIN", "MONTH", "NCHAR", "NEWID", "NTILE", "NULLIF", "OBJECT_ID", "OBJECT_NAME", "OBJECTPROPERTY", "OBJECTPROPERTYEX", "OPENDATASOURCE", "OPENQUERY", "OPENROWSET", "OPENXML", "ORIGINAL_LOGIN", "PARSENAME", "PATINDEX", "PATINDEX", "PERMISSIONS", "PI", "POWER", "QUOTENAME", "RADIANS", "RAND", "RANK", "REPLACE", "REPLICATE", "REVERSE", "RIGHT", "ROUND", "ROW_NUMBER", "ROWCOUNT_BIG", "RTRIM", "SCHEMA_ID", "SCHEMA_NAME", "SCOPE_IDENTITY", "SERVERPROPERTY", "SESSION_USER", "SESSION_USER", "SESSIONPROPERTY", "SETUSER", "SIGN", "SIN", "SOUNDEX", "SPACE", "SQL_VARIANT_PROPERTY", "SQRT", "SQUARE", "STATS_DATE", "STDEV", "STDEVP", "STR", "STUFF", "SUBSTRING", "SUM", "SUSER_ID", "SUSER_NAME", "SUSER_SID", "SUSER_SNAME", "sys.dm_db_index_physical_stats", "sys.fn_builtin_permissions", "SYSTEM_USER", "SYSTEM_USER", "TAN", "TEXTPTR", "TEXTVALID", "TYPE_ID", "TYPE_NAME", "TYPEPROPERTY", "UNICODE", "UPDATE()", "UPPER", "USER_ID", "USER_NAME", "USER_NAME", "VAR", "VARP", "XACT_STATE", "YEAR"}
    Private Sub SQLBatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RichTextBox1.Font = New Font("Courier", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        RichTextBox1.ForeColor = Color.Black
        My.Application.DoEvents()

        ' загрузка файлов
        Dim Tag1 As System.Collections.Specialized.StringDictionary
        Dim SB As System.Text.StringBuilder
        Dim SR As System.IO.StreamReader
        Dim Node1, BNode As System.Windows.Forms.TreeNode
        Dim S1, S2 As String
        ' Batch counter shared across all files and never reset per file, so the three-digit
        ' prefix keeps rising: after five batches in the first file, the next file's first batch
        ' is 006.
        Dim k As Integer = 1
        ' Each .sql file in the application's own folder becomes a top-level node keyed by its
        ' file name.
        For Each fname As System.IO.FileInfo In New System.IO.DirectoryInfo(My.Application.Info.DirectoryPath).GetFiles("*.sql")
            Node1 = TreeView1.Nodes.Add(fname.Name, fname.Name, "i1.ico", "i2.ico")
            SR = fname.OpenText
            SB = New System.Text.StringBuilder
            Do Until SR.EndOfStream
                S1 = SR.ReadLine
                ' Only a line that is exactly GO, upper case with no spaces, acts as a separator
                ' and is dropped; a lower-case go or a padded GO stays in the batch text.
                If S1 <> "GO" Then SB.AppendLine(S1)
                ' The end of the file ends the last batch too, unless only blank lines are left.
                If S1 = "GO" OrElse (SR.EndOfStream AndAlso SB.ToString.Trim <> "") Then
                    ' StringDictionary stores keys lower-cased, which is why the Raw entry added
                    ' here can be read back later as raw. Two GO lines in a row still yield a
                    ' batch, with empty text.
                    Tag1 = New System.Collections.Specialized.StringDictionary
                    Tag1.Add("Raw", SB.ToString)
                    ' Example: if the third batch starts with CREATE TABLE Orders (, its node is
                    ' named 003:Orders.
                    S2 = k.ToString("D3") + ":" + GetBatchName(SB.ToString)
                    BNode = Node1.Nodes.Add(S2, S2, "i5.ico", "i0.ico")
                    BNode.Tag = Tag1
                    SB.Length = 0
                    k += 1
                End If
            Loop
            SR.Close()
        Next

        ' Showing the form first leaves it visible behind the connection dialogs that open next.
        Me.Show()
        My.Application.DoEvents()
        'открытыем выбор базы
        ToolStripButton3_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Wired to ToolStripButton3, and also called from SQLBatch_Load with Nothing arguments, which
    ''' it never reads.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' установка коннекта
        Dim W As New ServerConnect
        W.ShowDialog()

        ' If the dialog yields no connection, only the text box is cleared; any connection opened
        ' earlier stays open and in use.
        If W.ServerConn IsNot Nothing Then
            ToolStripTextBox1.Text = W.ServerConn.ConnectionString
            Dim Db As New SelectDB(W.ServerConn)
            Db.ShowDialog()
            If Db.DBName <> "" Then
                ' The database chosen in SelectDB is appended to the server's connection string,
                ' and the combined text becomes the connection string.
                ToolStripTextBox1.Text &= ";Initial Catalog=" & Db.DBName & ";"
                ' устанавка коннекта
                Try
                    ' The connection must be closed before its connection string can be changed,
                    ' so the same object can be pointed at another database.
                    If CN.State = ConnectionState.Open Then CN.Close()
                    CN.ConnectionString = ToolStripTextBox1.Text
                    CN.Open()
                    CMD.Connection = CN
                    ' This timeout, taken from the SelectDB dialog, applies to every batch run
                    ' afterwards.
                    CMD.CommandTimeout = Db.Timeout
                Catch ex As Exception
                    MsgBox("Ошибка коннекта к базе" & vbCrLf & ex.Message)
                End Try
            End If
        Else
            ToolStripTextBox1.Text = ""
        End If
    End Sub

    Private Sub SQLBatch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CN.Close()
    End Sub

    ''' <summary>
    ''' Runs sql on the shared command and reports success through the return value. On failure it
    ''' puts the exception message in Err1; on success Err1 is left untouched. A command with no
    ''' open connection fails here instead of throwing.
    ''' </summary>
    Friend Function SQLExec(ByVal sql As String, ByRef Err1 As String) As Boolean
        Try
            CMD.CommandText = sql
            CMD.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Err1 = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs from the selected node to the end of the tree.
    ''' </summary>
    Private Sub GO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GO.Click
        ExecBatch(True)
    End Sub

    ''' <summary>
    ''' Runs only the selected batch, then moves the selection on.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ExecBatch(False)
    End Sub
    ''' <summary>
    ''' Walks every batch node in tree order. The flag current turns true at the selected node and
    ''' stays true across later files, so with Packet every batch from there to the end runs, and
    ''' without it only the first one does. If a file node is selected, its batches run; with
    ''' nothing selected, the run starts at the first file.
    ''' </summary>
    Private Sub ExecBatch(ByVal Packet As Boolean)
        ' выполнение 
        Dim current As Boolean = False
        My.Application.DoEvents()
        If TreeView1.Nodes.Count = 0 Then Return
        Dim FullPath As String = TreeView1.Nodes(0).FullPath

        If TreeView1.SelectedNode IsNot Nothing Then FullPath = TreeView1.SelectedNode.FullPath

        For Each Node0 As TreeNode In TreeView1.Nodes
            If Node0.FullPath = FullPath Then current = True

            For Each Node1 As TreeNode In Node0.Nodes
                If Node1.FullPath = FullPath Or current Then
                    current = True
                    ' Selecting the node raises TreeView1_AfterSelect, which loads that batch's
                    ' text into the editor; the command executed next is the editor's text, so
                    ' edits to a batch are what gets run.
                    TreeView1.SelectedNode = Node1
                    Dim Err1 As String = ""
                    Cursor = Cursors.WaitCursor
                    If SQLExec(RichTextBox1.Text, Err1) = True Then
                        TextBox1.Text = "Command(s) completed successfully."
                        TreeView1.SelectedNode.ImageKey = "i3.ico"
                    Else
                        TextBox1.Text = Err1
                        TreeView1.SelectedNode.ImageKey = "i4.ico"
                    End If
                    ' The icon records the outcome (i3 success, i4 failure). The message is stored
                    ' under res so that TreeView1_AfterSelect can show it again when the node is
                    ' revisited.
                    DirectCast(TreeView1.SelectedNode.Tag, System.Collections.Specialized.StringDictionary).Item("res") = TextBox1.Text
                    Cursor = Cursors.Arrow
                    If Packet = False Then
                        ' Moves to the next batch in the same file, or clears the selection after
                        ' the file's last batch, so repeated clicks step through the file.
                        TreeView1.SelectedNode = TreeView1.SelectedNode.NextNode
                        Return
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Raised so that the Select calls made by the coloring passes below are not treated as
        ' user actions.
        Format = True
        RichTextBox1.Clear()
        ' Only batch nodes, at level 1, carry text; selecting a file node leaves the editor empty.
        If e.Node.Level = 1 Then
            If e.Node.Tag IsNot Nothing Then
                ' res is absent until the batch has run, so the result box shows blank until then.
                TextBox1.Text = DirectCast(e.Node.Tag, System.Collections.Specialized.StringDictionary).Item("res")
                ' The first visit colors the raw text and caches the result under rtf. Later
                ' visits reuse that cache, which also holds any edits saved by
                ' RichTextBox1_TextChanged.
                If DirectCast(e.Node.Tag, System.Collections.Specialized.StringDictionary).Item("rtf") Is Nothing Then
                    Cursor = Cursors.WaitCursor
                    RichTextBox1.Enabled = False
                    ' выводим код
                    RichTextBox1.AppendText(DirectCast(e.Node.Tag, System.Collections.Specialized.StringDictionary).Item("raw"))
                    ' Order matters: later passes recolor over earlier ones, so keywords inside
                    ' quotes end up brown and everything after -- ends up green, quotes included.
                    MarkKey(SQLReserved, Color.Blue)
                    MarkKey(SQLDataType, Color.BlueViolet)
                    MarkKey(SQLFunction, Color.Magenta)
                    MarkString(Color.Brown)
                    MarkComment(Color.Green)
                    RichTextBox1.Enabled = True
                    Cursor = Cursors.Arrow
                    DirectCast(e.Node.Tag, System.Collections.Specialized.StringDictionary).Item("rtf") = RichTextBox1.Rtf
                Else
                    'форматированный текст
                    RichTextBox1.Rtf = DirectCast(e.Node.Tag, System.Collections.Specialized.StringDictionary).Item("rtf")

                End If
            End If
        End If
        Format = False
    End Sub
    Friend Sub MarkKey(ByVal KeyArray() As String, ByVal Color1 As Color)
        ' выделяет ключевые слова
        For Each Key1 As String In KeyArray
            Dim sPos As Integer = 0, ePos As Integer = 1
            Do While ePos >= 0
                ' Without MatchCase the search ignores case, so lower-case select is colored too;
                ' Find returns -1 when no match is left, which ends the loop.
                ePos = RichTextBox1.Find(Key1, sPos, RichTextBoxFinds.WholeWord)
                If ePos >= 0 Then
                    ' Found one
                    RichTextBox1.Select(ePos, Key1.Length)
                    RichTextBox1.SelectionColor = Color1
                    sPos = ePos + 1   ' What if you have a book with a word "lap lapping" that you don't want
                    ' to be found.  Then you have to set different type of RichTextBoxFinds
                    ' in this line of code.
                End If
            Loop   ' Repeat until all done.
        Next
    End Sub
    ''' <summary>
    ''' Treats each quote and the text up to the next quote as one string, then searches on after
    ''' the closing quote. In 'it''s' the four quotes pair as first with second and third with
    ''' fourth, so the whole literal is colored. A quote with no partner stops the pass without
    ''' coloring it.
    ''' </summary>
    Friend Sub MarkString(ByVal Color1 As Color)
        ' выделяет строки
        Dim ePos As Integer, iPos As Integer

        Do While True
            ePos = RichTextBox1.Find("'", iPos + 1, RichTextBoxFinds.None)
            If ePos >= 0 Then
                iPos = RichTextBox1.Find("'", ePos + 1, RichTextBoxFinds.None)
                If iPos >= 0 Then
                    ' The length includes both quotes: quotes at 7 and 9 select three characters.
                    RichTextBox1.Select(ePos, iPos - ePos + 1)
                    RichTextBox1.SelectionColor = Color1
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Colors from each -- to the end of its line, then resumes at the start of the next line, so
    ''' another -- later on the same line is not searched for separately.
    ''' </summary>
    Friend Sub MarkComment(ByVal Color1 As Color)
        ' выделяет коментарии
        Dim iPos As Integer = 0
        Dim ePos As Integer = 0
        Dim lNum As Integer
        Do While True
            ePos = RichTextBox1.Find("--", iPos, RichTextBoxFinds.None)
            If ePos >= 0 Then
                lNum = RichTextBox1.GetLineFromCharIndex(ePos)
                iPos = RichTextBox1.GetFirstCharIndexFromLine(lNum + 1)
                RichTextBox1.Select(ePos, iPos - ePos - 1)
                RichTextBox1.SelectionColor = Color1
            Else
                Exit Sub
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Splits on spaces only and returns the first word not in SQLReserved, with CR LF pairs
    ''' removed; words joined only by a line break stay one piece. If every word is reserved, the
    ''' loop ends without a Return and the result is Nothing, so the node name is just the number
    ''' prefix.
    ''' </summary>
    Friend Function GetBatchName(ByVal Str1 As String) As String
        ' ищем название пакета
        Dim A() As String = Str1.Split(" "c)
        For Each AWord As String In A
            Dim IsReserved As Boolean = False
            For Each SWord As String In SQLReserved
                If String.Compare(AWord, SWord, True) = 0 Then
                    IsReserved = True
                    Exit For
                End If
            Next
            If Not IsReserved Then Return AWord.Replace(vbCrLf, "")
        Next
    End Function

    ''' <summary>
    ''' Any selection the user makes in the editor becomes yellow, bold and red.
    ''' </summary>
    Private Sub RichTextBox1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.SelectionChanged
        If Format = False Then
            RichTextBox1.SelectionBackColor = Color.Yellow
            ' Mono's RichTextBox throws here when the caret stands on an empty line.
            Try
                RichTextBox1.SelectionFont = New Font(RichTextBox1.SelectionFont, FontStyle.Bold)
            Catch ex As NullReferenceException
            End Try
            RichTextBox1.SelectionColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' A user edit sets the node's icon to i6 and saves the editor's RTF under rtf. The edit then
    ''' survives reselecting the node, and it is what ExecBatch runs.
    ''' </summary>
    Private Sub RichTextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged
        If Format = False Then
            If TreeView1.SelectedNode IsNot Nothing Then
                If TreeView1.SelectedNode.Tag IsNot Nothing Then
                    TreeView1.SelectedNode.ImageKey = "i6.ico"
                    DirectCast(TreeView1.SelectedNode.Tag, System.Collections.Specialized.StringDictionary).Item("rtf") = RichTextBox1.Rtf
                End If
            End If
        End If
    End Sub


End Class
