Imports System.Net
Imports Microsoft.Win32

Public Class GlobalsTests
    ''' <summary>
    ''' Registry key read directly below, to show that DoReset removes a stored value and does not
    ''' just hide it behind DoGet's default.
    ''' </summary>
    Private Const Key As String = "HKEY_CURRENT_USER\Software\SelteNor\PPCFinder"

    <Fact>
    Sub SettingsSetGetAndReset()
        Dim settings = UserSettings.CurrentInstance
        ' Resets first, so values left by earlier runs or other tests cannot break the first
        ' default check.
        settings.DoReset()
        Assert.Equal("dflt", settings.DoGet("colour", "dflt"))
        settings.DoSet("colour", "blue")
        Assert.Equal("blue", settings.DoGet("colour", "dflt"))
        ' A key that was never set falls back to the caller's default, even after another key has
        ' been stored.
        Assert.Equal("dflt", settings.DoGet("size", "dflt"))
        settings.DoReset()
        ' With Nothing as the default, GetValue returns Nothing when either the key or the value
        ' is missing, so this passes only if the value is gone from the registry.
        Assert.Null(Registry.GetValue(Key, "colour", Nothing))
        Assert.Equal("dflt", settings.DoGet("colour", "dflt"))
    End Sub

    <Fact>
    Sub ErrorReportIsWrittenAndShown()
        Dim report As New Xml.XmlDocument
        Answered.Clear()
        ' The answer is queued before ReportEx because the report dialog is modal; the helper
        ' timer clicks OK while ReportEx is still waiting.
        Answer("OK")
        Aer.ReportEx("While testing", New InvalidOperationException("broken part"))
        ' The shown message must name the report file, which is then loaded as XML from that same
        ' path.
        Assert.Contains("\PPCFindererror.txt", Answered(0))
        report.Load("\PPCFindererror.txt")
        Assert.Equal("While testing", report.SelectSingleNode("/aer/evt/@msg").Value)
        Assert.Contains("broken part", report.SelectSingleNode("/aer/evt/err").InnerText)
        Assert.NotEmpty(report.SelectNodes("/aer/files/fl"))

        ' Puts a recording fexplore.exe first on PATH, so the test can read back the argument it
        ' was started with.
        Dim shown = Recorder("fexplore.exe")
        Aer.ShowDiagnostics()
        PumpUntil(Function() File.Exists(shown))
        Assert.EndsWith("PPCFindererror.txt", File.ReadAllText(shown))
        ' After ShowDiagnostics the file still loads, but the event's message attribute and error
        ' element are gone, so showing the report also clears the recorded event.
        report.Load("\PPCFindererror.txt")
        Assert.Null(report.SelectSingleNode("/aer/evt/@msg"))
        Assert.Null(report.SelectSingleNode("/aer/evt/err"))
    End Sub

    <Fact>
    Sub LooksForNewerVersionOnTheUpdateHost()
        Using server As New TinyServer
            Dim proxy = WebRequest.DefaultWebProxy
            ' Routes every request through the local server, which then receives the absolute
            ' request line that a proxy sees and answers in place of the update host.
            WebRequest.DefaultWebProxy = New WebProxy(server.Url)
            Try
                server.Body = "<latest><version>99.1.2.3</version></latest>"
                Assert.True(SoftwareMaintenance.DoLookForNewerVersion())
                Assert.Equal("GET http://applink.softwarehouse.example/latestppcfinder.xml HTTP/1.1", server.Requests(0))
                ' The program's own version does not count as newer, and a missing version element
                ' or one that cannot be parsed gives False instead of an exception.
                server.Body = "<latest><version>" & GetType(Main).Assembly.GetName().Version.ToString & "</version></latest>"
                Assert.False(SoftwareMaintenance.DoLookForNewerVersion())
                server.Body = "<latest><build>99.1</build></latest>"
                Assert.False(SoftwareMaintenance.DoLookForNewerVersion())
                server.Body = "<latest><version>abc</version></latest>"
                Assert.False(SoftwareMaintenance.DoLookForNewerVersion())
            Finally
                ' Restored in Finally so that later tests do not send their requests to a disposed
                ' server.
                WebRequest.DefaultWebProxy = proxy
            End Try
        End Using
    End Sub

    <Fact>
    Sub GetsFilesFromTheWebAndLocally()
        Using server As New TinyServer With {.Body = "<?xml version=""1.0""?><a>x</a>"}
            Assert.Equal(server.Body, BrowserServices.DoGetFile(server.Url))
            Assert.Equal(Text.Encoding.UTF8.GetBytes(server.Body), BrowserServices.DoGetFileBytes(server.Url))
            Using reader = BrowserServices.DoGetStreamReader(server.Url, "", "")
                Assert.Equal(server.Body, reader.ReadToEnd())
            End Using
            ' A comment of 9000 spaces makes each body far longer than its one element. Both
            ' bodies, one with an XML declaration and one with a CRLF before the comment, must
            ' still yield the element from the web and from a local file.
            Dim comment = "<!--" & "".PadRight(9000) & "-->"
            For Each body In {server.Body & comment, "<a>x</a>" & vbCrLf & comment}
                server.Body = body
                For Each url In {server.Url, MakeFile(NewFolder(), "a.xml", body)}
                    Dim xml = BrowserServices.DoGetXmlReader(url, "", "")
                    xml.MoveToContent()
                    Assert.Equal("x", xml.ReadElementString("a"))
                    xml.Close()
                Next
            Next
            ' A missing file gives an empty string from DoGetFile but Nothing from DoGetFileBytes.
            Assert.Equal("", BrowserServices.DoGetFile("file:///no/such/file"))
            Assert.Null(BrowserServices.DoGetFileBytes("file:///no/such/file"))
        End Using
    End Sub

    <Fact>
    Sub FileExtensionFromContentTypeElseUrl()
        Using server As New TinyServer With {.ContentType = "application/pdf"}
            ' The URL's path ends in .xml, yet the result is pdf, so the server's Content-Type
            ' wins over the URL when the server returns one.
            Assert.Equal("pdf", BrowserServices.DoGetFileExtension(server.Url & "latestppcfinder.xml?pdf"))
        End Using
        Assert.Equal("pdf", BrowserServices.DoGetFileExtension("file:///no/such/b.pdf"))
        ' The last segment has no extension, the dot in the folder name is not used, and the
        ' fallback is html.
        Assert.Equal("html", BrowserServices.DoGetFileExtension("file:///no.such/page"))
    End Sub

    <Fact>
    Sub FilenameFromUrl()
        ' False drops the extension and True keeps it; when the extension is dropped, a last
        ' segment with no extension gives Untitled.
        Assert.Equal("file", BrowserServices.GetFilenameFromUrl("x/y/file.txt", False))
        Assert.Equal("file.txt", BrowserServices.GetFilenameFromUrl("x/y/file.txt", True))
        Assert.Equal("Untitled", BrowserServices.GetFilenameFromUrl("a.com/page", False))
    End Sub

    <Fact>
    Sub FileSizeDescription()
        ' 3145728 = 3 × 1048576 gives 3M; 1536 / 1024 = 1.5 gives 1.5k; 500 / 1024 ≈ 0.49 shows as
        ' 0.5k, while 300 stays in bytes as 300b.
        Assert.Equal("3M", Main.GetFileSizeDescr(3145728))
        Assert.Equal("1.5k", Main.GetFileSizeDescr(1536))
        Assert.Equal("0.5k", Main.GetFileSizeDescr(500))
        Assert.Equal("300b", Main.GetFileSizeDescr(300))
    End Sub

    <Fact>
    Sub SaveLinkToFileWritesTheDownload()
        Dim folder = NewFolder()
        Dim shown = Recorder("explorer.exe")
        Using server As New TinyServer With {.ContentType = "application/pdf", .Body = "PDF data"}
            ' The save dialog's name box starts as report, the URL's file name without its
            ' extension, and is replaced by a full path; Yes answers the dialog that follows, and
            ' explorer.exe is then expected to receive the folder.
            Answer("Save", "report", Path.Combine(folder, "saved.pdf"))
            Answer("Yes")
            BrowserServices.SaveLinkToFile(server.Url & "files/report.pdf")
        End Using
        Assert.Equal("PDF data", File.ReadAllText(Path.Combine(folder, "saved.pdf")))
        PumpUntil(Function() File.Exists(shown))
        Assert.Equal(folder, File.ReadAllText(shown))
    End Sub

    <Fact>
    Sub CleanupRemovesTemporaryFilesAndKeepsFolders()
        Dim folder = NewFolder()
        Dim inner = Directory.CreateDirectory(Path.Combine(folder, "inner")).FullName
        MakeFile(folder, "a.htm")
        MakeFile(inner, "b.gif")
        ' Points the Cache shell folder at the test folder, so the cleanup works only on files
        ' this test made.
        Registry.SetValue(ShellFolders, "Cache", folder)
        BrowserServices.DoCleanupTemporaryFiles()
        Assert.Empty(Directory.GetFiles(folder, "*", SearchOption.AllDirectories))
        ' Files are removed at every depth, but the subfolder itself stays.
        Assert.True(Directory.Exists(inner))
    End Sub

    <Fact>
    Sub InternetAccessFollowsTheHostLookup()
        Dim found As Boolean
        Try
            ' A failed lookup throws, and the empty Catch leaves found False, so both outcomes are
            ' compared with CanAccessTheInternet.
            found = Dns.GetHostEntry("www.google.com") IsNot Nothing
        Catch
        End Try
        Assert.Equal(found, BrowserServices.CanAccessTheInternet())
    End Sub
End Class
