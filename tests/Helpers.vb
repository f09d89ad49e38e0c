Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's windows as a user would: pumps messages, clicks, and answers the modal
''' dialogs that a click opens.
''' </summary>
Module UI
    ''' <summary>The registry key whose "Cache" value names Temporary Internet Files.</summary>
    Public Const ShellFolders As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
    ''' <summary>Title and text of each dialog answered, in order.</summary>
    Public ReadOnly Answered As New List(Of String)
    Private ReadOnly moAnswers As New Queue(Of String())
    Private WithEvents moTimer As New System.Windows.Forms.Timer With {.Interval = 50}

    ''' <summary>
    ''' Queues the answer to the next dialog: the button to click and, for a file dialog, the new
    ''' text of the box that holds oldText.
    ''' </summary>
    Sub Answer(button As String, Optional oldText As String = Nothing, Optional newText As String = Nothing)
        moAnswers.Enqueue({button, oldText, newText})
        moTimer.Start()
    End Sub

    Private Sub moTimer_Tick(sender As Object, e As EventArgs) Handles moTimer.Tick
        Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is Main)
        If dialog Is Nothing OrElse moAnswers.Count = 0 Then Return
        Dim a() As String = moAnswers.Dequeue()
        If moAnswers.Count = 0 Then moTimer.Stop()
        Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Answered.Add(dialog.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(dialog))))
        Dim controls = AllControls(dialog)
        If a(1) IsNot Nothing Then controls.OfType(Of ComboBox).First(Function(c) c.Text = a(1)).Text = a(2)
        controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = a(0)).PerformClick()
    End Sub

    Private Function AllControls(parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each c As Control In parent.Controls
            found.Add(c)
            found.AddRange(AllControls(c))
        Next
        Return found
    End Function

    Sub PumpUntil(done As Func(Of Boolean), Optional seconds As Integer = 60)
        Dim limit = DateTime.Now.AddSeconds(seconds)
        Do Until done()
            Assert.True(DateTime.Now < limit, "timed out")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Raises a control's Click, as a tap on a link or the picture does.</summary>
    Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Function Shown() As Main
        Dim f As New Main
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Runs a search of folder for mask and returns the names listed.</summary>
    Function Search(f As Main, folder As String, Optional mask As String = "*") As String()
        f.cboWhere.Text = folder
        f.txtFilename.Text = mask
        f.mnuSearch.PerformClick()
        Assert.Equal("Cancel", f.mnuSearch.Text)
        PumpUntil(Function() f.mnuSearch.Text = "Search!")
        Return f.lstFiles.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(n) n).ToArray()
    End Function

    Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "ppcf" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Function MakeFile(folder As String, name As String, Optional text As String = "", Optional size As Integer = 0) As String
        Dim filename = Path.Combine(folder, name)
        File.WriteAllText(filename, text.PadRight(size, "x"c))
        Return filename
    End Function

    ''' <summary>
    ''' Puts an executable named name first on PATH that writes its argument to the file returned.
    ''' </summary>
    Function Recorder(name As String) As String
        Dim folder = NewFolder()
        Dim script = MakeFile(folder, name, "#!/bin/sh" & vbLf & "printf '%s' ""$*"" > ""$0.args""" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return script & ".args"
    End Function
End Module

''' <summary>
''' A small HTTP server on 127.0.0.1 that answers every request with Body as ContentType.
''' </summary>
Public Class TinyServer
    Implements IDisposable
    Public Body As String = ""
    Public ContentType As String = "text/plain"
    Public ReadOnly Requests As New List(Of String)
    Private ReadOnly moListener As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New()
        moListener.Start()
        Dim t As New Thread(AddressOf mServe) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & CType(moListener.LocalEndpoint, IPEndPoint).Port & "/"
        End Get
    End Property

    Private Sub mServe()
        Try
            Do
                Using client = moListener.AcceptTcpClient(), stream = client.GetStream()
                    Dim reader As New StreamReader(stream)
                    SyncLock Requests
                        Requests.Add(reader.ReadLine())
                    End SyncLock
                    Do While reader.ReadLine() <> ""
                    Loop
                    Dim content = Encoding.UTF8.GetBytes(Body)
                    Dim head = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: " & ContentType & vbCrLf &
                        "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    stream.Write(head, 0, head.Length)
                    stream.Write(content, 0, content.Length)
                End Using
            Loop
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moListener.Stop()
    End Sub
End Class
