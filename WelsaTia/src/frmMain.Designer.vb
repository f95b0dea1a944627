<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveNow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImportExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBuildEXE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRUSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMRU1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRU2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRU3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRU4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrevious = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFirst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLast = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToggleImages = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResultsManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtQuizDescription = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.numScore = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.numTimeout = New System.Windows.Forms.NumericUpDown()
        Me.cbBack = New System.Windows.Forms.CheckBox()
        Me.chkAlphaList = New System.Windows.Forms.CheckBox()
        Me.chkRandomize = New System.Windows.Forms.CheckBox()
        Me.lblRandomMax1 = New System.Windows.Forms.Label()
        Me.numMaxQuestions = New System.Windows.Forms.NumericUpDown()
        Me.lblRandomMax2 = New System.Windows.Forms.Label()
        Me.chkCompleteAttempts = New System.Windows.Forms.CheckBox()
        Me.numCompleteAttempts = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.chkPW = New System.Windows.Forms.CheckBox()
        Me.txtPW = New System.Windows.Forms.TextBox()
        Me.chkPWUse = New System.Windows.Forms.CheckBox()
        Me.txtPWUse = New System.Windows.Forms.TextBox()
        Me.cbEmail = New System.Windows.Forms.CheckBox()
        Me.lnkToggleEmail = New System.Windows.Forms.LinkLabel()
        Me.chkUpload = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtSMTP = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtQuestion = New System.Windows.Forms.TextBox()
        Me.correct1 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.answer1 = New System.Windows.Forms.TextBox()
        Me.correct2 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.answer2 = New System.Windows.Forms.TextBox()
        Me.correct3 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.answer3 = New System.Windows.Forms.TextBox()
        Me.correct4 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.answer4 = New System.Windows.Forms.TextBox()
        Me.correct5 = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.answer5 = New System.Windows.Forms.TextBox()
        Me.correct6 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.answer6 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtImage = New System.Windows.Forms.TextBox()
        Me.txtImageFile = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtImage2 = New System.Windows.Forms.TextBox()
        Me.txtImageFile2 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtImage3 = New System.Windows.Forms.TextBox()
        Me.txtImageFile3 = New System.Windows.Forms.TextBox()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.open1 = New System.Windows.Forms.OpenFileDialog()
        Me.open2 = New System.Windows.Forms.OpenFileDialog()
        Me.open3 = New System.Windows.Forms.OpenFileDialog()
        Me.save1 = New System.Windows.Forms.SaveFileDialog()
        Me.save2 = New System.Windows.Forms.SaveFileDialog()
        Me.save3 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numScore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxQuestions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCompleteAttempts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolStripMenuItem1, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(546, 24)
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuSaveNow, Me.ToolStripSeparator3, Me.mnuImportExport, Me.mnuBuildEXE, Me.mnuMRUSeparator, Me.mnuMRU1, Me.mnuMRU2, Me.mnuMRU3, Me.mnuMRU4, Me.ToolStripSeparator6, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNew.Text = "&New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Text = "&Open..."
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Text = "&Save..."
        '
        'mnuSaveNow
        '
        Me.mnuSaveNow.Name = "mnuSaveNow"
        Me.mnuSaveNow.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSaveNow.Text = "Save &Now"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'mnuImportExport
        '
        Me.mnuImportExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImport, Me.mnuExport})
        Me.mnuImportExport.Name = "mnuImportExport"
        Me.mnuImportExport.Text = "&Import/Export"
        '
        'mnuImport
        '
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Text = "&Import Questions from CSV..."
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Text = "&Export Questions to CSV..."
        '
        'mnuBuildEXE
        '
        Me.mnuBuildEXE.Name = "mnuBuildEXE"
        Me.mnuBuildEXE.Text = "&Build EXE..."
        '
        'mnuMRUSeparator
        '
        Me.mnuMRUSeparator.Name = "mnuMRUSeparator"
        Me.mnuMRUSeparator.Visible = False
        '
        'mnuMRU1
        '
        Me.mnuMRU1.Name = "mnuMRU1"
        Me.mnuMRU1.Text = "1"
        Me.mnuMRU1.Visible = False
        '
        'mnuMRU2
        '
        Me.mnuMRU2.Name = "mnuMRU2"
        Me.mnuMRU2.Text = "2"
        Me.mnuMRU2.Visible = False
        '
        'mnuMRU3
        '
        Me.mnuMRU3.Name = "mnuMRU3"
        Me.mnuMRU3.Text = "3"
        Me.mnuMRU3.Visible = False
        '
        'mnuMRU4
        '
        Me.mnuMRU4.Name = "mnuMRU4"
        Me.mnuMRU4.Text = "4"
        Me.mnuMRU4.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "E&xit"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNext, Me.mnuPrevious, Me.mnuFirst, Me.mnuLast, Me.mnuClear, Me.mnuRemove})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "&Question"
        '
        'mnuNext
        '
        Me.mnuNext.Name = "mnuNext"
        Me.mnuNext.Text = "&Next Question"
        '
        'mnuPrevious
        '
        Me.mnuPrevious.Name = "mnuPrevious"
        Me.mnuPrevious.Text = "&Previous Question"
        '
        'mnuFirst
        '
        Me.mnuFirst.Name = "mnuFirst"
        Me.mnuFirst.Text = "&First Question"
        '
        'mnuLast
        '
        Me.mnuLast.Name = "mnuLast"
        Me.mnuLast.Text = "&Last Question"
        '
        'mnuClear
        '
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.Text = "&Clear Question"
        '
        'mnuRemove
        '
        Me.mnuRemove.Name = "mnuRemove"
        Me.mnuRemove.Text = "&Remove Question"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToggleImages})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'mnuToggleImages
        '
        Me.mnuToggleImages.Name = "mnuToggleImages"
        Me.mnuToggleImages.Text = "Hide Images"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp, Me.mnuUpdate, Me.mnuResultsManager, Me.mnuRegister, Me.mnuAbout})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Name = "mnuUpdate"
        Me.mnuUpdate.Text = "Check for &Updates"
        '
        'mnuResultsManager
        '
        Me.mnuResultsManager.Name = "mnuResultsManager"
        Me.mnuResultsManager.Text = "Results &Manager"
        '
        'mnuRegister
        '
        Me.mnuRegister.Name = "mnuRegister"
        Me.mnuRegister.Text = "&Register..."
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Text = "&About"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtTitle)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.txtQuizDescription)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.numScore)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.numTimeout)
        Me.GroupBox1.Controls.Add(Me.cbBack)
        Me.GroupBox1.Controls.Add(Me.chkAlphaList)
        Me.GroupBox1.Controls.Add(Me.chkRandomize)
        Me.GroupBox1.Controls.Add(Me.lblRandomMax1)
        Me.GroupBox1.Controls.Add(Me.numMaxQuestions)
        Me.GroupBox1.Controls.Add(Me.lblRandomMax2)
        Me.GroupBox1.Controls.Add(Me.chkCompleteAttempts)
        Me.GroupBox1.Controls.Add(Me.numCompleteAttempts)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.chkPW)
        Me.GroupBox1.Controls.Add(Me.txtPW)
        Me.GroupBox1.Controls.Add(Me.chkPWUse)
        Me.GroupBox1.Controls.Add(Me.txtPWUse)
        Me.GroupBox1.Controls.Add(Me.cbEmail)
        Me.GroupBox1.Controls.Add(Me.lnkToggleEmail)
        Me.GroupBox1.Controls.Add(Me.chkUpload)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.txtEmail)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.txtSMTP)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.txtUser)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.txtPass)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.btnTest)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(530, 194)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quiz Settings"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtQuestion)
        Me.GroupBox3.Controls.Add(Me.correct1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.answer1)
        Me.GroupBox3.Controls.Add(Me.correct2)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.answer2)
        Me.GroupBox3.Controls.Add(Me.correct3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.answer3)
        Me.GroupBox3.Controls.Add(Me.correct4)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.answer4)
        Me.GroupBox3.Controls.Add(Me.correct5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.answer5)
        Me.GroupBox3.Controls.Add(Me.correct6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.answer6)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.txtDescription)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtImage)
        Me.GroupBox3.Controls.Add(Me.txtImageFile)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtImage2)
        Me.GroupBox3.Controls.Add(Me.txtImageFile2)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.txtImage3)
        Me.GroupBox3.Controls.Add(Me.txtImageFile3)
        Me.GroupBox3.Controls.Add(Me.btnFirst)
        Me.GroupBox3.Controls.Add(Me.btnBack)
        Me.GroupBox3.Controls.Add(Me.btnNext)
        Me.GroupBox3.Controls.Add(Me.btnLast)
        Me.GroupBox3.Controls.Add(Me.btnClear)
        Me.GroupBox3.Controls.Add(Me.btnDelete)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 230)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(530, 400)
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Question 1 of 1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Title:"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(96, 18)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(426, 20)
        Me.txtTitle.TabIndex = 0
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(8, 47)
        Me.Label24.Name = "Label24"
        Me.Label24.AutoSize = True
        Me.Label24.Text = "Description:"
        '
        'txtQuizDescription
        '
        Me.txtQuizDescription.Location = New System.Drawing.Point(96, 44)
        Me.txtQuizDescription.Name = "txtQuizDescription"
        Me.txtQuizDescription.Size = New System.Drawing.Size(426, 36)
        Me.txtQuizDescription.Multiline = True
        Me.txtQuizDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuizDescription.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 89)
        Me.Label10.Name = "Label10"
        Me.Label10.AutoSize = True
        Me.Label10.Text = "Pass Mark (%):"
        '
        'numScore
        '
        Me.numScore.Location = New System.Drawing.Point(96, 86)
        Me.numScore.Name = "numScore"
        Me.numScore.Size = New System.Drawing.Size(50, 20)
        Me.numScore.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(156, 89)
        Me.Label11.Name = "Label11"
        Me.Label11.AutoSize = True
        Me.Label11.Text = "Time Limit (min):"
        '
        'numTimeout
        '
        Me.numTimeout.Location = New System.Drawing.Point(256, 86)
        Me.numTimeout.Name = "numTimeout"
        Me.numTimeout.Size = New System.Drawing.Size(50, 20)
        Me.numTimeout.TabIndex = 3
        '
        'cbBack
        '
        Me.cbBack.Location = New System.Drawing.Point(320, 87)
        Me.cbBack.Name = "cbBack"
        Me.cbBack.AutoSize = True
        Me.cbBack.Text = "Disable Back"
        Me.cbBack.TabIndex = 4
        '
        'chkAlphaList
        '
        Me.chkAlphaList.Location = New System.Drawing.Point(420, 87)
        Me.chkAlphaList.Name = "chkAlphaList"
        Me.chkAlphaList.AutoSize = True
        Me.chkAlphaList.Text = "A-F Answers"
        Me.chkAlphaList.TabIndex = 5
        '
        'chkRandomize
        '
        Me.chkRandomize.Location = New System.Drawing.Point(8, 115)
        Me.chkRandomize.Name = "chkRandomize"
        Me.chkRandomize.AutoSize = True
        Me.chkRandomize.Text = "Random Order"
        Me.chkRandomize.TabIndex = 6
        '
        'lblRandomMax1
        '
        Me.lblRandomMax1.Location = New System.Drawing.Point(120, 117)
        Me.lblRandomMax1.Name = "lblRandomMax1"
        Me.lblRandomMax1.AutoSize = True
        Me.lblRandomMax1.Enabled = False
        Me.lblRandomMax1.Text = "Show"
        '
        'numMaxQuestions
        '
        Me.numMaxQuestions.Location = New System.Drawing.Point(158, 114)
        Me.numMaxQuestions.Name = "numMaxQuestions"
        Me.numMaxQuestions.Size = New System.Drawing.Size(55, 20)
        Me.numMaxQuestions.Enabled = False
        Me.numMaxQuestions.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.numMaxQuestions.TabIndex = 7
        '
        'lblRandomMax2
        '
        Me.lblRandomMax2.Location = New System.Drawing.Point(216, 117)
        Me.lblRandomMax2.Name = "lblRandomMax2"
        Me.lblRandomMax2.AutoSize = True
        Me.lblRandomMax2.Enabled = False
        Me.lblRandomMax2.Text = "questions (0 = all)"
        '
        'chkCompleteAttempts
        '
        Me.chkCompleteAttempts.Location = New System.Drawing.Point(330, 115)
        Me.chkCompleteAttempts.Name = "chkCompleteAttempts"
        Me.chkCompleteAttempts.AutoSize = True
        Me.chkCompleteAttempts.Text = "Limit Attempts:"
        Me.chkCompleteAttempts.TabIndex = 8
        '
        'numCompleteAttempts
        '
        Me.numCompleteAttempts.Location = New System.Drawing.Point(440, 114)
        Me.numCompleteAttempts.Name = "numCompleteAttempts"
        Me.numCompleteAttempts.Size = New System.Drawing.Size(50, 20)
        Me.numCompleteAttempts.Enabled = False
        Me.numCompleteAttempts.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numCompleteAttempts.TabIndex = 9
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(492, 117)
        Me.Label25.Name = "Label25"
        Me.Label25.AutoSize = True
        Me.Label25.Text = "times"
        '
        'chkPW
        '
        Me.chkPW.Location = New System.Drawing.Point(8, 143)
        Me.chkPW.Name = "chkPW"
        Me.chkPW.AutoSize = True
        Me.chkPW.Text = "Edit Password:"
        Me.chkPW.TabIndex = 10
        '
        'txtPW
        '
        Me.txtPW.Location = New System.Drawing.Point(120, 140)
        Me.txtPW.Name = "txtPW"
        Me.txtPW.Size = New System.Drawing.Size(140, 20)
        Me.txtPW.Enabled = False
        Me.txtPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPW.TabIndex = 11
        '
        'chkPWUse
        '
        Me.chkPWUse.Location = New System.Drawing.Point(270, 143)
        Me.chkPWUse.Name = "chkPWUse"
        Me.chkPWUse.AutoSize = True
        Me.chkPWUse.Text = "Usage Password:"
        Me.chkPWUse.TabIndex = 12
        '
        'txtPWUse
        '
        Me.txtPWUse.Location = New System.Drawing.Point(382, 140)
        Me.txtPWUse.Name = "txtPWUse"
        Me.txtPWUse.Size = New System.Drawing.Size(140, 20)
        Me.txtPWUse.Enabled = False
        Me.txtPWUse.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPWUse.TabIndex = 13
        '
        'cbEmail
        '
        Me.cbEmail.Location = New System.Drawing.Point(8, 169)
        Me.cbEmail.Name = "cbEmail"
        Me.cbEmail.AutoSize = True
        Me.cbEmail.Text = "Email Results..."
        Me.cbEmail.TabIndex = 14
        '
        'lnkToggleEmail
        '
        Me.lnkToggleEmail.Location = New System.Drawing.Point(120, 170)
        Me.lnkToggleEmail.Name = "lnkToggleEmail"
        Me.lnkToggleEmail.AutoSize = True
        Me.lnkToggleEmail.Text = "(Show...)"
        Me.lnkToggleEmail.Visible = False
        '
        'chkUpload
        '
        Me.chkUpload.Location = New System.Drawing.Point(270, 169)
        Me.chkUpload.Name = "chkUpload"
        Me.chkUpload.AutoSize = True
        Me.chkUpload.Text = "Upload Results"
        Me.chkUpload.TabIndex = 15
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(24, 199)
        Me.Label17.Name = "Label17"
        Me.Label17.AutoSize = True
        Me.Label17.Enabled = False
        Me.Label17.Text = "E-Mail To:"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(120, 196)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(402, 20)
        Me.txtEmail.Enabled = False
        Me.txtEmail.TabIndex = 16
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(24, 225)
        Me.Label18.Name = "Label18"
        Me.Label18.AutoSize = True
        Me.Label18.Enabled = False
        Me.Label18.Text = "SMTP Server:"
        '
        'txtSMTP
        '
        Me.txtSMTP.Location = New System.Drawing.Point(120, 222)
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(402, 20)
        Me.txtSMTP.Enabled = False
        Me.txtSMTP.TabIndex = 17
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(24, 251)
        Me.Label19.Name = "Label19"
        Me.Label19.AutoSize = True
        Me.Label19.Enabled = False
        Me.Label19.Text = "SMTP User:"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(120, 248)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(150, 20)
        Me.txtUser.Enabled = False
        Me.txtUser.TabIndex = 18
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(280, 251)
        Me.Label20.Name = "Label20"
        Me.Label20.AutoSize = True
        Me.Label20.Enabled = False
        Me.Label20.Text = "SMTP Password:"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(382, 248)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Size = New System.Drawing.Size(140, 20)
        Me.txtPass.Enabled = False
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.TabIndex = 19
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(120, 273)
        Me.Label21.Name = "Label21"
        Me.Label21.AutoSize = True
        Me.Label21.Enabled = False
        Me.Label21.Text = "Separate multiple addresses with ; , or a space"
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(120, 292)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(110, 23)
        Me.btnTest.Enabled = False
        Me.btnTest.Text = "Test E-Mail"
        Me.btnTest.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.AutoSize = True
        Me.Label8.Text = "Question:"
        '
        'txtQuestion
        '
        Me.txtQuestion.Location = New System.Drawing.Point(96, 18)
        Me.txtQuestion.Name = "txtQuestion"
        Me.txtQuestion.Size = New System.Drawing.Size(426, 48)
        Me.txtQuestion.Multiline = True
        Me.txtQuestion.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuestion.TabIndex = 0
        '
        'correct1
        '
        Me.correct1.Location = New System.Drawing.Point(10, 77)
        Me.correct1.Name = "correct1"
        Me.correct1.Size = New System.Drawing.Size(16, 16)
        Me.correct1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(30, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "1.)"
        '
        'answer1
        '
        Me.answer1.Location = New System.Drawing.Point(60, 74)
        Me.answer1.Name = "answer1"
        Me.answer1.Size = New System.Drawing.Size(462, 20)
        Me.answer1.TabIndex = 2
        '
        'correct2
        '
        Me.correct2.Location = New System.Drawing.Point(10, 104)
        Me.correct2.Name = "correct2"
        Me.correct2.Size = New System.Drawing.Size(16, 16)
        Me.correct2.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(30, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Text = "2.)"
        '
        'answer2
        '
        Me.answer2.Location = New System.Drawing.Point(60, 101)
        Me.answer2.Name = "answer2"
        Me.answer2.Size = New System.Drawing.Size(462, 20)
        Me.answer2.TabIndex = 4
        '
        'correct3
        '
        Me.correct3.Location = New System.Drawing.Point(10, 131)
        Me.correct3.Name = "correct3"
        Me.correct3.Size = New System.Drawing.Size(16, 16)
        Me.correct3.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(30, 131)
        Me.Label4.Name = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Text = "3.)"
        '
        'answer3
        '
        Me.answer3.Location = New System.Drawing.Point(60, 128)
        Me.answer3.Name = "answer3"
        Me.answer3.Size = New System.Drawing.Size(462, 20)
        Me.answer3.TabIndex = 6
        '
        'correct4
        '
        Me.correct4.Location = New System.Drawing.Point(10, 158)
        Me.correct4.Name = "correct4"
        Me.correct4.Size = New System.Drawing.Size(16, 16)
        Me.correct4.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(30, 158)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "4.)"
        '
        'answer4
        '
        Me.answer4.Location = New System.Drawing.Point(60, 155)
        Me.answer4.Name = "answer4"
        Me.answer4.Size = New System.Drawing.Size(462, 20)
        Me.answer4.TabIndex = 8
        '
        'correct5
        '
        Me.correct5.Location = New System.Drawing.Point(10, 185)
        Me.correct5.Name = "correct5"
        Me.correct5.Size = New System.Drawing.Size(16, 16)
        Me.correct5.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(30, 185)
        Me.Label6.Name = "Label6"
        Me.Label6.AutoSize = True
        Me.Label6.Text = "5.)"
        '
        'answer5
        '
        Me.answer5.Location = New System.Drawing.Point(60, 182)
        Me.answer5.Name = "answer5"
        Me.answer5.Size = New System.Drawing.Size(462, 20)
        Me.answer5.TabIndex = 10
        '
        'correct6
        '
        Me.correct6.Location = New System.Drawing.Point(10, 212)
        Me.correct6.Name = "correct6"
        Me.correct6.Size = New System.Drawing.Size(16, 16)
        Me.correct6.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(30, 212)
        Me.Label7.Name = "Label7"
        Me.Label7.AutoSize = True
        Me.Label7.Text = "6.)"
        '
        'answer6
        '
        Me.answer6.Location = New System.Drawing.Point(60, 209)
        Me.answer6.Name = "answer6"
        Me.answer6.Size = New System.Drawing.Size(462, 20)
        Me.answer6.TabIndex = 12
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 239)
        Me.Label14.Name = "Label14"
        Me.Label14.AutoSize = True
        Me.Label14.Text = "Reason:"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(96, 236)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(426, 40)
        Me.txtDescription.Multiline = True
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.TabIndex = 13
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 288)
        Me.Label9.Name = "Label9"
        Me.Label9.AutoSize = True
        Me.Label9.Text = "Image 1:"
        '
        'txtImage
        '
        Me.txtImage.Location = New System.Drawing.Point(96, 285)
        Me.txtImage.Name = "txtImage"
        Me.txtImage.Size = New System.Drawing.Size(426, 20)
        Me.txtImage.TabIndex = 14
        '
        'txtImageFile
        '
        Me.txtImageFile.Location = New System.Drawing.Point(96, 285)
        Me.txtImageFile.Name = "txtImageFile"
        Me.txtImageFile.Size = New System.Drawing.Size(426, 20)
        Me.txtImageFile.ReadOnly = True
        Me.txtImageFile.TabStop = False
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 314)
        Me.Label12.Name = "Label12"
        Me.Label12.AutoSize = True
        Me.Label12.Text = "Image 2:"
        '
        'txtImage2
        '
        Me.txtImage2.Location = New System.Drawing.Point(96, 311)
        Me.txtImage2.Name = "txtImage2"
        Me.txtImage2.Size = New System.Drawing.Size(426, 20)
        Me.txtImage2.TabIndex = 15
        '
        'txtImageFile2
        '
        Me.txtImageFile2.Location = New System.Drawing.Point(96, 311)
        Me.txtImageFile2.Name = "txtImageFile2"
        Me.txtImageFile2.Size = New System.Drawing.Size(426, 20)
        Me.txtImageFile2.ReadOnly = True
        Me.txtImageFile2.TabStop = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 340)
        Me.Label13.Name = "Label13"
        Me.Label13.AutoSize = True
        Me.Label13.Text = "Image 3:"
        '
        'txtImage3
        '
        Me.txtImage3.Location = New System.Drawing.Point(96, 337)
        Me.txtImage3.Name = "txtImage3"
        Me.txtImage3.Size = New System.Drawing.Size(426, 20)
        Me.txtImage3.TabIndex = 16
        '
        'txtImageFile3
        '
        Me.txtImageFile3.Location = New System.Drawing.Point(96, 337)
        Me.txtImageFile3.Name = "txtImageFile3"
        Me.txtImageFile3.Size = New System.Drawing.Size(426, 20)
        Me.txtImageFile3.ReadOnly = True
        Me.txtImageFile3.TabStop = False
        '
        'btnFirst
        '
        Me.btnFirst.Location = New System.Drawing.Point(8, 365)
        Me.btnFirst.Enabled = False
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(80, 25)
        Me.btnFirst.Text = "<< &First"
        Me.btnFirst.TabIndex = 20
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(92, 365)
        Me.btnBack.Enabled = False
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(80, 25)
        Me.btnBack.Text = "< &Back"
        Me.btnBack.TabIndex = 21
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(176, 365)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 25)
        Me.btnNext.Text = "&Next >"
        Me.btnNext.TabIndex = 22
        '
        'btnLast
        '
        Me.btnLast.Location = New System.Drawing.Point(260, 365)
        Me.btnLast.Enabled = False
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(80, 25)
        Me.btnLast.Text = "&Last >>"
        Me.btnLast.TabIndex = 23
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(362, 365)
        Me.btnClear.Enabled = False
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(80, 25)
        Me.btnClear.Text = "&Clear"
        Me.btnClear.TabIndex = 24
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(446, 365)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 25)
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.TabIndex = 25
        '
        'open1
        '
        Me.open1.FileName = ""
        '
        'open2
        '
        Me.open2.FileName = ""
        '
        'open3
        '
        Me.open3.FileName = ""
        '
        'save1
        '
        Me.save1.FileName = ""
        '
        'save2
        '
        Me.save2.FileName = ""
        '
        'save3
        '
        Me.save3.FileName = ""
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 640)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FenreRel Builder"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numScore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxQuestions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCompleteAttempts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrevious As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFirst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents lblTestName As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents lblQ As System.Windows.Forms.Label
    Friend WithEvents tmrTimeLimit As System.Windows.Forms.Timer
    Friend WithEvents answer1 As System.Windows.Forms.TextBox
    Friend WithEvents answer2 As System.Windows.Forms.TextBox
    Friend WithEvents answer3 As System.Windows.Forms.TextBox
    Friend WithEvents answer4 As System.Windows.Forms.TextBox
    Friend WithEvents answer5 As System.Windows.Forms.TextBox
    Friend WithEvents answer6 As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtQuestion As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents correct1 As System.Windows.Forms.RadioButton
    Friend WithEvents correct2 As System.Windows.Forms.RadioButton
    Friend WithEvents correct3 As System.Windows.Forms.RadioButton
    Friend WithEvents correct4 As System.Windows.Forms.RadioButton
    Friend WithEvents correct5 As System.Windows.Forms.RadioButton
    Friend WithEvents correct6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents open1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtImage As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents numScore As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents numTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents save1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cbBack As System.Windows.Forms.CheckBox
    Friend WithEvents open2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtImage2 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtImage3 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents chkPW As System.Windows.Forms.CheckBox
    Friend WithEvents txtPW As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents txtImageFile3 As System.Windows.Forms.TextBox
    Friend WithEvents txtImageFile2 As System.Windows.Forms.TextBox
    Friend WithEvents txtImageFile As System.Windows.Forms.TextBox

End Class
