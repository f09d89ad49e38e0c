<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuSearch = New System.Windows.Forms.MenuItem()
        Me.lstFiles = New System.Windows.Forms.ListView()
        Me.clmName = New System.Windows.Forms.ColumnHeader()
        Me.clmDate = New System.Windows.Forms.ColumnHeader()
        Me.clmSize = New System.Windows.Forms.ColumnHeader()
        Me.mnuFileItem = New System.Windows.Forms.ContextMenu()
        Me.mnuDelete = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuOpen = New System.Windows.Forms.MenuItem()
        Me.mnuProperties = New System.Windows.Forms.MenuItem()
        Me.mnuCopyClipboard = New System.Windows.Forms.MenuItem()
        Me.mnuShowFolder = New System.Windows.Forms.MenuItem()
        Me.mnuSep = New System.Windows.Forms.MenuItem()
        Me.mnuCancel = New System.Windows.Forms.MenuItem()
        Me.lnkSelectAll = New System.Windows.Forms.LinkLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lnkShowFull = New System.Windows.Forms.LinkLabel()
        Me.lnkUnselectAll = New System.Windows.Forms.LinkLabel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tabSearchOptions = New System.Windows.Forms.TabControl()
        Me.tabGeneral = New System.Windows.Forms.TabPage()
        Me.picAssist = New System.Windows.Forms.PictureBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboWhere = New System.Windows.Forms.ComboBox()
        Me.txtFilename = New System.Windows.Forms.ComboBox()
        Me.tabSize = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSizeSpecified = New System.Windows.Forms.TextBox()
        Me.optSizeSpecified = New System.Windows.Forms.RadioButton()
        Me.optSizeMedium = New System.Windows.Forms.RadioButton()
        Me.optSizeSmall = New System.Windows.Forms.RadioButton()
        Me.optSizeDontKnow = New System.Windows.Forms.RadioButton()
        Me.cboSizeType = New System.Windows.Forms.ComboBox()
        Me.tabWhen = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtRequiredFromDate = New System.Windows.Forms.DateTimePicker()
        Me.txtRequiredToDate = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.optRequiredDateSpecified = New System.Windows.Forms.RadioButton()
        Me.optRequiredDateLastWeek = New System.Windows.Forms.RadioButton()
        Me.optRequiredDateNone = New System.Windows.Forms.RadioButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboDateType = New System.Windows.Forms.ComboBox()
        Me.tabContents = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboContains = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tabSearchOptions.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.tabSize.SuspendLayout()
        Me.tabWhen.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.tabContents.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.mnuFile)
        Me.mainMenu1.MenuItems.Add(Me.mnuSearch)
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.Add(Me.mnuAbout)
        Me.mnuFile.MenuItems.Add(Me.MenuItem3)
        Me.mnuFile.MenuItems.Add(Me.mnuExit)
        Me.mnuFile.Text = "File"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Text = "Exit"
        '
        'mnuSearch
        '
        Me.mnuSearch.Text = "Search!"
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFiles.CheckBoxes = True
        Me.lstFiles.Columns.Add(Me.clmName)
        Me.lstFiles.Columns.Add(Me.clmDate)
        Me.lstFiles.Columns.Add(Me.clmSize)
        Me.lstFiles.ContextMenu = Me.mnuFileItem
        Me.lstFiles.Location = New System.Drawing.Point(3, 3)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(234, 99)
        Me.lstFiles.TabIndex = 1
        Me.lstFiles.View = System.Windows.Forms.View.Details
        '
        'clmName
        '
        Me.clmName.Text = "Name"
        Me.clmName.Width = 126
        '
        'clmDate
        '
        Me.clmDate.Text = "Date"
        Me.clmDate.Width = 55
        '
        'clmSize
        '
        Me.clmSize.Text = "Size"
        Me.clmSize.Width = 50
        '
        'mnuFileItem
        '
        Me.mnuFileItem.MenuItems.Add(Me.mnuDelete)
        Me.mnuFileItem.MenuItems.Add(Me.MenuItem1)
        Me.mnuFileItem.MenuItems.Add(Me.mnuOpen)
        Me.mnuFileItem.MenuItems.Add(Me.mnuProperties)
        Me.mnuFileItem.MenuItems.Add(Me.mnuCopyClipboard)
        Me.mnuFileItem.MenuItems.Add(Me.mnuShowFolder)
        Me.mnuFileItem.MenuItems.Add(Me.mnuSep)
        Me.mnuFileItem.MenuItems.Add(Me.mnuCancel)
        '
        'mnuDelete
        '
        Me.mnuDelete.Text = "&Delete Checked"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuOpen
        '
        Me.mnuOpen.Text = "Open..."
        '
        'mnuProperties
        '
        Me.mnuProperties.Text = "Properties..."
        '
        'mnuCopyClipboard
        '
        Me.mnuCopyClipboard.Text = "Copy path to clipboard"
        '
        'mnuShowFolder
        '
        Me.mnuShowFolder.Text = "Show Folder..."
        '
        'mnuSep
        '
        Me.mnuSep.Text = "-"
        '
        'mnuCancel
        '
        Me.mnuCancel.Text = "&Cancel"
        '
        'lnkSelectAll
        '
        Me.lnkSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkSelectAll.Location = New System.Drawing.Point(3, 105)
        Me.lnkSelectAll.Name = "lnkSelectAll"
        Me.lnkSelectAll.Size = New System.Drawing.Size(68, 19)
        Me.lnkSelectAll.TabIndex = 2
        Me.lnkSelectAll.Text = "Select All"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lnkShowFull)
        Me.Panel1.Controls.Add(Me.lnkUnselectAll)
        Me.Panel1.Controls.Add(Me.lstFiles)
        Me.Panel1.Controls.Add(Me.lnkSelectAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 144)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 124)
        '
        'lnkShowFull
        '
        Me.lnkShowFull.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkShowFull.Location = New System.Drawing.Point(141, 105)
        Me.lnkShowFull.Name = "lnkShowFull"
        Me.lnkShowFull.Size = New System.Drawing.Size(96, 19)
        Me.lnkShowFull.TabIndex = 3
        Me.lnkShowFull.Text = "Full Screen"
        '
        'lnkUnselectAll
        '
        Me.lnkUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkUnselectAll.Location = New System.Drawing.Point(63, 105)
        Me.lnkUnselectAll.Name = "lnkUnselectAll"
        Me.lnkUnselectAll.Size = New System.Drawing.Size(72, 19)
        Me.lnkUnselectAll.TabIndex = 3
        Me.lnkUnselectAll.Text = "Unselect All"
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 134)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(240, 10)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tabSearchOptions)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 134)
        '
        'tabSearchOptions
        '
        Me.tabSearchOptions.Controls.Add(Me.tabGeneral)
        Me.tabSearchOptions.Controls.Add(Me.tabSize)
        Me.tabSearchOptions.Controls.Add(Me.tabWhen)
        Me.tabSearchOptions.Controls.Add(Me.tabContents)
        Me.tabSearchOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSearchOptions.Location = New System.Drawing.Point(0, 0)
        Me.tabSearchOptions.Name = "tabSearchOptions"
        Me.tabSearchOptions.SelectedIndex = 0
        Me.tabSearchOptions.Size = New System.Drawing.Size(240, 134)
        Me.tabSearchOptions.TabIndex = 1
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.picAssist)
        Me.tabGeneral.Controls.Add(Me.lblStatus)
        Me.tabGeneral.Controls.Add(Me.Label3)
        Me.tabGeneral.Controls.Add(Me.Label1)
        Me.tabGeneral.Controls.Add(Me.cboWhere)
        Me.tabGeneral.Controls.Add(Me.txtFilename)
        Me.tabGeneral.Location = New System.Drawing.Point(0, 0)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(240, 111)
        Me.tabGeneral.Text = "General"
        '
        'picAssist
        '
        Me.picAssist.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picAssist.Image = CType(resources.GetObject("picAssist.Image"), System.Drawing.Image)
        Me.picAssist.Location = New System.Drawing.Point(178, 22)
        Me.picAssist.Name = "picAssist"
        Me.picAssist.Size = New System.Drawing.Size(54, 65)
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblStatus.Location = New System.Drawing.Point(7, 91)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(226, 20)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 15)
        Me.Label3.Text = "Look in:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 16)
        Me.Label1.Text = "All or part of the filename:"
        '
        'cboWhere
        '
        Me.cboWhere.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboWhere.Items.Add("Everywhere")
        Me.cboWhere.Items.Add("\My Documents")
        Me.cboWhere.Items.Add("\Storage Card")
        Me.cboWhere.Items.Add("Temporary Internet Files")
        Me.cboWhere.Items.Add("\Program Files")
        Me.cboWhere.Items.Add("\Windows")
        Me.cboWhere.Location = New System.Drawing.Point(3, 66)
        Me.cboWhere.Name = "cboWhere"
        Me.cboWhere.Size = New System.Drawing.Size(164, 22)
        Me.cboWhere.TabIndex = 16
        '
        'txtFilename
        '
        Me.txtFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilename.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.txtFilename.Location = New System.Drawing.Point(3, 23)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(164, 22)
        Me.txtFilename.TabIndex = 15
        Me.txtFilename.Text = "*"
        '
        'tabSize
        '
        Me.tabSize.Controls.Add(Me.Label4)
        Me.tabSize.Controls.Add(Me.txtSizeSpecified)
        Me.tabSize.Controls.Add(Me.optSizeSpecified)
        Me.tabSize.Controls.Add(Me.optSizeMedium)
        Me.tabSize.Controls.Add(Me.optSizeSmall)
        Me.tabSize.Controls.Add(Me.optSizeDontKnow)
        Me.tabSize.Controls.Add(Me.cboSizeType)
        Me.tabSize.Location = New System.Drawing.Point(0, 0)
        Me.tabSize.Name = "tabSize"
        Me.tabSize.Size = New System.Drawing.Size(232, 108)
        Me.tabSize.Text = "Size"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(215, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 17)
        Me.Label4.Text = "K"
        '
        'txtSizeSpecified
        '
        Me.txtSizeSpecified.Location = New System.Drawing.Point(103, 86)
        Me.txtSizeSpecified.Name = "txtSizeSpecified"
        Me.txtSizeSpecified.Size = New System.Drawing.Size(107, 21)
        Me.txtSizeSpecified.TabIndex = 2
        Me.txtSizeSpecified.Text = "800"
        '
        'optSizeSpecified
        '
        Me.optSizeSpecified.Dock = System.Windows.Forms.DockStyle.Top
        Me.optSizeSpecified.Location = New System.Drawing.Point(0, 60)
        Me.optSizeSpecified.Name = "optSizeSpecified"
        Me.optSizeSpecified.Size = New System.Drawing.Size(232, 20)
        Me.optSizeSpecified.TabIndex = 1
        Me.optSizeSpecified.TabStop = False
        Me.optSizeSpecified.Text = "Specify Size"
        '
        'optSizeMedium
        '
        Me.optSizeMedium.Dock = System.Windows.Forms.DockStyle.Top
        Me.optSizeMedium.Location = New System.Drawing.Point(0, 40)
        Me.optSizeMedium.Name = "optSizeMedium"
        Me.optSizeMedium.Size = New System.Drawing.Size(232, 20)
        Me.optSizeMedium.TabIndex = 1
        Me.optSizeMedium.TabStop = False
        Me.optSizeMedium.Text = "Medium (Less than 100K)"
        '
        'optSizeSmall
        '
        Me.optSizeSmall.Dock = System.Windows.Forms.DockStyle.Top
        Me.optSizeSmall.Location = New System.Drawing.Point(0, 20)
        Me.optSizeSmall.Name = "optSizeSmall"
        Me.optSizeSmall.Size = New System.Drawing.Size(232, 20)
        Me.optSizeSmall.TabIndex = 1
        Me.optSizeSmall.TabStop = False
        Me.optSizeSmall.Text = "Small (less than 1K)"
        '
        'optSizeDontKnow
        '
        Me.optSizeDontKnow.Checked = True
        Me.optSizeDontKnow.Dock = System.Windows.Forms.DockStyle.Top
        Me.optSizeDontKnow.Location = New System.Drawing.Point(0, 0)
        Me.optSizeDontKnow.Name = "optSizeDontKnow"
        Me.optSizeDontKnow.Size = New System.Drawing.Size(232, 20)
        Me.optSizeDontKnow.TabIndex = 1
        Me.optSizeDontKnow.Text = "Don't Know"
        '
        'cboSizeType
        '
        Me.cboSizeType.Items.Add("at least")
        Me.cboSizeType.Items.Add("at most")
        Me.cboSizeType.Location = New System.Drawing.Point(17, 86)
        Me.cboSizeType.Name = "cboSizeType"
        Me.cboSizeType.Size = New System.Drawing.Size(80, 22)
        Me.cboSizeType.TabIndex = 0
        '
        'tabWhen
        '
        Me.tabWhen.Controls.Add(Me.Panel3)
        Me.tabWhen.Controls.Add(Me.optRequiredDateSpecified)
        Me.tabWhen.Controls.Add(Me.optRequiredDateLastWeek)
        Me.tabWhen.Controls.Add(Me.optRequiredDateNone)
        Me.tabWhen.Controls.Add(Me.Panel4)
        Me.tabWhen.Location = New System.Drawing.Point(0, 0)
        Me.tabWhen.Name = "tabWhen"
        Me.tabWhen.Size = New System.Drawing.Size(232, 108)
        Me.tabWhen.Text = "When"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Controls.Add(Me.txtRequiredFromDate)
        Me.Panel3.Controls.Add(Me.txtRequiredToDate)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 84)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(232, 25)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(118, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(21, 19)
        Me.Label6.Text = "To"
        '
        'txtRequiredFromDate
        '
        Me.txtRequiredFromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtRequiredFromDate.Location = New System.Drawing.Point(32, 0)
        Me.txtRequiredFromDate.Name = "txtRequiredFromDate"
        Me.txtRequiredFromDate.Size = New System.Drawing.Size(80, 22)
        Me.txtRequiredFromDate.TabIndex = 0
        '
        'txtRequiredToDate
        '
        Me.txtRequiredToDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtRequiredToDate.Location = New System.Drawing.Point(141, 0)
        Me.txtRequiredToDate.Name = "txtRequiredToDate"
        Me.txtRequiredToDate.Size = New System.Drawing.Size(80, 22)
        Me.txtRequiredToDate.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(0, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 19)
        Me.Label5.Text = "From"
        '
        'optRequiredDateSpecified
        '
        Me.optRequiredDateSpecified.Dock = System.Windows.Forms.DockStyle.Top
        Me.optRequiredDateSpecified.Location = New System.Drawing.Point(0, 64)
        Me.optRequiredDateSpecified.Name = "optRequiredDateSpecified"
        Me.optRequiredDateSpecified.Size = New System.Drawing.Size(232, 20)
        Me.optRequiredDateSpecified.TabIndex = 4
        Me.optRequiredDateSpecified.TabStop = False
        Me.optRequiredDateSpecified.Text = "Specify dates"
        '
        'optRequiredDateLastWeek
        '
        Me.optRequiredDateLastWeek.Dock = System.Windows.Forms.DockStyle.Top
        Me.optRequiredDateLastWeek.Location = New System.Drawing.Point(0, 44)
        Me.optRequiredDateLastWeek.Name = "optRequiredDateLastWeek"
        Me.optRequiredDateLastWeek.Size = New System.Drawing.Size(232, 20)
        Me.optRequiredDateLastWeek.TabIndex = 3
        Me.optRequiredDateLastWeek.TabStop = False
        Me.optRequiredDateLastWeek.Text = "Modified within last week"
        '
        'optRequiredDateNone
        '
        Me.optRequiredDateNone.Checked = True
        Me.optRequiredDateNone.Dock = System.Windows.Forms.DockStyle.Top
        Me.optRequiredDateNone.Location = New System.Drawing.Point(0, 24)
        Me.optRequiredDateNone.Name = "optRequiredDateNone"
        Me.optRequiredDateNone.Size = New System.Drawing.Size(232, 20)
        Me.optRequiredDateNone.TabIndex = 2
        Me.optRequiredDateNone.Text = "Don't know"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.cboDateType)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(232, 24)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 18)
        Me.Label7.Text = "Date"
        '
        'cboDateType
        '
        Me.cboDateType.Items.Add("Last Modified")
        Me.cboDateType.Items.Add("Created")
        Me.cboDateType.Items.Add("Last Accessed")
        Me.cboDateType.Location = New System.Drawing.Point(48, 2)
        Me.cboDateType.Name = "cboDateType"
        Me.cboDateType.Size = New System.Drawing.Size(183, 22)
        Me.cboDateType.TabIndex = 0
        '
        'tabContents
        '
        Me.tabContents.Controls.Add(Me.Label2)
        Me.tabContents.Controls.Add(Me.cboContains)
        Me.tabContents.Location = New System.Drawing.Point(0, 0)
        Me.tabContents.Name = "tabContents"
        Me.tabContents.Size = New System.Drawing.Size(232, 108)
        Me.tabContents.Text = "Contents"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(183, 16)
        Me.Label2.Text = "A word or phrase in the file:"
        '
        'cboContains
        '
        Me.cboContains.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboContains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboContains.Location = New System.Drawing.Point(3, 23)
        Me.cboContains.Name = "cboContains"
        Me.cboContains.Size = New System.Drawing.Size(222, 22)
        Me.cboContains.TabIndex = 19
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel2)
        Me.Menu = Me.mainMenu1
        Me.Name = "Main"
        Me.Text = "Find Files"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.tabSearchOptions.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabSize.ResumeLayout(False)
        Me.tabWhen.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.tabContents.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstFiles As System.Windows.Forms.ListView
    Friend WithEvents lnkSelectAll As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSearch As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tabSearchOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tabSize As System.Windows.Forms.TabPage
    Friend WithEvents tabWhen As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboWhere As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilename As System.Windows.Forms.ComboBox
    Friend WithEvents tabContents As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboContains As System.Windows.Forms.ComboBox
    Friend WithEvents clmName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents cboSizeType As System.Windows.Forms.ComboBox
    Friend WithEvents txtRequiredFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents optSizeMedium As System.Windows.Forms.RadioButton
    Friend WithEvents optSizeSmall As System.Windows.Forms.RadioButton
    Friend WithEvents optSizeDontKnow As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSizeSpecified As System.Windows.Forms.TextBox
    Friend WithEvents optSizeSpecified As System.Windows.Forms.RadioButton
    Friend WithEvents optRequiredDateSpecified As System.Windows.Forms.RadioButton
    Friend WithEvents optRequiredDateLastWeek As System.Windows.Forms.RadioButton
    Friend WithEvents optRequiredDateNone As System.Windows.Forms.RadioButton
    Friend WithEvents txtRequiredToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lnkUnselectAll As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuFileItem As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyClipboard As System.Windows.Forms.MenuItem
    Friend WithEvents lnkShowFull As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboDateType As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents picAssist As System.Windows.Forms.PictureBox

End Class
