' Runs a file search from a form: the click handler copies the form's criteria into member fields,
' then starts a below-normal-priority background thread that walks the chosen folder tree
' recursively. Each file is tested against the name mask, size limit, date range and optional
' text, and matches are marshalled to the UI thread with Invoke and added to the list as items
' that keep their full path and size. When the walk ends or is aborted, a Finally block invokes
' mEndSearch on the UI thread to show the count and total size and reset the button. Checked or
' selected list items can then be deleted, opened, shown in their folder, copied or inspected.
Imports System.IO
Imports System.Text
Imports System.Collections.Generic
Imports System.Threading

Public Class Main
  ''' <summary>
  ''' Set while a search runs and cleared by mEndSearch; the Search/Cancel handler aborts it when
  ''' the button reads Cancel.
  ''' </summary>
  Dim moSearchThread As Thread
  ''' <summary>
  ''' The criteria fields below are written by mSetSearchVars on the UI thread before the worker
  ''' starts, and then only read by the worker.
  ''' </summary>
  Dim msContains As String = ""
  Dim msMaskToSearchFor As String
  Dim msFolderToSearch As String
  Dim miRequiredSizeBytes As Integer = -1
  Dim miRequiredSizeDirection As RequiredSizeType
  ''' <summary>
  ''' mSetSearchVars widens these bounds to whole days, from 00:00:01 of the start day to 23:59:59
  ''' of the end day.
  ''' </summary>
  Dim mdFromDate As DateTime = DateTime.MinValue
  Dim mdToDate As DateTime = DateTime.MaxValue
  Dim miDateType As DateType

  ''' <summary>
  ''' The button text doubles as the state: it reads Search! when idle and Cancel while a search
  ''' thread runs, so the same click either starts or cancels a search.
  ''' </summary>
  Private Sub mnuSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSearch.Click, picAssist.Click
    Try
      If mnuSearch.Text = "Search!" Then
        mStartSearch()
      Else
        If moSearchThread IsNot Nothing Then
          ' Aborting raises ThreadAbortException in the worker, which mSearch swallows; its
          ' Finally block still invokes mEndSearch to reset the form.
          moSearchThread.Abort()
        End If
      End If
    Catch ex As Exception
      Aer.ReportEx(ex)
    End Try
  End Sub
  Private Sub mStartSearch()
    mnuSearch.Text = "Cancel"
    Status("Searching...")
    ' Criteria are captured before the thread starts so the worker reads fields rather than
    ' controls.
    mSetSearchVars()
    lstFiles.Items.Clear()
    moSearchThread = New Thread(AddressOf mSearch)
    moSearchThread.Priority = ThreadPriority.BelowNormal
    moSearchThread.Start()
    Me.picAssist.Image = My.Resources.searchassistantlooking
  End Sub
  ''' <summary>
  ''' Reached only through Invoke from mSearch's Finally block, so it runs on the UI thread after
  ''' both normal completion and cancellation.
  ''' </summary>
  Private Sub mEndSearch()
    ShowFilesSummary()
    moSearchThread = Nothing
    mnuSearch.Text = "Search!"
    Me.picAssist.Image = My.Resources.searchassistant
  End Sub
  Private Sub mSetSearchVars()
    ' A name with no wildcard becomes a prefix match: report becomes report* and then REPORT*;
    ' uppercasing both the mask and the file name makes the Like test ignore case.
    If txtFilename.Text.IndexOf("*") <> -1 OrElse txtFilename.Text.IndexOf("?") <> -1 Then
      msMaskToSearchFor = txtFilename.Text
    Else
      msMaskToSearchFor = txtFilename.Text + "*"
    End If
    msMaskToSearchFor = msMaskToSearchFor.ToUpper
    If cboWhere.Text = "Everywhere" Then
      ' A lone backslash is the root of the current drive, so the walk starts from the top.
      msFolderToSearch = "\"
    ElseIf cboWhere.Text = "Temporary Internet Files" Then
      msFolderToSearch = BrowserServices.TemporaryInternetFiles()
    Else
      msFolderToSearch = cboWhere.Text
    End If

    msContains = cboContains.Text

    If optSizeSpecified.Checked Then
      Try
        ' Val reads the leading number of the text, so 2.5 gives 2.5 * 1024 = 2560 bytes and text
        ' with no leading number gives 0; a value too large for Integer makes CInt throw.
        miRequiredSizeBytes = CInt(Val(txtSizeSpecified.Text) * 1024)
        ' Any entry containing most sets an upper limit; every other entry sets a lower limit.
        If cboSizeType.Text.IndexOf("most") > -1 Then
          miRequiredSizeDirection = RequiredSizeType.AtMost
        Else
          miRequiredSizeDirection = RequiredSizeType.AtLeast
        End If
      Catch
        ' If the conversion fails, the size test is turned off rather than stopping the search.
        miRequiredSizeDirection = RequiredSizeType.None
        miRequiredSizeBytes = 0
      End Try
    ElseIf optSizeSmall.Checked Then
      ' Small means under 1024 bytes and medium under 102400, since AtMost is tested strictly.
      miRequiredSizeBytes = 1024
      miRequiredSizeDirection = RequiredSizeType.AtMost
    ElseIf optSizeMedium.Checked Then
      miRequiredSizeBytes = 102400
      miRequiredSizeDirection = RequiredSizeType.AtMost
    Else
      miRequiredSizeBytes = 0
      miRequiredSizeDirection = RequiredSizeType.None
    End If

    If optRequiredDateLastWeek.Checked Then
      mdFromDate = DateTime.Now.AddDays(-7)
      mdToDate = DateTime.Now
    ElseIf optRequiredDateSpecified.Checked Then
      mdFromDate = txtRequiredFromDate.Value
      mdToDate = txtRequiredToDate.Value
    Else
      mdFromDate = DateTime.MinValue
      mdToDate = DateTime.MaxValue
    End If


    ' Rebuilding each date from its long date string drops the time of day: a last-week search
    ' started at 15:30 runs from 00:00:01 seven days back to 23:59:59 today.
    mdFromDate = DateTime.Parse(mdFromDate.ToLongDateString + " 00:00:01")
    mdToDate = DateTime.Parse(mdToDate.ToLongDateString + " 23:59:59")
    ' The selected index is stored straight into DateType, so the combo's entries must match the
    ' enum's values by position.
    miDateType = cboDateType.SelectedIndex
  End Sub
  Private Sub mSearch()
    Try
      mFindFiles(msFolderToSearch)
    Catch ex As Threading.ThreadAbortException
    Catch ex As Exception
      Aer.ReportEx("Search Failed", ex)
    Finally
      ' Invoke runs mEndSearch on the UI thread and blocks the worker until it returns.
      Invoke(New ThreadStart(AddressOf mEndSearch))
    End Try

  End Sub
  Private Delegate Sub mReportFileDelegate(ByVal filename As String)
  ''' <summary>
  ''' Called on the UI thread through Invoke; building the item reads the file's size and write
  ''' time.
  ''' </summary>
  Private Sub mReportFile(ByVal filename As String)
    Dim oItem As mListItem = New mListItem(filename)
    lstFiles.Items.Add(oItem)
  End Sub
  Private Delegate Sub mStatusDelegate(ByVal text As String)
  Private Sub mStatus(ByVal text As String)
    lblStatus.Text = text
  End Sub
  ''' <summary>
  ''' Callable from either thread: from the worker it marshals the update with Invoke, on the UI
  ''' thread it sets the label directly.
  ''' </summary>
  Private Sub Status(ByVal text As String)
    Dim del As New mStatusDelegate(AddressOf mStatus)
    If Me.InvokeRequired Then
      Me.Invoke(del, New Object() {text})
    Else
      mStatus(text)
    End If
  End Sub
  ''' <summary>
  ''' Sums the size cached in each item, so three files of 1000, 2000 and 500 bytes total 3500,
  ''' shown as 3.4k.
  ''' </summary>
  Private Sub ShowFilesSummary()
    If (lstFiles.Items.Count = 0) Then
      mStatus("No files found")
    Else
      Dim iSize As Long
      For Each oItem As mListItem In lstFiles.Items
        iSize += oItem.FileSize
      Next
      Status(lstFiles.Items.Count & " files.  Total " + GetFileSizeDescr(iSize))
    End If
  End Sub


  Private Sub mFindFiles(ByVal folder As String)
    ' Static local shared by all recursive calls and counting the current nesting: the start
    ' folder is depth 1 and its children depth 2, so only those two levels update the status
    ' label.
    Static miRecurseDepth As Integer = 0
    ' A folder that cannot be listed ends only that folder's part of the walk, and Finally still
    ' restores the depth count.
    Try
      miRecurseDepth += 1
      If Not Directory.Exists(folder) Then Exit Sub
      If miRecurseDepth < 3 Then Status("Searching " + folder)
      Dim file As String
      For Each file In System.IO.Directory.GetFiles(folder)
        ' A file that cannot be checked, such as a locked one, is skipped and the search goes on.
        Try
          If mbDoesFileMatchCriteria(file) Then
            Invoke(New mReportFileDelegate(AddressOf mReportFile), New Object() {file})
          End If
        Catch
        End Try
      Next
      Dim subFolder As String
      ' Subfolders are walked depth first, after the files of the current folder.
      For Each subFolder In System.IO.Directory.GetDirectories(folder)
        mFindFiles(subFolder)
      Next
    Catch
    Finally
      miRecurseDepth -= 1
    End Try
  End Sub
  ''' <summary>
  ''' Cheaper tests run first and each failure returns False at once, so the file is opened for its
  ''' content only when name, size and date all pass.
  ''' </summary>
  Private Function mbDoesFileMatchCriteria(ByVal filename As String) As Boolean
    'Will the file name do?
    If Not Path.GetFileName(filename.ToUpper) Like msMaskToSearchFor Then Return False

    'Is the file size right ?
    Select Case miRequiredSizeDirection
      Case Main.RequiredSizeType.AtLeast
        ' Both limits are strict: a file exactly at the limit fails AtLeast and AtMost alike,
        ' while None skips the size test.
        If GetFileSize(filename) <= miRequiredSizeBytes Then Return False
      Case Main.RequiredSizeType.AtMost
        If GetFileSize(filename) >= miRequiredSizeBytes Then Return False

    End Select

    'Is the date right ?
    Dim oFileDateToCheck As DateTime
    ' Any other index, including -1 when nothing is selected, falls back to the last write time.
    Select Case miDateType
      Case DateType.Created
        oFileDateToCheck = File.GetCreationTime(filename)
      Case DateType.LastAccessed
        oFileDateToCheck = File.GetLastAccessTime(filename)
      Case Else
        oFileDateToCheck = File.GetLastWriteTime(filename)
    End Select
    If oFileDateToCheck > mdToDate OrElse oFileDateToCheck < mdFromDate Then Return False

    'Does the file contain what you're looking for?
    If msContains <> "" Then
      Dim bIsMatch As Boolean = False
      Dim oFileStream As FileStream = File.OpenRead(filename)
      Try
        ' The buffer starts at 9000 bytes and grows to the file length for larger files, so the
        ' read covers the file; a shorter file leaves the rest of the buffer as zero bytes.
        Dim iBytesToRead As Integer = 9000
        If iBytesToRead < oFileStream.Length Then iBytesToRead = CInt(oFileStream.Length)
        Dim abResults() As Byte = New Byte(iBytesToRead) {}
        oFileStream.Read(abResults, 0, iBytesToRead)
        oFileStream.Flush()
        Dim oEncoding As ASCIIEncoding = New ASCIIEncoding
        ' ASCII decoding turns bytes above 127 into question marks, and IndexOf is case sensitive,
        ' so the text must appear as plain ASCII in the same case.
        Dim sAttempt As String = oEncoding.GetString(abResults, 0, iBytesToRead)
        If sAttempt.IndexOf(msContains) <> -1 Then bIsMatch = True
      Finally
        oFileStream.Close()
      End Try
      oFileStream = Nothing
      If Not bIsMatch Then Return False
    End If

    Return True
  End Function
  ''' <summary>
  ''' None disables the size test; AtMost and AtLeast compare against miRequiredSizeBytes.
  ''' </summary>
  Private Enum RequiredSizeType
    None = 0
    AtMost = 1
    AtLeast = 2
  End Enum
   ''' <summary>
   ''' mSetSearchVars assigns cboDateType.SelectedIndex directly, so these values stand for the
   ''' combo's positions.
   ''' </summary>
   Private Enum DateType
    LastModified = 0
    Created = 1
    LastAccessed = 2
  End Enum
  ''' <summary>
  ''' Selecting index 0 gives each combo a starting value that mSetSearchVars can read.
  ''' </summary>
  Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    cboWhere.SelectedIndex = 0
    cboSizeType.SelectedIndex = 0
    cboDateType.SelectedIndex = 0
    txtRequiredFromDate.Value = Now
    txtRequiredToDate.Value = Now
  End Sub

  Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Returns 0 for a file whose length cannot be read, so with a positive limit such a file passes
  ''' AtMost and fails AtLeast.
  ''' </summary>
  Public Shared Function GetFileSize(ByVal filename As String) As Long
    Try
      Dim oFileInfo As FileInfo = New FileInfo(filename)
      Return oFileInfo.Length
    Catch
      Return 0
    End Try
   End Function
   ''' <summary>
   ''' Above 1 MiB the size is shown in M, above 400 bytes in k, otherwise in bytes: 1572864 gives
   ''' 1.5M, 500 gives 0.5k and 400 gives 400b.
   ''' </summary>
   Public Shared Function GetFileSizeDescr(ByVal fileSize As Long) As String
    If fileSize > 2 ^ 20 Then
      Return Math.Round(fileSize / (2 ^ 20), 1).ToString + "M"
    ElseIf fileSize > 400 Then
      Return Math.Round(fileSize / 1024, 1).ToString + "k"
    Else
      Return fileSize.ToString + "b"
    End If
  End Function

  Private Sub lnkSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSelectAll.Click
    mSetCheckedOnList(True)
  End Sub
  Private Sub lnkUnselectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUnselectAll.Click
    mSetCheckedOnList(False)
  End Sub
  Private Sub mSetCheckedOnList(ByVal checked As Boolean)
    For Each oItem As ListViewItem In lstFiles.Items
      oItem.Checked = checked
    Next
  End Sub
  ''' <summary>
  ''' Walks the list from the end, collects each deleted item and removes them all afterwards, so
  ''' the indexes used in the loop stay valid.
  ''' </summary>
  Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
    If MsgBox("Are you sure you want delete these file(s)?", MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.No Then Exit Sub
    Dim bOneFound As Boolean = False
    Dim oToGo As New List(Of mListItem)
    Dim i As Integer
    For i = lstFiles.Items.Count - 1 To 0 Step -1
      If lstFiles.Items(i).Checked Then
        Try
          Dim oInfo As mListItem = CType(lstFiles.Items(i), mListItem)
          bOneFound = True
          Try
            Dim theFileInfo As New FileInfo(oInfo.FullFilename)
            ' Clearing the attributes lets read-only files be deleted; if that fails, the delete
            ' is still attempted.
            theFileInfo.Attributes = FileAttributes.Normal
          Catch
          End Try
          File.Delete(oInfo.FullFilename)
          oToGo.Add(oInfo)
        Catch ex As System.Exception
          ' Cancel stops further deletions, but the files already deleted are still removed from
          ' the list below.
          If MsgBox("Unable to delete the file " & CType(lstFiles.Items(i), mListItem).FullFilename & " perhaps it is locked.  If you want to delete this file you may need to restart your device and try again. (" & ex.Message & ")", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit For
        End Try
      End If
    Next
    For Each item As mListItem In oToGo
      lstFiles.Items.Remove(item)
    Next
    ' bOneFound is set for every checked item, even one whose deletion failed.
    If bOneFound = False Then
      MsgBox("Check items to delete them", MsgBoxStyle.Information)
    Else
      ShowFilesSummary()
    End If
  End Sub



  Private Sub mnuShowFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShowFolder.Click
    If lstFiles.SelectedIndices.Count > 0 Then
      Dim filespec As String = CType(lstFiles.Items(lstFiles.SelectedIndices(0)), mListItem).FullFilename
      Try
        ' Only the first selected item is used; any failure to start the explorer is reported as a
        ' missing folder.
        System.Diagnostics.Process.Start("fexplore.exe", System.IO.Path.GetDirectoryName(filespec))
      Catch
        MsgBox("Cannot find the requested folder")
      End Try
    End If
  End Sub

  Private Sub mnuCopyClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopyClipboard.Click
    If lstFiles.SelectedIndices.Count > 0 Then
      Dim filespec As String = CType(lstFiles.Items(lstFiles.SelectedIndices(0)), mListItem).FullFilename
      Clipboard.SetDataObject(filespec)
    End If
  End Sub

  ''' <summary>
  ''' Returns Nothing when no item is selected, which callers check before use.
  ''' </summary>
  Private Function mGetCurrentlySelectedItem() As mListItem
    If lstFiles.SelectedIndices.Count > 0 Then
      Return CType(lstFiles.Items(lstFiles.SelectedIndices(0)), mListItem)
    End If
    Return Nothing
  End Function
  Private Sub lnkShowFull_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkShowFull.Click
    ' The link text tracks whether the search panel is showing.
    Panel2.Visible = Not Panel2.Visible

    If lnkShowFull.Text = "Full Screen" Then
      lnkShowFull.Text = "Show Search"
    Else
      lnkShowFull.Text = "Full Screen"
    End If
  End Sub

  Private Sub mnuProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProperties.Click
    Dim oProp As mListItem = mGetCurrentlySelectedItem()
    If oProp Is Nothing Then Exit Sub
    MsgBox(oProp.ToString, MsgBoxStyle.Information, "Properties")
  End Sub

  Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
    Dim oProp As mListItem = mGetCurrentlySelectedItem()
    If oProp Is Nothing Then Exit Sub

    Dim pi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
    ' Shell execution lets the system choose the program associated with the file's type.
    pi.UseShellExecute = True
    pi.FileName = oProp.FullFilename

    System.Diagnostics.Process.Start(pi)
  End Sub

  ''' <summary>
  ''' One found file: Text is the file name, followed by date and size subitems, while the full path
  ''' and the size read at construction are kept for later commands.
  ''' </summary>
  Private Class mListItem
    Inherits ListViewItem
    Dim miFileSize As Long = 0
    Public FullFilename As String
    Public Sub New(ByVal filename As String)
      MyBase.New()
      ' The size is read once here, so totals reflect each file's size when it was found.
      miFileSize = GetFileSize(filename)
      FullFilename = filename
      Me.Text = Path.GetFileName(filename)
      Me.SubItems.Add(DateDescr)
      Me.SubItems.Add(FileSizeDescr)
    End Sub
    Public Function FileSizeDescr() As String
      Return GetFileSizeDescr(FileSize)
    End Function

    Public Function FileSize() As Long
      Return miFileSize
    End Function
    Public Function DateDescr() As String
      Return mFormatAsLittleDate(File.GetLastWriteTime(FullFilename))
    End Function
    ''' <summary>
    ''' Today's dates show the time in 12-hour form, so 14:05 shows 02:05; other dates this year
    ''' show as 07 Mar, and older ones as the short date.
    ''' </summary>
    Private Shared Function mFormatAsLittleDate(ByVal someDate As DateTime) As String
      If (someDate.DayOfYear = Now.DayOfYear AndAlso someDate.Year = Now.Year) Then
        Return someDate.ToString("hh:mm")
      ElseIf (someDate.Year = Now.Year) Then
        Return someDate.ToString("dd MMM")
      Else
        Return someDate.ToShortDateString
      End If
    End Function
    ''' <summary>
    ''' If a file date cannot be read, the lines gathered up to then are returned.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
      Dim oStr As StringBuilder = New StringBuilder
      oStr.Append(FullFilename + vbNewLine)
      Try
        oStr.Append("Size : " & Me.FileSizeDescr & "(" & FileSize.ToString & ")" & vbNewLine)
        oStr.Append("Modified : " & mFormatAsLittleDate(File.GetLastWriteTime(FullFilename)) & vbNewLine)
        oStr.Append("Created : " & mFormatAsLittleDate(File.GetCreationTime(FullFilename)) & vbNewLine)
        oStr.Append("Last Accessed : " & mFormatAsLittleDate(File.GetLastAccessTime(FullFilename)) & vbNewLine)
      Catch
      End Try
      Return oStr.ToString
    End Function
  End Class

  Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

    MsgBox(SoftwareMaintenance.DoGetVersionTitle() & vbNewLine & "By Sam Example" & vbNewLine & "Dedicated to XYZ 2006" & vbNewLine & "http://www.author.example", MsgBoxStyle.Information, "About")
  End Sub

End Class
