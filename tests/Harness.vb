Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports ZENLAVEL

''' <summary>
''' Starts the form as the program does, with scripts written beside SQLBatch.exe, and answers the
''' dialogs it opens from a timer.
''' </summary>
Module Harness
    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Writes the scripts, in the order the folder lists the files (the order of the tree), and
    ''' shows the form; Answer gets every dialog of the load.
    ''' </summary>
    Function Open(ByVal Answer As Action(Of Form), ByVal ParamArray Scripts() As String) As Global.SQLBatch.SQLBatch
        For Each F As String In Directory.GetFiles(Dir, "*.sql")
            File.Delete(F)
        Next
        For i As Integer = 0 To Scripts.Length - 1
            File.WriteAllText(Path.Combine(Dir, "s" & i & ".sql"), "")
        Next
        Dim Files() As FileInfo = New DirectoryInfo(Dir).GetFiles("*.sql")
        For i As Integer = 0 To Scripts.Length - 1
            File.WriteAllText(Files(i).FullName, Scripts(i).Replace(vbLf, Environment.NewLine))
        Next
        Dim Main As New Global.SQLBatch.SQLBatch
        Answering(Answer, AddressOf Main.Show)
        Return Main
    End Function

    ''' <summary>
    ''' Runs Body while a timer hands every dialog that comes up to Answer, once.
    ''' </summary>
    Sub Answering(ByVal Answer As Action(Of Form), ByVal Body As Action)
        Dim Seen As New HashSet(Of Form)
        Dim T As New Timer With {.Interval = 50}
        ' the last modal form is the one on top: a dialog's message box comes after the dialog
        AddHandler T.Tick, Sub()
                               Dim Top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(F) F.Modal AndAlso F.Visible)
                               If Top IsNot Nothing AndAlso Seen.Add(Top) Then Answer(Top)
                           End Sub
        T.Start()
        Body()
        T.Stop()
    End Sub

    Sub Cancel(ByVal F As Form)
        F.Close()
    End Sub

    ''' <summary>
    ''' The text of a message box (Mono's MessageBoxForm).
    ''' </summary>
    Function MessageText(ByVal F As Form) As String
        Return F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)
    End Function

    ''' <summary>
    ''' Answers ServerConnect with the stand-in and the password, and SelectDB with the database;
    ''' message boxes are noted in Messages and closed.
    ''' </summary>
    Function Login(ByVal Server As StandIn, ByVal Password As String, ByVal Db As String, ByVal Messages As List(Of String)) As Action(Of Form)
        Return Sub(F As Form)
                   If TypeOf F Is ServerConnect Then
                       Dim W As ServerConnect = F
                       W.TextBox1.Text = "127.0.0.1," & Server.Port
                       W.TextBox2.Text = "sa"
                       W.TextBox3.Text = Password
                       W.Button1.PerformClick()
                   ElseIf TypeOf F Is SelectDB Then
                       Dim W As SelectDB = F
                       W.ListBox1.SelectedItem = Db
                       W.Button1.PerformClick()
                   Else
                       Messages.Add(MessageText(F))
                       F.Close()
                   End If
               End Sub
    End Function
End Module

''' <summary>
''' The SQL Server stand-in of stubs/, on a free port with a temporary folder of databases.
''' </summary>
Public Class StandIn
    Implements IDisposable
    Public Const Password As String = "secret"
    Public ReadOnly Port As Integer
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "sqlbatch-" & Guid.NewGuid.ToString("N"))
    ReadOnly Proc As Process

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Port = DirectCast(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Dim Dll As String = Directory.GetFiles(Path.Combine(Dir, "../../../../stubs/SqlServer/bin"), "SqlServer.dll", SearchOption.AllDirectories)(0)
        Proc = Process.Start(New ProcessStartInfo("dotnet", """" & Dll & """ " & Port & " """ & Folder & """ " & Password) With {.UseShellExecute = False})
        For i As Integer = 1 To 300
            Try
                Using C As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Creates an empty database and returns its name.
    ''' </summary>
    Function NewDb(ByVal Name As String) As String
        File.WriteAllBytes(Path.Combine(Folder, Name & ".db"), New Byte() {})
        Return Name
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Proc.Kill()
        Proc.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class
