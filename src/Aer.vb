' Builds XML error reports and keeps run statistics across sessions. AppStart should be called
' first: it starts the session timer, loads the saved run count and total time, and counts this
' run. AppFinish saves them back. ReportEx and ShowDiagnostics both call mCreateErrorReport and
' save the result to one fixed dump file. ReportEx then tells the user where the file is, and
' ShowDiagnostics opens it in an external program.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports System.Text

Public NotInheritable Class Aer

  Public Shared AppName As String = "PPCFinder"

  ''' <summary>
  ''' The leading backslash roots the path at the top of the file system rather than the current
  ''' folder, and every report overwrites this same file.
  ''' </summary>
  Private Shared msDumpFilename As String = "\" & AppName & "error.txt"
  ''' <summary>
  ''' Single shared instance whose counters feed the run element of every report.
  ''' </summary>
  Private Shared moStat As New AppStat

  Private NotInheritable Class AppStat
    Public TimesRun As Integer
    Public ReadOnly Property TotalTimeCurrent As TimeSpan
      Get
        Dim liTicksNow As Long = Environment.TickCount
        ' TickCount is in milliseconds, so a start of 1000 and a reading of 61000 give 60000 ms,
        ' which is one minute for this session.
        Dim liDiffMilliSeconds As Long = liTicksNow - mlStartTime

        Return TimeSpan.FromMilliseconds(liDiffMilliSeconds)
      End Get
    End Property
    Public mtTotalTimeAll As TimeSpan
    Public ReadOnly Property TotalTimeAll As TimeSpan
      Get
        ' Adds the total loaded from settings to this session's time, so 3600 s saved plus 600 s
        ' now reports 4200 s.
        Return mtTotalTimeAll.Add(TotalTimeCurrent)
      End Get
    End Property
    ''' <summary>
    ''' The start time is taken before loading, and the count is raised after loading, so the saved
    ''' count includes this run. Without AppStart, mlStartTime stays 0 and the session time is
    ''' measured from the tick origin.
    ''' </summary>
    Public Sub AppStart()
      mlStartTime = Environment.TickCount
      DoLoad()
      Me.TimesRun += 1
    End Sub
    Public Sub AppFinish()
      doSave()
    End Sub
    Public Sub DoLoad()
      Try
        ' Both values are stored as strings under "runs" and "tr", with "0" as the default when
        ' absent. A failed conversion is swallowed unless a debugger is attached, leaving the
        ' fields as they were.
        Me.TimesRun = CInt(UserSettings.CurrentInstance.DoGet("runs", "0"))
        mtTotalTimeAll = TimeSpan.FromSeconds(CDbl(UserSettings.CurrentInstance.DoGet("tr", "0")))
      Catch When Not Debugger.IsAttached
      End Try
    End Sub
    Public Sub DoSave()
      Try
        UserSettings.CurrentInstance.DoSet("runs", CStr(Me.TimesRun))
        ' Saves total seconds including the current session, which matches the CDbl read in
        ' DoLoad, so the next run carries the sum forward.
        UserSettings.CurrentInstance.DoSet("tr", CStr(Me.TotalTimeAll.TotalSeconds))
      Catch When Not Debugger.IsAttached
      End Try
    End Sub

    Private mlStartTime As Long
  End Class

  Public Shared Sub ShowDiagnostics()
    Try
      ' An empty message and no exception, so the evt element gets neither a msg attribute nor an
      ' err child.
      Dim lxml As XmlDocument = mCreateErrorReport("", Nothing)
      lxml.Save(msDumpFilename)
    Catch ex As Exception
    End Try
    Try
      ' Any failure to launch the viewer is ignored, so the dump may still exist on disk unseen.
      System.Diagnostics.Process.Start("fexplore.exe", msDumpFilename)
    Catch
      ' We want to catch this but that also means nothing
    End Try
  End Sub

  ''' <summary>
  ''' Overload that supplies a generic message for the two-argument version.
  ''' </summary>
  Public Shared Sub ReportEx(ByVal exception As Exception)
    ReportEx("An exception was raised.", exception)
  End Sub

  Public Shared Sub AppStart()
    moStat.AppStart()
  End Sub
  Public Shared Sub AppFinish()
    moStat.AppFinish()
  End Sub

  Private Shared Function mGetExePath() As String
    Return Assembly.GetExecutingAssembly.ManifestModule.FullyQualifiedName
  End Function

  ''' <summary>
  ''' Builds a root aer element with children app, evt, env, run and files, in that order.
  ''' Exceptions from any step except the size lookup reach the caller.
  ''' </summary>
  Private Shared Function mCreateErrorReport(ByVal message As String, ByVal ex As Exception) As XmlDocument
    Dim lxml As New XmlDocument

    ' Root
    Dim lxmlRoot As XmlNode = lxml.AppendChild(lxml.CreateElement("aer"))


    ' Details of the program
    Dim lxmlApp As XmlNode = lxmlRoot.AppendChild(lxml.CreateElement("app"))
    Dim lxmlNameAttr As XmlAttribute = lxmlApp.Attributes.Append(lxml.CreateAttribute("nm"))
    lxmlNameAttr.Value = AppName
    lxmlNameAttr = Nothing
    Dim lxmlVerAttr As XmlAttribute = lxmlApp.Attributes.Append(lxml.CreateAttribute("ver"))
    lxmlVerAttr.Value = SoftwareMaintenance.DoGetVersionTitle()
    lxmlVerAttr = Nothing
    Dim lxmlAssembly As XmlAttribute = lxmlApp.Attributes.Append(lxml.CreateAttribute("exasm"))
    lxmlAssembly.Value = Assembly.GetExecutingAssembly.FullName
    lxmlAssembly = Nothing
    Dim lxmlLastUpdateDate As XmlAttribute = lxmlApp.Attributes.Append(lxml.CreateAttribute("ludt"))
    lxmlLastUpdateDate.Value = File.GetLastWriteTime(mGetExePath()).ToString("")
    lxmlLastUpdateDate = Nothing
    ' The sz attribute is appended before the length is read, so if reading the length fails, an
    ' sz attribute with no value remains.
    Try
      Dim lxmlSize As XmlAttribute = lxmlApp.Attributes.Append(lxml.CreateAttribute("sz"))
      lxmlSize.Value = New FileInfo(mGetExePath()).Length.ToString
      lxmlSize = Nothing
    Catch
    End Try
    lxmlApp = Nothing

    ' Time
    Dim lxmlEvent As XmlNode = lxmlRoot.AppendChild(lxml.CreateElement("evt"))
    Dim lxmlDate As XmlAttribute = lxmlEvent.Attributes.Append(lxml.CreateAttribute("dt"))
    lxmlDate.Value = Now.ToLongDateString
    lxmlDate = Nothing
    ' A null or empty message adds no msg attribute at all.
    If (message IsNot Nothing) AndAlso (message <> "") Then
      Dim lxmlMsg As XmlAttribute = lxmlEvent.Attributes.Append(lxml.CreateAttribute("msg"))
      lxmlMsg.Value = message
      lxmlMsg = Nothing
    End If
    If (ex IsNot Nothing) Then
      Dim lxmlErr As XmlNode = lxmlEvent.AppendChild(lxml.CreateElement("err"))
      lxmlErr.InnerText = mGetExceptionDetails(ex)
      lxmlErr = Nothing
    End If
    lxmlEvent = Nothing

    ' Environment
    Dim lxmlEnv As XmlNode = lxmlRoot.AppendChild(lxml.CreateElement("env"))
    Dim lxmlClrVer As XmlAttribute = lxmlEnv.Attributes.Append(lxml.CreateAttribute("clr"))
    lxmlClrVer.Value = Environment.Version.ToString
    lxmlClrVer = Nothing
    Dim lxmlOS As XmlAttribute = lxmlEnv.Attributes.Append(lxml.CreateAttribute("os"))
    lxmlOS.Value = Environment.OSVersion.ToString
    lxmlOS = Nothing
    Dim lxmlPid As XmlAttribute = lxmlEnv.Attributes.Append(lxml.CreateAttribute("pid"))
    lxmlPid.Value = System.Diagnostics.Process.GetCurrentProcess.Id.ToString
    lxmlPid = Nothing
    lxmlEnv = Nothing

    ' Time since the program started running
    Dim lxmlRun As XmlNode = lxmlRoot.AppendChild(lxml.CreateElement("run"))
    Dim lxmlTimesRun As XmlAttribute = lxmlRun.Attributes.Append(lxml.CreateAttribute("trun"))
    ' These reflect AppStat as loaded by AppStart; if it was never called, the count is 0.
    lxmlTimesRun.Value = moStat.TimesRun.ToString
    lxmlTimesRun = Nothing
    Dim lxmlCurrentRun As XmlAttribute = lxmlRun.Attributes.Append(lxml.CreateAttribute("time"))
    lxmlCurrentRun.Value = mFormatTimespan(moStat.TotalTimeCurrent)
    lxmlCurrentRun = Nothing
    Dim lxmlTotalRunTime As XmlAttribute = lxmlRun.Attributes.Append(lxml.CreateAttribute("ttime"))
    lxmlTotalRunTime.Value = mFormatTimespan(moStat.TotalTimeAll)
    lxmlTotalRunTime = Nothing
    lxmlRun = Nothing

    ' Interesting Files that might be used.
    Dim lxmlFiles As XmlNode = lxmlRoot.AppendChild(lxml.CreateElement("files"))

    ' Lists every file under the executable's folder and all its subfolders, with the creation,
    ' last access and last write times of each.
    Dim lsDir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.ManifestModule.FullyQualifiedName)
    Dim lsFiles() As String = mGetFiles(lsDir)
    For Each lsFile As String In lsFiles
      Dim lxmlFile As XmlNode = lxmlFiles.AppendChild(lxml.CreateElement("fl"))

      ' File Name
      Dim lxmlFilename As XmlAttribute = lxmlFile.Attributes.Append(lxml.CreateAttribute("nm"))
      lxmlFilename.Value = lsFile
      lxmlFilename = Nothing

      ' Various Dates
      Dim lxmlCrDate As XmlAttribute = lxmlFile.Attributes.Append(lxml.CreateAttribute("cr"))
      lxmlCrDate.Value = File.GetCreationTime(lsFile).ToString
      lxmlCrDate = Nothing
      Dim lxmlLaDate As XmlAttribute = lxmlFile.Attributes.Append(lxml.CreateAttribute("la"))
      lxmlLaDate.Value = File.GetLastAccessTime(lsFile).ToString
      lxmlLaDate = Nothing
      Dim lxmlLwDate As XmlAttribute = lxmlFile.Attributes.Append(lxml.CreateAttribute("lw"))
      lxmlLwDate.Value = File.GetLastWriteTime(lsFile).ToString
      lxmlLwDate = Nothing

      lxmlFile = Nothing
    Next lsFile
    lxmlFiles = Nothing

    lxmlRoot = Nothing

    Return lxml
  End Function
  ''' <summary>
  ''' Only whole days, hours, minutes and seconds are shown. For example, 1 day 2 h 3 min 4.9 s
  ''' becomes "1d 2h 3m 4s".
  ''' </summary>
  Private Shared Function mFormatTimespan(ByVal timespan As TimeSpan) As String
    Dim lnDays As Integer = timespan.Days
    Dim lnHours As Integer = timespan.Hours
    Dim lnMinutes As Integer = timespan.Minutes
    Dim lnSeconds As Integer = timespan.Seconds
    Return lnDays & "d " & lnHours & "h " & lnMinutes & "m " & lnSeconds & "s"
  End Function
  ''' <summary>
  ''' Recursive and depth-first: a folder's own files come before those of its subfolders. An
  ''' unreadable folder throws, which aborts the whole report.
  ''' </summary>
  Private Shared Function mGetFiles(ByVal folderName As String) As String()
    Dim larReturn As New List(Of String)

    For Each lsFile As String In Directory.GetFiles(folderName)
      larReturn.Add(lsFile)
    Next lsFile
    For Each lsFolder As String In Directory.GetDirectories(folderName)
      larReturn.AddRange(mGetFiles(lsFolder))
    Next lsFolder

    Return larReturn.ToArray()
  End Function

  ''' <summary>
  ''' The message box appears whether or not the save succeeded, since the save failure is swallowed
  ''' above.
  ''' </summary>
  Public Shared Sub ReportEx(ByVal message As String, ByVal exception As Exception)
    Try
      Dim lxml As XmlDocument = mCreateErrorReport(message, exception)
      lxml.Save(msDumpFilename)
    Catch ex As Exception
      ' Suppress the error since we dont want to throw within the error handling code
    End Try
    MsgBox("An unexpected problem happened.  The text of the problem has been written to the file " & msDumpFilename & " could you please send this file to support@vendor.example.  The process will now attempt to recover from the error so you can work normally.")
  End Sub

  ''' <summary>
  ''' Inner exception text comes first, then the outer exception. Each append has its own Try, so a
  ''' failing ToString loses only that part.
  ''' </summary>
  Private Shared Function mGetExceptionDetails(ByVal ex As Exception) As String
    Dim lsSb As New StringBuilder
    lsSb.Append("ERR:")

    Try
      If (ex.InnerException IsNot Nothing) Then
        lsSb.Append(ex.InnerException.ToString)
      End If
    Catch : End Try
    Try
      lsSb.Append(ex.ToString)
    Catch : End Try
    Return lsSb.ToString
  End Function

End Class
