' Keeps per-user settings as string values under one registry key, checks for a newer release, and
' wraps web and file access for the rest of the program. UserSettings is reached through a lazily
' created shared instance, and its values are read and written directly in the registry by
' parameter name. SoftwareMaintenance builds the version title and compares the running assembly's
' version with one published online. BrowserServices holds helpers for clearing the browser cache
' folder, guessing a link's file type and downloading a link as bytes, text or XML. SaveLinkToFile
' chains these helpers, and each of its steps issues its own request. Most helpers turn failures
' into "", Nothing or False, but DoGetStreamReader and DoGetXmlReader let errors reach the caller.
Imports System.Text
Imports System.Net
Imports System.IO
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Holds settings as string values under HKCU\Software\SelteNor\PPCFinder.
''' </summary>
Public NotInheritable Class UserSettings
    ''' <summary>
    ''' Public and shared, so any code can replace or clear the cached instance; CurrentInstance
    ''' builds a new one only while this is Nothing.
    ''' </summary>
    Public Shared moCurrentInstance As UserSettings

    ''' <summary>
    ''' The first call creates the instance and runs DoRead once for it; later calls return that
    ''' same object.
    ''' </summary>
    Public Shared Function CurrentInstance() As UserSettings
        If moCurrentInstance Is Nothing Then
            moCurrentInstance = New UserSettings
            moCurrentInstance.DoRead()
        End If
        Return moCurrentInstance
    End Function
    Public Sub DoReset()

        'remove the registry key if it exists
        Dim rk As Microsoft.Win32.RegistryKey
        ' OpenSubKey only tests whether the key exists: DeleteSubKeyTree throws on a missing key,
        ' so the handle is closed and the tree is removed only when the key was found.
        rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SelteNor\PPCFinder")
        If Not (rk Is Nothing) Then
            rk.Close()
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SelteNor\PPCFinder")
        End If

        DoRead()

    End Sub
    Public Sub DoSave()
    End Sub
    Public Sub DoRead()
    End Sub
    Public Function DoGet(ByVal paramName As String, ByVal defaultValue As Object) As String
        Dim value As String
        ' Registry.GetValue returns Nothing when the key itself is missing and defaultValue when
        ' only the value is missing, so the check below covers the first case; the result is
        ' converted to String implicitly.
        value = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\SelteNor\PPCFinder", paramName, defaultValue)
        If value Is Nothing Then
            value = defaultValue
        End If
        Return value
    End Function
    Public Sub DoSet(ByVal paramName As String, ByVal value As String)
        Dim rk As Microsoft.Win32.RegistryKey
        ' The key is opened here only to make sure it exists; CreateSubKey opens or creates it
        ' along with any missing parents, and the handle is closed because Registry.SetValue opens
        ' its own from the full path.
        rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SelteNor\PPCFinder")
        If rk Is Nothing Then
            Do Until Not rk Is Nothing
                rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SelteNor\PPCFinder")
            Loop
        End If
        rk.Close()
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\SelteNor\PPCFinder", paramName, value)
    End Sub

End Class
Public NotInheritable Class SoftwareMaintenance
    ''' <summary>
    ''' Example: with the manifest module at C:\Apps\Tool\app.exe and fn "lic.dat", the result is
    ''' C:\Apps\Tool\lic.dat.
    ''' </summary>
    Private Shared Function mGetLicFn(ByVal fn As String) As String
        Dim str As String
        str = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.FullyQualifiedName)
        Return IO.Path.Combine(str, fn)
    End Function
    Private Const mcPPCFinderStartUrl As String = "http://www.softwarehouse.example/PPCFinderstart.htm"
    Private Shared Function mGetVersionString() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString
    End Function
    Public Shared Function DoGetVersionTitle() As String
        Return "PPCFinder 1.0 (" & mGetVersionString() & ")"
    End Function
    Private Const mcCurrentReadableVersion As String = "1.0"
    Private Shared miTp As Integer = 31
    Public Shared Function DoGetPPCFinderStartUrl() As String
        Return mcPPCFinderStartUrl
    End Function
    Public Shared Function DoGetRegistrationUrl() As String
        Return "http://www.softwarehouse.example/PPCFinderregister.htm"
    End Function
    Public Const DoGetPPCFinderProUrl As String = "http://www.softwarehouse.example/PPCFinderpro.htm"
    ''' <summary>
    ''' Returns True only when the online version parses and is strictly greater than the running
    ''' one; a failed download, bad XML, a missing version element or unparseable text each give
    ''' False.
    ''' </summary>
    Public Shared Function DoLookForNewerVersion() As Boolean
        Dim root As XmlNode
        Dim currentVer As Version
        Dim onlineVer As Version
        Dim xn As String = ""

        Try
            Cursor.Current = Cursors.WaitCursor

            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.Load("http://applink.softwarehouse.example/latestppcfinder.xml")

            ' Looks only for a child element named version directly under the document element.
            root = doc.DocumentElement.SelectSingleNode("version")
            If root Is Nothing Then
                Return False
            End If
            onlineVer = New Version(root.InnerText)
            currentVer = New Version(mGetVersionString)

            If onlineVer > currentVer Then
                Return True
            End If
        Catch ex As Exception

        Finally
            ' Runs on every exit, including the early returns, so the wait cursor is restored.
            Cursor.Current = Cursors.Default
        End Try


        Return False
    End Function
End Class
Public NotInheritable Class BrowserServices
    Public Shared Sub DoCleanupTemporaryFiles()
        Dim folderName As String
        folderName = TemporaryInternetFiles()
        ' Registry.GetValue gives Nothing for a missing key, and VB's = treats Nothing as equal to
        ' "", so this return covers that case too.
        If folderName = "" Then Return

        mDeleteDir(folderName)

    End Sub
    ''' <summary>
    ''' Deletes files depth-first and skips each file that cannot be deleted, such as one in use;
    ''' the folders themselves stay, and errors from listing a folder are not caught here.
    ''' </summary>
    Private Shared Sub mDeleteDir(ByVal folderName As String)
        Dim fileName, fileNames(), subFolderName, subFolderNames() As String
        fileNames = System.IO.Directory.GetFiles(folderName)
        For Each fileName In fileNames
            Try
                IO.File.Delete(fileName)
            Catch ex As Exception
            End Try
        Next
        subFolderNames = IO.Directory.GetDirectories(folderName)
        For Each subFolderName In subFolderNames
            mDeleteDir(subFolderName)
        Next
    End Sub
    Public Shared Function TemporaryInternetFiles() As String
        Try
            Dim folderName As String
            ' Any registry error becomes "", which DoCleanupTemporaryFiles takes as nothing to
            ' clean.
            folderName = CType(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Cache", ""), String)
            Return folderName
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Prefers the subtype of the response content type, so "image/png" gives "png"; when that
    ''' yields "" or the request fails, it falls back to the text after the URL's last dot.
    ''' </summary>
    Public Shared Function DoGetFileExtension(ByVal url As String) As String
        Dim request As WebRequest
        Dim format As String = ""
        Try

            request = WebRequest.Create(url)
            Using response As WebResponse = request.GetResponse()
                format = response.ContentType

                If format.IndexOf("/") <> 0 Then
                    Dim sa() As String
                    sa = format.Split("/")
                    format = sa(1)
                End If
            End Using
            request = Nothing

        Catch ex As Exception
            format = ""
        End Try
        If format = "" Then
            Dim i1, i2 As Integer
            i1 = url.LastIndexOf(".")
            i2 = url.LastIndexOf("/")
            If i2 > i1 OrElse i1 = -1 Then
                format = "html"
            Else
                format = url.Substring(i1 + 1)
            End If
        End If
        Return format
    End Function
    Public Shared Function DoGetFileBytes(ByVal url As String) As Byte()
        Dim b() As Byte = Nothing
        Dim receiveBuffer() As Byte
        ' New Byte(500) makes a 501-byte buffer; the loop copies chunks until Read returns 0, and
        ' the final zero-length Write adds nothing.
        receiveBuffer = New Byte(500) {}

        Try

            Dim request As WebRequest
            request = WebRequest.Create(url)
            Using response As WebResponse = request.GetResponse()
                Using inStream As Stream = response.GetResponseStream()
                    Using downloadStream As MemoryStream = New MemoryStream
                        Dim bytesRead As Integer = 0

                        Do
                            bytesRead = inStream.Read(receiveBuffer, 0, receiveBuffer.Length)
                            downloadStream.Write(receiveBuffer, 0, bytesRead)
                        Loop While bytesRead <> 0
                        b = downloadStream.ToArray()
                    End Using
                End Using
            End Using
            request = Nothing
        Catch ex As Exception
        End Try

        ' Nothing on any failure, which mSaveToFile uses to skip creating the file.
        Return b
    End Function
    ''' <summary>
    ''' Reads one character at a time until "?&gt;", a CRLF or the end of the stream, to see whether
    ''' the content opens with an XML declaration; the caller owns the returned reader.
    ''' </summary>
    Public Shared Function DoGetXmlReader(ByVal url As String, ByVal username As String, ByVal password As String) As XmlTextReader
        Dim sr As StreamReader
        Dim tr As XmlTextReader
        sr = DoGetStreamReader(url, username, password)
        Dim chars(0) As Char
        Dim s As String
        Dim i As Integer
        s = ""
        i = sr.Read(chars, 0, 1)
        Do While i <> 0
            s = s & chars(0)
            If s.EndsWith("?>") Then Exit Do
            If s.EndsWith(vbCrLf) Then Exit Do
            i = sr.Read(chars, 0, 1)
        Loop
        ' The reader is made only now, as it fills its buffer from sr at once. Text read above that
        ' is not a declaration goes back in front of the rest.
        If s.StartsWith("<?xml") Then
            ' Example: for "<?xml version="1.0"?><a/>" only the declaration is consumed, and the
            ' reader starts at "<a/>".
            tr = New XmlTextReader(sr)
        Else
            ' Example: if the first line is "<a>" followed by CRLF, the loop stops at the CRLF and
            ' that text is put back ahead of the rest.
            tr = New XmlTextReader(New StringReader(s & sr.ReadToEnd))
            sr.Close()
        End If
        tr.XmlResolver = Nothing
        Return tr
    End Function
    Public Shared Function CanAccessTheInternet() As Boolean
        Dim he As System.Net.IPHostEntry = Nothing
        Try
            ' A successful DNS lookup of a fixed public host counts as connectivity; any lookup
            ' error leaves he as Nothing and gives False.
            he = System.Net.Dns.GetHostEntry("www.google.com")
        Catch
        End Try
        Return (he IsNot Nothing)
    End Function
    Public Shared Function DoGetStreamReader(ByVal url As String, ByVal username As String, ByVal password As String) As System.IO.StreamReader
        Dim response As WebResponse
        Dim request As WebRequest
        Dim sendCredentials As Boolean = False
        ' In VB, Nothing also equals "", so credentials are attached only for a non-empty user
        ' name.
        If Not (username = "") Then sendCredentials = True

        Try
            request = Net.WebRequest.Create(url)
        Catch ex As Exception
            ' When the URL cannot form a web request, such as a relative path, it is tried as a
            ' file path; if that also fails, the error from WebRequest.Create is rethrown.
            Try
                Return New StreamReader(url)
            Catch
                Throw ex
            End Try
        End Try
        If sendCredentials = True Then
            request.Credentials = New System.Net.NetworkCredential(username, password)
        End If
        ' Errors from GetResponse are not caught and reach the caller.
        response = request.GetResponse()
        Return New System.IO.StreamReader(response.GetResponseStream)
    End Function
    ''' <summary>
    ''' Returns the whole body as text, or "" on any failure; Finally closes whichever of reader and
    ''' response were opened.
    ''' </summary>
    Public Shared Function DoGetFile(ByVal url As String) As String
        Dim myWebResponse As WebResponse = Nothing
        Dim myStreamReader As StreamReader = Nothing
        Dim htmlBody As String = ""

        Try

            Dim myWebRequest As WebRequest = WebRequest.Create(url)
            myWebResponse = myWebRequest.GetResponse
            myStreamReader = New StreamReader(myWebResponse.GetResponseStream)
            htmlBody = myStreamReader.ReadToEnd
            myWebRequest = Nothing
        Catch ex As Exception
        Finally
            If myStreamReader IsNot Nothing Then myStreamReader.Close()
            If myWebResponse IsNot Nothing Then myWebResponse.Close()
        End Try
        Return htmlBody
    End Function
    Private Function DescribeWebException(ByVal ex As System.Net.WebException) As String
        Dim response As New System.Text.StringBuilder
        response.Append(vbCrLf & vbCrLf & ex.Message)
        response.Append(vbCrLf & ex.Response.ResponseUri.ToString)
        response.Append(vbCrLf & "Status: " & ex.Status.ToString)
        Return response.ToString
    End Function

    Public Shared Sub SaveLinkToFile(ByVal url As String)


        'extract the filename and extension from the given url
        Dim filename, fileext, suggestedFilename As String
        Dim originalUrl As String
        Try
            ' The extension comes from DoGetFileExtension and the suggested name from
            ' GetFilenameFromUrl; after the dialog, mSaveToFile downloads the URL again, and any
            ' exception goes to Aer.ReportEx.
            originalUrl = url
            ''---determine if the url is an asp.net page..
            fileext = mGetExt(url)
            suggestedFilename = GetFilenameFromUrl(url, False)

            ' The php test is a substring match, so an extension such as "php?id=3" taken from the
            ' URL also maps to html.
            If fileext = "aspx" OrElse fileext = "asp" OrElse (fileext.IndexOf("php") <> -1) Then
                'Note: an asp.net url may contain a . in the page parameters
                fileext = "html"
            End If

            filename = ""


            Dim sfd As New System.Windows.Forms.SaveFileDialog
            sfd.FileName = suggestedFilename
            ' Example: for "pdf" the filter starts "pdf|*.pdf|Program (*.Exe)|...", so the first
            ' choice matches the detected type, and Any Name allows every file.
            sfd.Filter = fileext & "|*." & fileext & "|Program (*.Exe)|*.Exe|Pdf (*.Pdf)|*.pdf|Any Name|*.*"
            If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                filename = sfd.FileName
            End If

            If filename <> "" Then
                Try
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    mSaveToFile(originalUrl, filename)
                    If MsgBox("File has been written to " & filename & ".  Do you wish to see that folder?", MsgBoxStyle.YesNo, "File Saved!") = MsgBoxResult.Yes Then
                        System.Diagnostics.Process.Start("explorer.exe", System.IO.Path.GetDirectoryName(filename))
                    End If
                Finally
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                End Try
            End If

        Catch ex As Exception
            Aer.ReportEx(ex)
        End Try


    End Sub
    Public Shared Function GetFilenameFromUrl(ByVal url As String, ByVal includeExtension As Boolean) As String
        Dim i1, i2 As Integer
        i1 = url.LastIndexOf(".")
        If includeExtension Then
            i1 = url.Length
        End If
        i2 = url.LastIndexOf("/")
        If i2 > i1 OrElse i1 = -1 Then
            Return "Untitled"
        Else
            ' With includeExtension True, a URL ending in "/" gives "" and a URL with no slash
            ' gives the whole URL.
            Return url.Substring(i2 + 1, i1 - i2 - 1)
        End If
    End Function
    Private Shared Function mGetExt(ByVal url As String) As String
        Return DoGetFileExtension(url)
    End Function
    Private Shared Sub mSaveToFile(ByVal url As String, ByVal filename As String)

        Dim returnData() As Byte
        returnData = DoGetFileBytes(url)
        ' No file is created when the download gave Nothing; File.Create replaces an existing
        ' file, and Finally closes the stream even if Write fails.
        If returnData Is Nothing Then Return
        Dim fs As FileStream
        fs = File.Create(filename)
        Try
            fs.Write(returnData, 0, returnData.Length)
        Finally
            fs.Close()
        End Try
        fs = Nothing


    End Sub

End Class
