Imports Microsoft.Win32

Public Class MainTests
    <Fact>
    Sub StartAndExitKeepsRunStatistics()
        ' Clears the settings and then seeds runs and tr, so the values written at exit can be
        ' checked against known starting values.
        UserSettings.CurrentInstance.DoReset()
        UserSettings.CurrentInstance.DoSet("runs", "5")
        UserSettings.CurrentInstance.DoSet("tr", "100")
        Dim shown As Boolean
        Using t As New Timer With {.Interval = 100}
            ' The handler runs inside the message loop that Startup.main enters. It records
            ' whether the form is visible with a picture loaded, then clicks Exit so that main
            ' returns.
            AddHandler t.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of Main).FirstOrDefault()
                                   If f Is Nothing Then Return
                                   shown = f.Visible AndAlso f.picAssist.Image IsNot Nothing
                                   f.mnuExit.PerformClick()
                               End Sub
            t.Start()
            Startup.main()
        End Using
        Assert.True(shown)
        Assert.Empty(Application.OpenForms.OfType(Of Main))
        ' runs goes from 5 to 6 for one start, and tr must end between 100 and 200 after this
        ' short run.
        Assert.Equal("6", UserSettings.CurrentInstance.DoGet("runs", ""))
        Assert.InRange(CDbl(UserSettings.CurrentInstance.DoGet("tr", "")), 100, 200)
    End Sub

    <Fact>
    Sub SearchListsMatchingFilesWithSummary()
        Dim folder = NewFolder()
        MakeFile(folder, "report1.txt", "hello")
        ' Report2.txt differs in case and sits in a subfolder, so the mask matches without regard
        ' to case and subfolders are searched.
        MakeFile(Directory.CreateDirectory(Path.Combine(folder, "sub")).FullName, "Report2.txt", "", 2048)
        MakeFile(folder, "notes.log")
        Using f = Shown()
            Assert.Equal({"report1.txt", "Report2.txt"}, Search(f, folder, "report"))
            ' 5 bytes + 2048 bytes = 2053 bytes, which is shown as Total 2k.
            Assert.Equal("2 files.  Total 2k", f.lblStatus.Text)
            Dim item = f.lstFiles.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Report2.txt")
            Assert.Equal("2k", item.SubItems(2).Text)
            Assert.Empty(Search(f, folder, "nothing"))
            Assert.Equal("No files found", f.lblStatus.Text)
            Dim big = NewFolder()
            For Each name In {"big1", "big2"}
                Using s = File.Create(Path.Combine(big, name))
                    ' Two files of 1280 × 2^20 bytes total 2,684,354,560 bytes, which is above
                    ' Int32.MaxValue, so the sum needs a 64-bit value to come out as 2560M;
                    ' SetLength sizes each file without writing data.
                    s.SetLength(1280L << 20)
                End Using
            Next
            Search(f, big)
            ' The status text is already set when the search ends, so deleting the folder first
            ' does not change it.
            Directory.Delete(big, True)
            Assert.Equal("2 files.  Total 2560M", f.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Sub FilenameMaskWithAndWithoutWildcards()
        Dim folder = NewFolder()
        For Each name In {"notes.log", "Notes.txt", "anotes.log"}
            MakeFile(folder, name)
        Next
        Using f = Shown()
            ' A mask with no wildcard matches names that begin with it, in any case, so anotes.log
            ' is left out; in ?otes.log the ? stands for exactly one character.
            Assert.Equal({"notes.log", "Notes.txt"}, Search(f, folder, "NOTES"))
            Assert.Equal({"anotes.log", "notes.log"}, Search(f, folder, "*.LOG"))
            Assert.Equal({"notes.log"}, Search(f, folder, "?otes.log"))
        End Using
    End Sub

    <Fact>
    Sub SizeBoundsAreExclusive()
        Dim folder = NewFolder()
        MakeFile(folder, "a1023", "", 1023)
        MakeFile(folder, "b1024", "", 1024)
        MakeFile(folder, "c2048", "", 2048)
        MakeFile(folder, "d200k", "", 204800)
        Using f = Shown()
            Assert.Equal(4, Search(f, folder).Length)
            f.optSizeSmall.Checked = True
            Assert.Equal({"a1023"}, Search(f, folder))
            f.optSizeMedium.Checked = True
            ' Small keeps only 1023 bytes, so 1024 is outside it; medium takes the files up to
            ' 2048 bytes but not 204800.
            Assert.Equal({"a1023", "b1024", "c2048"}, Search(f, folder))
            f.optSizeSpecified.Checked = True
            f.txtSizeSpecified.Text = "2"
            f.cboSizeType.Text = "at least"
            ' Here 2 means 2048 bytes. "At least" leaves out c2048, and "at most" leaves it out
            ' too, so the specified size is exclusive in both directions.
            Assert.Equal({"d200k"}, Search(f, folder))
            f.cboSizeType.Text = "at most"
            Assert.Equal({"a1023", "b1024"}, Search(f, folder))
        End Using
    End Sub

    <Fact>
    Sub DateRangeAndDateType()
        Dim folder = NewFolder()
        Dim old = MakeFile(folder, "old.txt")
        MakeFile(folder, "new.txt")
        ' Both dates of old.txt are set two years back, so last week matches only new.txt.
        File.SetLastWriteTime(old, Now.AddYears(-2))
        File.SetLastAccessTime(old, Now.AddYears(-2))
        Using f = Shown()
            f.optRequiredDateLastWeek.Checked = True
            Assert.Equal({"new.txt"}, Search(f, folder))
            f.optRequiredDateSpecified.Checked = True
            ' old.txt's write time was set slightly before this to-date, so it falls inside the
            ' one-day range.
            f.txtRequiredFromDate.Value = Now.AddYears(-2).AddDays(-1)
            f.txtRequiredToDate.Value = Now.AddYears(-2)
            Assert.Equal({"old.txt"}, Search(f, folder))
            File.SetLastAccessTime(old, Now)
            f.optRequiredDateLastWeek.Checked = True
            ' With old.txt's access time made recent and date type index 2, old.txt matches last
            ' week again, so this type does not compare the old write time.
            f.cboDateType.SelectedIndex = 2
            Assert.Equal({"new.txt", "old.txt"}, Search(f, folder))
        End Using
    End Sub

    <Fact>
    Sub ContentsMatchWholeFileAndCase()
        Dim folder = NewFolder()
        MakeFile(folder, "a.txt", "a Needle here")
        MakeFile(folder, "b.txt", "a needle here")
        ' The match in c.txt starts after 12000 characters, so the whole file is searched. b.txt
        ' differs only in case and is left out.
        MakeFile(folder, "c.txt", "".PadRight(12000) & "Needle")
        MakeFile(Directory.CreateDirectory(Path.Combine(folder, "sub")).FullName, "d.txt", "Needle")
        Dim locked = MakeFile(folder, "locked.txt", "Needle")
        ' locked.txt stays opened with FileShare.None during the search, so the search must skip a
        ' file it cannot read and still list the rest.
        Using f = Shown(), lock As New FileStream(locked, FileMode.Open, FileAccess.Read, FileShare.None)
            f.cboContains.Text = "Needle"
            Assert.Equal({"a.txt", "c.txt", "d.txt"}, Search(f, folder))
        End Using
    End Sub

    <Fact>
    Sub PictureSearchesTemporaryInternetFiles()
        Dim folder = NewFolder()
        MakeFile(folder, "page.htm")
        Registry.SetValue(ShellFolders, "Cache", folder)
        Using f = Shown()
            ' Where index 3 together with a click on the picture starts a search, and the Cache
            ' value set above decides which folder it lists.
            f.cboWhere.SelectedIndex = 3
            Click(f.picAssist)
            PumpUntil(Function() f.mnuSearch.Text = "Search!")
            Assert.Equal("page.htm", f.lstFiles.Items(0).Text)
        End Using
    End Sub

    <Fact>
    Sub CancelStopsARunningSearch()
        Using f = Shown()
            f.cboContains.Text = "no such text anywhere"
            ' Searching /usr for text that appears nowhere keeps the search busy, so after one
            ' second it still shows Cancel, and a second click must end it within ten seconds.
            f.cboWhere.Text = "/usr"
            f.mnuSearch.PerformClick()
            Dim busy = DateTime.Now.AddSeconds(1)
            PumpUntil(Function() DateTime.Now > busy)
            Assert.Equal("Cancel", f.mnuSearch.Text)
            f.mnuSearch.PerformClick()
            PumpUntil(Function() f.mnuSearch.Text = "Search!", 10)
        End Using
    End Sub

    <Fact>
    Sub SelectAllAndUnselectAll()
        Dim folder = NewFolder()
        MakeFile(folder, "a")
        MakeFile(folder, "b")
        Using f = Shown()
            Search(f, folder)
            Click(f.lnkSelectAll)
            Assert.Equal(2, f.lstFiles.CheckedItems.Count)
            Click(f.lnkUnselectAll)
            Assert.Equal(0, f.lstFiles.CheckedItems.Count)
        End Using
    End Sub

    <Fact>
    Sub DeleteCheckedAfterConfirmation()
        Dim folder = NewFolder()
        Dim a = MakeFile(folder, "a", "12345")
        Dim b = MakeFile(folder, "b")
        Using f = Shown()
            Search(f, folder)
            Answered.Clear()
            Answer("Yes")
            Answer("OK")
            f.mnuDelete.PerformClick()
            ' With nothing checked, the first dialog is answered Yes and the second is the notice
            ' that items must be checked.
            Assert.Equal("PPCFinder: Check items to delete them", Answered(1))
            f.lstFiles.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "b").Checked = True
            ' No keeps the checked file; Yes deletes it, removes it from the list and recomputes
            ' the status from the 5 bytes of a.
            Answer("No")
            f.mnuDelete.PerformClick()
            Assert.True(File.Exists(b))
            Answer("Yes")
            f.mnuDelete.PerformClick()
            Assert.False(File.Exists(b))
            Assert.True(File.Exists(a))
            Assert.Equal({"a"}, f.lstFiles.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("1 files.  Total 5b", f.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Sub ActionsOnTheSelectedResult()
        Dim folder = NewFolder()
        ' The script touches a file next to itself, which proves that Open ran it.
        Dim script = MakeFile(folder, "run.sh", "#!/bin/sh" & vbLf & "touch ""$0.ran""" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Dim shownFolder = Recorder("fexplore.exe")
        Using f = Shown()
            Search(f, folder)
            f.lstFiles.Items(0).Selected = True
            f.mnuOpen.PerformClick()
            PumpUntil(Function() File.Exists(script & ".ran"))
            Answered.Clear()
            Answer("OK")
            f.mnuProperties.PerformClick()
            Assert.StartsWith("Properties: " & script & vbNewLine & "Size : ", Answered(0))
            f.mnuCopyClipboard.PerformClick()
            Assert.Equal(script, Clipboard.GetText())
            f.mnuShowFolder.PerformClick()
            PumpUntil(Function() File.Exists(shownFolder))
            ' Show Folder starts the recording fexplore.exe with the file's folder as its only
            ' argument.
            Assert.Equal(folder, File.ReadAllText(shownFolder))
        End Using
    End Sub

    <Fact>
    Sub FullScreenToggleAndAbout()
        Using f = Shown()
            ' Full Screen hides Panel2 and relabels the link, and a second click restores both.
            Click(f.lnkShowFull)
            Assert.False(f.Panel2.Visible)
            Assert.Equal("Show Search", f.lnkShowFull.Text)
            Click(f.lnkShowFull)
            Assert.True(f.Panel2.Visible)
            Assert.Equal("Full Screen", f.lnkShowFull.Text)
            Answered.Clear()
            Answer("OK")
            f.mnuAbout.PerformClick()
            Assert.StartsWith("About: " & SoftwareMaintenance.DoGetVersionTitle(), Answered(0))
        End Using
    End Sub
End Class
