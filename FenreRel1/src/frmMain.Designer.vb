Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lblTestName = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.answer1 = New System.Windows.Forms.RadioButton
        Me.answer2 = New System.Windows.Forms.RadioButton
        Me.answer3 = New System.Windows.Forms.RadioButton
        Me.answer4 = New System.Windows.Forms.RadioButton
        Me.answer5 = New System.Windows.Forms.RadioButton
        Me.answer6 = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblQuizDescription = New System.Windows.Forms.Label
        Me.lblQuestionCount = New System.Windows.Forms.Label
        Me.btnAbout = New System.Windows.Forms.Button
        Me.btnExit3 = New System.Windows.Forms.Button
        Me.lblTimeLimit = New System.Windows.Forms.Label
        Me.lblTitle2 = New System.Windows.Forms.Label
        Me.btnBegin = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.tmrTimeLimit = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.StatusStrip1 = New System.Windows.Forms.Panel
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnAbout2 = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnExit2 = New System.Windows.Forms.Button
        Me.btnSaveResults = New System.Windows.Forms.Button
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.txtResults = New System.Windows.Forms.RichTextBox
        Me.txtAnswer1 = New System.Windows.Forms.TextBox
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.txtAnswer2 = New System.Windows.Forms.TextBox
        Me.txtAnswer3 = New System.Windows.Forms.TextBox
        Me.txtAnswer4 = New System.Windows.Forms.TextBox
        Me.txtAnswer5 = New System.Windows.Forms.TextBox
        Me.txtAnswer6 = New System.Windows.Forms.TextBox
        Me.open1 = New System.Windows.Forms.OpenFileDialog
        Me.btnFakeBack = New System.Windows.Forms.Button
        Me.Save1 = New System.Windows.Forms.SaveFileDialog
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.lblQuestion = New System.Windows.Forms.TextBox
        Me.line1 = New System.Windows.Forms.Label
        Me.line2 = New System.Windows.Forms.Label
        Me.line3 = New System.Windows.Forms.Label
        Me.line4 = New System.Windows.Forms.Label
        Me.line5 = New System.Windows.Forms.Label
        Me.line6 = New System.Windows.Forms.Label
        Me.line7 = New System.Windows.Forms.Label
        Me.statusBar1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.statusBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTestName
        '
        Me.lblTestName.Font = New System.Drawing.Font("Tahoma", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestName.Location = New System.Drawing.Point(8, 9)
        Me.lblTestName.Name = "lblTestName"
        Me.lblTestName.Size = New System.Drawing.Size(437, 25)
        Me.lblTestName.TabIndex = 0
        Me.lblTestName.Text = "Quiz"
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(367, 443)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(78, 29)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "&Next >>"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.Location = New System.Drawing.Point(283, 443)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(78, 29)
        Me.btnBack.TabIndex = 10
        Me.btnBack.Text = "<< &Back"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(12, 443)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(79, 29)
        Me.btnExit.TabIndex = 12
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'answer1
        '
        Me.answer1.AutoSize = True
        Me.answer1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.answer1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.answer1.Location = New System.Drawing.Point(34, 104)
        Me.answer1.Name = "answer1"
        Me.answer1.Size = New System.Drawing.Size(40, 17)
        Me.answer1.TabIndex = 3
        Me.answer1.TabStop = True
        Me.answer1.Text = "1.)"
        Me.answer1.UseVisualStyleBackColor = True
        '
        'answer2
        '
        Me.answer2.AutoSize = True
        Me.answer2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.answer2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.answer2.Location = New System.Drawing.Point(34, 158)
        Me.answer2.Name = "answer2"
        Me.answer2.Size = New System.Drawing.Size(40, 17)
        Me.answer2.TabIndex = 4
        Me.answer2.TabStop = True
        Me.answer2.Text = "2.)"
        Me.answer2.UseVisualStyleBackColor = True
        '
        'answer3
        '
        Me.answer3.AutoSize = True
        Me.answer3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.answer3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.answer3.Location = New System.Drawing.Point(34, 217)
        Me.answer3.Name = "answer3"
        Me.answer3.Size = New System.Drawing.Size(40, 17)
        Me.answer3.TabIndex = 5
        Me.answer3.TabStop = True
        Me.answer3.Text = "3.)"
        Me.answer3.UseVisualStyleBackColor = True
        '
        'answer4
        '
        Me.answer4.AutoSize = True
        Me.answer4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.answer4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.answer4.Location = New System.Drawing.Point(34, 272)
        Me.answer4.Name = "answer4"
        Me.answer4.Size = New System.Drawing.Size(40, 17)
        Me.answer4.TabIndex = 6
        Me.answer4.TabStop = True
        Me.answer4.Text = "4.)"
        Me.answer4.UseVisualStyleBackColor = True
        '
        'answer5
        '
        Me.answer5.AutoSize = True
        Me.answer5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.answer5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.answer5.Location = New System.Drawing.Point(34, 327)
        Me.answer5.Name = "answer5"
        Me.answer5.Size = New System.Drawing.Size(40, 17)
        Me.answer5.TabIndex = 7
        Me.answer5.TabStop = True
        Me.answer5.Text = "5.)"
        Me.answer5.UseVisualStyleBackColor = True
        '
        'answer6
        '
        Me.answer6.AutoSize = True
        Me.answer6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.answer6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.answer6.Location = New System.Drawing.Point(34, 381)
        Me.answer6.Name = "answer6"
        Me.answer6.Size = New System.Drawing.Size(40, 17)
        Me.answer6.TabIndex = 8
        Me.answer6.TabStop = True
        Me.answer6.Text = "6.)"
        Me.answer6.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblQuizDescription)
        Me.Panel1.Controls.Add(Me.lblQuestionCount)
        Me.Panel1.Controls.Add(Me.btnAbout)
        Me.Panel1.Controls.Add(Me.btnExit3)
        Me.Panel1.Controls.Add(Me.lblTimeLimit)
        Me.Panel1.Controls.Add(Me.lblTitle2)
        Me.Panel1.Controls.Add(Me.btnBegin)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(490, 35)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(482, 295)
        Me.Panel1.TabIndex = 12
        '
        'lblQuizDescription
        '
        Me.lblQuizDescription.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuizDescription.Location = New System.Drawing.Point(20, 32)
        Me.lblQuizDescription.Name = "lblQuizDescription"
        Me.lblQuizDescription.Size = New System.Drawing.Size(425, 74)
        Me.lblQuizDescription.TabIndex = 5
        '
        'lblQuestionCount
        '
        Me.lblQuestionCount.AutoSize = True
        Me.lblQuestionCount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuestionCount.Location = New System.Drawing.Point(109, 181)
        Me.lblQuestionCount.Name = "lblQuestionCount"
        Me.lblQuestionCount.Size = New System.Drawing.Size(0, 18)
        Me.lblQuestionCount.TabIndex = 4
        '
        'btnAbout
        '
        Me.btnAbout.Location = New System.Drawing.Point(382, 249)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(79, 29)
        Me.btnAbout.TabIndex = 1
        Me.btnAbout.Text = "&About"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'btnExit3
        '
        Me.btnExit3.Location = New System.Drawing.Point(12, 460)
        Me.btnExit3.Name = "btnExit3"
        Me.btnExit3.Size = New System.Drawing.Size(79, 29)
        Me.btnExit3.TabIndex = 2
        Me.btnExit3.Text = "E&xit"
        Me.btnExit3.UseVisualStyleBackColor = True
        '
        'lblTimeLimit
        '
        Me.lblTimeLimit.AutoSize = True
        Me.lblTimeLimit.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeLimit.Location = New System.Drawing.Point(109, 159)
        Me.lblTimeLimit.Name = "lblTimeLimit"
        Me.lblTimeLimit.Size = New System.Drawing.Size(134, 18)
        Me.lblTimeLimit.TabIndex = 2
        Me.lblTimeLimit.Text = "Time Limit: None"
        '
        'lblTitle2
        '
        Me.lblTitle2.Font = New System.Drawing.Font("Tahoma", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle2.Location = New System.Drawing.Point(8, 9)
        Me.lblTitle2.Name = "lblTitle2"
        Me.lblTitle2.Size = New System.Drawing.Size(437, 25)
        Me.lblTitle2.TabIndex = 1
        Me.lblTitle2.Text = "Quiz"
        '
        'btnBegin
        '
        Me.btnBegin.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBegin.Location = New System.Drawing.Point(98, 109)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(178, 38)
        Me.btnBegin.TabIndex = 0
        Me.btnBegin.Text = "Begin Quiz Now!"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = Global.FenreRel1.My.Resources.Resources.background_color
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(482, 295)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'tmrTimeLimit
        '
        Me.tmrTimeLimit.Interval = 1000
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.StatusStrip1)
        Me.Panel2.Controls.Add(Me.WebBrowser1)
        Me.Panel2.Controls.Add(Me.txtResults)
        Me.Panel2.Location = New System.Drawing.Point(556, 443)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(465, 434)
        Me.Panel2.TabIndex = 13
        Me.Panel2.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Controls.Add(Me.btnCopy)
        Me.StatusStrip1.Controls.Add(Me.btnAbout2)
        Me.StatusStrip1.Controls.Add(Me.btnPrint)
        Me.StatusStrip1.Controls.Add(Me.Label1)
        Me.StatusStrip1.Controls.Add(Me.btnExit2)
        Me.StatusStrip1.Controls.Add(Me.btnSaveResults)
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 387)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(465, 47)
        Me.StatusStrip1.TabIndex = 22
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(193, 9)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(78, 29)
        Me.btnCopy.TabIndex = 19
        Me.btnCopy.TabStop = False
        Me.btnCopy.Text = "&Copy Text"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnAbout2
        '
        Me.btnAbout2.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.btnAbout2.Location = New System.Drawing.Point(97, 9)
        Me.btnAbout2.Name = "btnAbout2"
        Me.btnAbout2.Size = New System.Drawing.Size(79, 29)
        Me.btnAbout2.TabIndex = 17
        Me.btnAbout2.Text = "&About"
        Me.btnAbout2.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(287, 9)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(78, 29)
        Me.btnPrint.TabIndex = 15
        Me.btnPrint.TabStop = False
        Me.btnPrint.Text = "&Print..."
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(465, 2)
        Me.Label1.TabIndex = 7
        '
        'btnExit2
        '
        Me.btnExit2.Location = New System.Drawing.Point(12, 9)
        Me.btnExit2.Name = "btnExit2"
        Me.btnExit2.Size = New System.Drawing.Size(79, 29)
        Me.btnExit2.TabIndex = 18
        Me.btnExit2.Text = "E&xit"
        Me.btnExit2.UseVisualStyleBackColor = True
        '
        'btnSaveResults
        '
        Me.btnSaveResults.Location = New System.Drawing.Point(371, 9)
        Me.btnSaveResults.Name = "btnSaveResults"
        Me.btnSaveResults.Size = New System.Drawing.Size(78, 29)
        Me.btnSaveResults.TabIndex = 16
        Me.btnSaveResults.TabStop = False
        Me.btnSaveResults.Text = "&Save..."
        Me.btnSaveResults.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowNavigation = False
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(3, 11)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(200, 100)
        Me.WebBrowser1.TabIndex = 13
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'txtResults
        '
        Me.txtResults.BackColor = System.Drawing.SystemColors.Window
        Me.txtResults.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResults.Location = New System.Drawing.Point(60, 41)
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ReadOnly = True
        Me.txtResults.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.txtResults.ShowSelectionMargin = True
        Me.txtResults.Size = New System.Drawing.Size(200, 100)
        Me.txtResults.TabIndex = 14
        Me.txtResults.Text = ""
        '
        'txtAnswer1
        '
        Me.txtAnswer1.BackColor = System.Drawing.SystemColors.Control
        Me.txtAnswer1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAnswer1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtAnswer1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtAnswer1.Location = New System.Drawing.Point(73, 106)
        Me.txtAnswer1.Multiline = True
        Me.txtAnswer1.Name = "txtAnswer1"
        Me.txtAnswer1.ReadOnly = True
        Me.txtAnswer1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAnswer1.Size = New System.Drawing.Size(353, 39)
        Me.txtAnswer1.TabIndex = 14
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'txtAnswer2
        '
        Me.txtAnswer2.BackColor = System.Drawing.SystemColors.Control
        Me.txtAnswer2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAnswer2.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtAnswer2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtAnswer2.Location = New System.Drawing.Point(73, 160)
        Me.txtAnswer2.Multiline = True
        Me.txtAnswer2.Name = "txtAnswer2"
        Me.txtAnswer2.ReadOnly = True
        Me.txtAnswer2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAnswer2.Size = New System.Drawing.Size(353, 39)
        Me.txtAnswer2.TabIndex = 15
        '
        'txtAnswer3
        '
        Me.txtAnswer3.BackColor = System.Drawing.SystemColors.Control
        Me.txtAnswer3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAnswer3.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtAnswer3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtAnswer3.Location = New System.Drawing.Point(73, 219)
        Me.txtAnswer3.Multiline = True
        Me.txtAnswer3.Name = "txtAnswer3"
        Me.txtAnswer3.ReadOnly = True
        Me.txtAnswer3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAnswer3.Size = New System.Drawing.Size(353, 39)
        Me.txtAnswer3.TabIndex = 16
        '
        'txtAnswer4
        '
        Me.txtAnswer4.BackColor = System.Drawing.SystemColors.Control
        Me.txtAnswer4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAnswer4.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtAnswer4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtAnswer4.Location = New System.Drawing.Point(73, 274)
        Me.txtAnswer4.Multiline = True
        Me.txtAnswer4.Name = "txtAnswer4"
        Me.txtAnswer4.ReadOnly = True
        Me.txtAnswer4.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAnswer4.Size = New System.Drawing.Size(353, 39)
        Me.txtAnswer4.TabIndex = 17
        '
        'txtAnswer5
        '
        Me.txtAnswer5.BackColor = System.Drawing.SystemColors.Control
        Me.txtAnswer5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAnswer5.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtAnswer5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtAnswer5.Location = New System.Drawing.Point(73, 329)
        Me.txtAnswer5.Multiline = True
        Me.txtAnswer5.Name = "txtAnswer5"
        Me.txtAnswer5.ReadOnly = True
        Me.txtAnswer5.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAnswer5.Size = New System.Drawing.Size(353, 39)
        Me.txtAnswer5.TabIndex = 18
        '
        'txtAnswer6
        '
        Me.txtAnswer6.BackColor = System.Drawing.SystemColors.Control
        Me.txtAnswer6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAnswer6.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtAnswer6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtAnswer6.Location = New System.Drawing.Point(73, 383)
        Me.txtAnswer6.Multiline = True
        Me.txtAnswer6.Name = "txtAnswer6"
        Me.txtAnswer6.ReadOnly = True
        Me.txtAnswer6.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAnswer6.Size = New System.Drawing.Size(353, 39)
        Me.txtAnswer6.TabIndex = 19
        '
        'open1
        '
        Me.open1.FileName = "OpenFileDialog1"
        '
        'btnFakeBack
        '
        Me.btnFakeBack.Enabled = False
        Me.btnFakeBack.Location = New System.Drawing.Point(139, 545)
        Me.btnFakeBack.Name = "btnFakeBack"
        Me.btnFakeBack.Size = New System.Drawing.Size(78, 29)
        Me.btnFakeBack.TabIndex = 11
        Me.btnFakeBack.TabStop = False
        Me.btnFakeBack.Text = "<< &Back"
        Me.btnFakeBack.UseVisualStyleBackColor = True
        Me.btnFakeBack.Visible = False
        '
        'Save1
        '
        Me.Save1.DefaultExt = "htm"
        Me.Save1.Filter = "HTML Files (*.htm)|*.htm|Text Only Files (*.txt)|*.txt|All Files as HTML (*.*)|*." & _
            "*"
        Me.Save1.Title = "Save Results Report As..."
        '
        'lblQuestion
        '
        Me.lblQuestion.BackColor = System.Drawing.SystemColors.Control
        Me.lblQuestion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblQuestion.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lblQuestion.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblQuestion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuestion.Location = New System.Drawing.Point(20, 42)
        Me.lblQuestion.Multiline = True
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.ReadOnly = True
        Me.lblQuestion.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblQuestion.Size = New System.Drawing.Size(425, 50)
        Me.lblQuestion.TabIndex = 21
        '
        'line1
        '
        Me.line1.AutoSize = True
        Me.line1.Location = New System.Drawing.Point(352, 6)
        Me.line1.Name = "line1"
        Me.line1.Size = New System.Drawing.Size(29, 13)
        Me.line1.TabIndex = 22
        Me.line1.Text = "line1"
        Me.line1.Visible = False
        '
        'line2
        '
        Me.line2.AutoSize = True
        Me.line2.Location = New System.Drawing.Point(364, 6)
        Me.line2.Name = "line2"
        Me.line2.Size = New System.Drawing.Size(38, 13)
        Me.line2.TabIndex = 23
        Me.line2.Text = "Label2"
        Me.line2.Visible = False
        '
        'line3
        '
        Me.line3.AutoSize = True
        Me.line3.Location = New System.Drawing.Point(377, 6)
        Me.line3.Name = "line3"
        Me.line3.Size = New System.Drawing.Size(38, 13)
        Me.line3.TabIndex = 24
        Me.line3.Text = "Label3"
        Me.line3.Visible = False
        '
        'line4
        '
        Me.line4.AutoSize = True
        Me.line4.Location = New System.Drawing.Point(387, 6)
        Me.line4.Name = "line4"
        Me.line4.Size = New System.Drawing.Size(38, 13)
        Me.line4.TabIndex = 25
        Me.line4.Text = "Label4"
        Me.line4.Visible = False
        '
        'line5
        '
        Me.line5.AutoSize = True
        Me.line5.Location = New System.Drawing.Point(388, 6)
        Me.line5.Name = "line5"
        Me.line5.Size = New System.Drawing.Size(38, 13)
        Me.line5.TabIndex = 26
        Me.line5.Text = "Label5"
        Me.line5.Visible = False
        '
        'line6
        '
        Me.line6.AutoSize = True
        Me.line6.Location = New System.Drawing.Point(407, 6)
        Me.line6.Name = "line6"
        Me.line6.Size = New System.Drawing.Size(38, 13)
        Me.line6.TabIndex = 27
        Me.line6.Text = "Label6"
        Me.line6.Visible = False
        '
        'line7
        '
        Me.line7.AutoSize = True
        Me.line7.Location = New System.Drawing.Point(421, 6)
        Me.line7.Name = "line7"
        Me.line7.Size = New System.Drawing.Size(38, 13)
        Me.line7.TabIndex = 28
        Me.line7.Text = "Label6"
        Me.line7.Visible = False
        '
        'statusBar1
        '
        Me.statusBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.lblStatus, Me.ToolStripProgressBar1})
        Me.statusBar1.Location = New System.Drawing.Point(0, 479)
        Me.statusBar1.Name = "statusBar1"
        Me.statusBar1.Size = New System.Drawing.Size(457, 22)
        Me.statusBar1.SizingGrip = False
        Me.statusBar1.TabIndex = 29
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(340, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 501)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.statusBar1)
        Me.Controls.Add(Me.line7)
        Me.Controls.Add(Me.line6)
        Me.Controls.Add(Me.line5)
        Me.Controls.Add(Me.line4)
        Me.Controls.Add(Me.line3)
        Me.Controls.Add(Me.line2)
        Me.Controls.Add(Me.line1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtAnswer6)
        Me.Controls.Add(Me.txtAnswer5)
        Me.Controls.Add(Me.txtAnswer4)
        Me.Controls.Add(Me.txtAnswer3)
        Me.Controls.Add(Me.txtAnswer2)
        Me.Controls.Add(Me.txtAnswer1)
        Me.Controls.Add(Me.answer6)
        Me.Controls.Add(Me.answer5)
        Me.Controls.Add(Me.answer4)
        Me.Controls.Add(Me.answer3)
        Me.Controls.Add(Me.answer2)
        Me.Controls.Add(Me.answer1)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblTestName)
        Me.Controls.Add(Me.btnFakeBack)
        Me.Controls.Add(Me.lblQuestion)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FenreRel"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.statusBar1.ResumeLayout(False)
        Me.statusBar1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
