' Runs the quiz window from start to finish. Load takes the package path from the command line or
' asks for one, strips marker flags from it, loads the package and lays out a start screen; Begin
' switches to question mode and starts the optional countdown. Next, Back and the timer each store
' the checked option (1 to 6) in aAnswers at iCurrentQuestion before moving or finishing, and
' finishing hands off to GetResults. The results text in sResults then feeds copy, save and a
' multi-page print that keeps its place in iPrintLine between pages.
Imports System.IO
Imports System.IO.Path
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This handler also runs from lblTimeLimit_Click, when the label shows one of the two
        ' "Click Here" prompts. In that case the one-time setup below is skipped and the file name
        ' is cleared, so the open dialog is shown again.
        If lblTimeLimit.Text <> "Click Here to Select a Quiz Package..." And lblTimeLimit.Text <> "Click Here to Select Another Quiz Package..." Then
            CheckICSharpCode(False)
            Try
                SaveSetting("Jordan Example\FenreRel", "Settings", "LastPathClient", AppDomain.CurrentDomain.BaseDirectory)
            Catch ex As Exception

            End Try
            ' The form stays hidden while it is rearranged and is shown again further down.
            Me.Visible = False
            btnBegin.Visible = False
            btnExit.Visible = False
            lblTimeLimit.Text = ""
            lblTimeLimit.Visible = True
            lblQuestionCount.Visible = False
            Try
                ' Tab stops are turned off for every control in the form and in both panels. Then
                ' only About, Begin and the start-screen Exit are turned back on, so Tab moves
                ' among those three alone.
                For Each myControl As Control In Me.Controls
                    myControl.TabStop = False
                Next
                For Each myControl As Control In Me.Panel1.Controls
                    myControl.TabStop = False
                Next
                For Each myControl As Control In Me.Panel2.Controls
                    myControl.TabStop = False
                Next
                btnAbout.TabStop = True
                btnBegin.TabStop = True
                btnExit3.TabStop = True

            Catch ex As Exception

            End Try

            btnExit2.Enabled = False
            btnAbout2.Enabled = False
            btnSaveResults.Enabled = False
            btnCopy.Enabled = False
            btnPrint.Enabled = False

            answer1.Enabled = False
            answer2.Enabled = False
            answer3.Enabled = False
            answer4.Enabled = False
            answer5.Enabled = False
            answer6.Enabled = False
            txtAnswer1.Enabled = False
            txtAnswer2.Enabled = False
            txtAnswer3.Enabled = False
            txtAnswer4.Enabled = False
            txtAnswer5.Enabled = False
            txtAnswer6.Enabled = False

            statusBar1.Visible = False
            ' Giving these labels PictureBox1 as parent makes their transparent background show
            ' the picture. btnBegin_Click later moves them back to the form.
            lblTitle2.Parent = PictureBox1
            lblTitle2.BackColor = Color.Transparent
            lblQuizDescription.Parent = PictureBox1
            lblQuizDescription.BackColor = Color.Transparent
            lblTimeLimit.Parent = PictureBox1
            lblTimeLimit.BackColor = Color.Transparent
            lblQuestionCount.Parent = PictureBox1
            lblQuestionCount.BackColor = Color.Transparent
            MaximizeBox = False
            ' Equal minimum and maximum sizes, together with no maximize box, fix the window at
            ' its designer size.
            MinimumSize = Size
            MaximumSize = Size
            ' A block made of this form, a 10-pixel gap and frmImage is centered, with this form
            ' at its left edge. For example, with a working width of 1920, a form width of 800 and
            ' an image width of 400, Left = 960 - 400 - 205 = 355. The block then spans 355 to
            ' 1565, which is centered on 960.
            Me.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2 - (frmImage.Width + 10) / 2
            Me.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
            ' If either coordinate would be off screen, both are reset, so the window is pinned to
            ' the top-left corner.
            If Me.Top < 0 Or Me.Left < 0 Then
                Me.Top = 0
                Me.Left = 0
            End If
            btnAbout.Top = btnExit3.Top
            btnAbout.Left = btnExit3.Left + btnExit3.Width + 6

            ' The whole command line is trimmed and all double quotes are removed, so a quoted
            ' path works. The "-/ftb/-" and "-/sceq/-" markers are removed below, leaving only the
            ' path.
            sQuestionFileName = Replace(Trim(Command()), """", "")
            If InStr(sQuestionFileName, "-/ftb/-") > 0 Then
                bForceTrialBuilder = True
                sQuestionFileName = sQuestionFileName.Replace("-/ftb/-", "")
            End If


            Try
                ' This runs only on the first pass of the form's life. A folder saved under
                ' LastPathClientSCEQ is deleted recursively, and its setting cleared, only if it
                ' is non-empty, is not the application folder (with or without a trailing
                ' backslash), lies under the temp path and contains "ckz_".
                If bCleanedSCEQPath = False Then
                    bCleanedSCEQPath = True
                    Dim sSavedPath As String = GetSetting("Jordan Example\FenreRel", "Settings", "LastPathClientSCEQ", "")
                    If sSavedPath <> "" AndAlso sSavedPath.ToLower <> System.AppDomain.CurrentDomain.BaseDirectory.ToLower _
                    And sSavedPath.ToLower & "\" <> System.AppDomain.CurrentDomain.BaseDirectory.ToLower AndAlso _
                    sSavedPath.ToLower.Contains(System.IO.Path.GetTempPath.ToLower) AndAlso sSavedPath.ToLower.Contains("ckz_") Then
                        If Directory.Exists(sSavedPath) Then
                            Directory.Delete(sSavedPath, True)
                        End If
                        SaveSetting("Jordan Example\FenreRel", "Settings", "LastPathClientSCEQ", "")
                    End If
                End If

            Catch ex As Exception

            End Try

            ' The marker is stripped from the name on the first pass only. The application folder
            ' is recorded once, and a non-empty sSaveSCEQPath later stops the project folder from
            ' being remembered.
            If InStr(sQuestionFileName, "-/sceq/-") > 0 And bSavedSCEQPath = False Then
                sSaveSCEQPath = AppDomain.CurrentDomain.BaseDirectory
                sQuestionFileName = sQuestionFileName.Replace("-/sceq/-", "")
                bSavedSCEQPath = True
            End If


            Panel1.Dock = DockStyle.Fill


            btnBegin.Visible = False
            lblQuestionCount.Visible = False
            lblTitle2.Visible = False
            Me.Visible = True
        Else
            sQuestionFileName = ""
        End If

        ' An empty name also fails this test, so the dialog is shown when there was no argument
        ' and when Load was rerun from a prompt.
        If Not File.Exists(sQuestionFileName) Then

            open1.Title = "FenreRel - Please select an FenreRel Quiz Package to Continue..."
            open1.Filter = "FenreRel Quiz Packages (*.ezqt)|*.ezqt"

            ' "OpenFileDialog1" is the designer's default FileName, and it is cleared so the
            ' dialog does not prefill it.
            If open1.FileName = "OpenFileDialog1" Then
                open1.FileName = ""
            End If
            lblTimeLimit.Cursor = Cursors.Default
            lblTimeLimit.ForeColor = SystemColors.ControlText
            lblTimeLimit.Text = "Please Select a Quiz Package..."
            lblTimeLimit.Left = Me.ClientSize.Width / 2 - lblTimeLimit.Width / 2
            lblTimeLimit.Top = Me.ClientSize.Height / 2 - lblTimeLimit.Height / 2
            Try
                ' The Documents folder is the fallback start folder. The next block replaces it
                ' with the last folder a package loaded from, but only if that folder still
                ' exists.
                open1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Catch ex As Exception

            End Try

            Try
                Dim sSavedPath As String = GetSetting("Jordan Example\FenreRel", "Settings", "LastPathClientProjects", "")
                If sSavedPath <> "" AndAlso Directory.Exists(sSavedPath) Then
                    open1.InitialDirectory = sSavedPath
                End If
            Catch ex As Exception

            End Try

            ' On Cancel, the label turns into a blue hand-cursor link. Clicking it reruns this
            ' handler through lblTimeLimit_Click.
            If open1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                MsgBox("You must select an FenreRel Quiz Package File!", MsgBoxStyle.Critical, "FenreRel - No Quiz File Selected!")
                lblTimeLimit.Text = "Click Here to Select a Quiz Package..."
                lblTimeLimit.Cursor = Cursors.Hand
                lblTimeLimit.ForeColor = Color.FromArgb(0, 0, 255)
                lblTimeLimit.Left = Me.ClientSize.Width / 2 - lblTimeLimit.Width / 2
                lblTimeLimit.Top = Me.ClientSize.Height / 2 - lblTimeLimit.Height / 2
                Exit Sub
            End If

            sQuestionFileName = Replace(Trim(open1.FileName), """", "")
        End If
        sSourceFileName = sQuestionFileName

        ' Slot 0 to 3000 is reset to 0, meaning no answer. The handlers store 1 to 6 for a chosen
        ' option, indexed by question number.
        For i As Integer = 0 To 3000
            aAnswers(i) = 0
        Next
        lblTimeLimit.Text = "Loading Quiz Package..."
        lblTimeLimit.Left = Me.ClientSize.Width / 2 - lblTimeLimit.Width / 2
        lblTimeLimit.Top = Me.ClientSize.Height / 2 - lblTimeLimit.Height / 2
        Try
            ' The package is loaded only when CheckICSharpCode(False) returns True. If that check
            ' or LoadQuestions fails, the trial fields are cleared and the "Another" prompt is
            ' shown, so the user can pick a different file.
            If CheckICSharpCode(False) = True Then
                If LoadQuestions(sQuestionFileName) = False Then
                    bUnregistered = False
                    sLimitations = ""
                    sAuthor = ""
                    ShowStatus("", False, True, True, False)
                    lblTimeLimit.Text = "Click Here to Select Another Quiz Package..."
                    lblTimeLimit.ForeColor = Color.FromArgb(0, 0, 255)
                    lblTimeLimit.Cursor = Cursors.Hand
                    lblTimeLimit.Left = Me.ClientSize.Width / 2 - lblTimeLimit.Width / 2
                    lblTimeLimit.Top = Me.ClientSize.Height / 2 - lblTimeLimit.Height / 2
                    Exit Sub
                Else

                    Try
                        If sSaveSCEQPath = "" And bSavedSCEQPath = False Then
                            ' The package's folder is saved as the next dialog start folder, but
                            ' only for a normal launch, not for one started with the "-/sceq/-"
                            ' marker.
                            SaveSetting("Jordan Example\FenreRel", "Settings", "LastPathClientProjects", Path.GetDirectoryName(sSourceFileName))
                        End If
                    Catch ex As Exception

                    End Try

                End If
            Else
                bUnregistered = False
                sLimitations = ""
                sAuthor = ""
                ShowStatus("", False, True, True, False)
                lblTimeLimit.Text = "Click Here to Select Another Quiz Package..."
                lblTimeLimit.ForeColor = Color.FromArgb(0, 0, 255)
                lblTimeLimit.Cursor = Cursors.Hand
                lblTimeLimit.Left = Me.ClientSize.Width / 2 - lblTimeLimit.Width / 2
                lblTimeLimit.Top = Me.ClientSize.Height / 2 - lblTimeLimit.Height / 2
                Exit Sub
            End If

        Catch ex As Exception
            ' An exception during loading only resets the status, and setup then goes on to show
            ' the start screen.
            ShowStatus("", False, True, True, False)
        End Try

        btnBegin.Left = Panel1.Width / 2 - btnBegin.Width / 2
        btnBegin.Top = Panel1.Height / 2 - btnBegin.Height / 2
        lblQuestionCount.Top = btnBegin.Top + btnBegin.Height + 16

        ' With iTimeLimit = 30, the label reads "Time Limit: 30 Minute(s)". A value of 0 or less
        ' leaves the label empty.
        lblTimeLimit.Text = "Time Limit: " & IIf(iTimeLimit > 0, CStr(iTimeLimit) & " Minute(s)", "None")
        If iTimeLimit <= 0 Then lblTimeLimit.Text = ""

        lblQuestionCount.Left = Panel1.Width / 2 - lblQuestionCount.Width / 2


        ' The label is right-aligned with the same margin btnExit3 has on the left, and it is
        ' centered vertically on btnExit3.
        lblTimeLimit.Left = Panel1.Width - lblTimeLimit.Width - btnExit3.Left
        lblTimeLimit.Top = btnExit3.Top + (btnExit3.Height / 2 - lblTimeLimit.Height / 2)
        lblTimeLimit.ForeColor = Color.DarkRed


        btnBegin.Visible = True
        btnExit3.Visible = True
        btnAbout.Visible = True
        lblTimeLimit.Visible = True
        lblQuestionCount.Visible = True
        lblTitle2.Visible = True

        Try
            Panel1.BringToFront()
            Panel2.BringToFront()
        Catch ex As Exception

        End Try

        ' With AutoSize off, each option keeps the height set below, and its check mark lines up
        ' with the top of its text box.
        answer1.AutoSize = False
        answer1.TextAlign = ContentAlignment.TopLeft
        answer1.CheckAlign = ContentAlignment.TopLeft

        answer2.AutoSize = False
        answer2.TextAlign = ContentAlignment.TopLeft
        answer2.CheckAlign = ContentAlignment.TopLeft

        answer3.AutoSize = False
        answer3.TextAlign = ContentAlignment.TopLeft
        answer3.CheckAlign = ContentAlignment.TopLeft

        answer4.AutoSize = False
        answer4.TextAlign = ContentAlignment.TopLeft
        answer4.CheckAlign = ContentAlignment.TopLeft

        answer5.AutoSize = False
        answer5.TextAlign = ContentAlignment.TopLeft
        answer5.CheckAlign = ContentAlignment.TopLeft

        answer6.AutoSize = False
        answer6.TextAlign = ContentAlignment.TopLeft
        answer6.CheckAlign = ContentAlignment.TopLeft

        answer1.Height = txtAnswer1.Height
        answer2.Height = txtAnswer2.Height
        answer3.Height = txtAnswer3.Height
        answer4.Height = txtAnswer4.Height
        answer5.Height = txtAnswer5.Height
        answer6.Height = txtAnswer6.Height

        ' Each option is placed 2 pixels above its text box so the two line up.
        answer1.Top = txtAnswer1.Top - 2
        answer2.Top = txtAnswer2.Top - 2
        answer3.Top = txtAnswer3.Top - 2
        answer4.Top = txtAnswer4.Top - 2
        answer5.Top = txtAnswer5.Top - 2
        answer6.Top = txtAnswer6.Top - 2

        ToolTip1.SetToolTip(btnAbout, "Display the FenreRel About Box / EULA")
        ToolTip1.SetToolTip(btnAbout2, "Display the FenreRel About Box / EULA")
        ToolTip1.SetToolTip(btnBack, "Click to display the previous question")
        ToolTip1.SetToolTip(btnFakeBack, "Back button is currently disabled")
        ToolTip1.SetToolTip(btnBegin, "Click to start quiz")
        ToolTip1.SetToolTip(btnExit, "Click to exit the FenreRel application")
        ToolTip1.SetToolTip(btnExit2, "Click to exit the FenreRel application")
        ToolTip1.SetToolTip(btnExit3, "Click to exit the FenreRel application")
        ToolTip1.SetToolTip(btnNext, "Click to display the next question")
        ToolTip1.SetToolTip(btnPrint, "Click to select a printer and print your results")
        ToolTip1.SetToolTip(btnSaveResults, "Click to save your results as HTML or Text")
        ToolTip1.SetToolTip(btnCopy, "Click to copy your results as Text to the clipboard")

        ToolTip1.SetToolTip(answer1, "Click to choose answer 1 as your answer")
        ToolTip1.SetToolTip(answer2, "Click to choose answer 2 as your answer")
        ToolTip1.SetToolTip(answer3, "Click to choose answer 3 as your answer")
        ToolTip1.SetToolTip(answer4, "Click to choose answer 4 as your answer")
        ToolTip1.SetToolTip(answer5, "Click to choose answer 5 as your answer")
        ToolTip1.SetToolTip(answer6, "Click to choose answer 6 as your answer")

        ToolTip1.SetToolTip(txtAnswer1, "Click to choose answer 1 as your answer")
        ToolTip1.SetToolTip(txtAnswer2, "Click to choose answer 2 as your answer")
        ToolTip1.SetToolTip(txtAnswer3, "Click to choose answer 3 as your answer")
        ToolTip1.SetToolTip(txtAnswer4, "Click to choose answer 4 as your answer")
        ToolTip1.SetToolTip(txtAnswer5, "Click to choose answer 5 as your answer")
        ToolTip1.SetToolTip(txtAnswer6, "Click to choose answer 6 as your answer")
        btnBegin.Focus()
        Me.Visible = True
        ' DoEvents lets the newly shown form paint before the modal notice blocks the message
        ' loop. sAuthor and sLimitations are added to the message only when they are non-empty.
        If bUnregistered = True Then
            System.Windows.Forms.Application.DoEvents()
            MsgBox("This Quiz Package was created" & IIf(sAuthor <> "", " by """ & sAuthor & """", "") & " with an unregistered trial copy of EZQuizMaker Builder!" & vbNewLine & vbNewLine & IIf(sLimitations <> "", "The following features were ignored from this Quiz Package:" & vbNewLine & vbNewLine & sLimitations.Replace(" - ", vbTab & "- ") & vbNewLine & vbNewLine, "") & "If you are the author of this Quiz Package and you wish to remove" & vbNewLine & "this message please register and then open and re-save this quiz package.", MsgBoxStyle.Information, "FenreRel - Please Register!")
        End If
    End Sub

    ''' <summary>
    ''' Checking or clearing answer1 lets answerSelected respond to a change in the current choice.
    ''' </summary>
    Private Sub answer1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer1.CheckedChanged
        answerSelected()
    End Sub

    Private Sub answer2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer2.CheckedChanged
        answerSelected()
    End Sub

    Private Sub answer3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer3.CheckedChanged
        answerSelected()
    End Sub

    Private Sub answer4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer4.CheckedChanged
        answerSelected()
    End Sub

    Private Sub answer5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer5.CheckedChanged
        answerSelected()
    End Sub

    Private Sub answer6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer6.CheckedChanged
        answerSelected()
    End Sub

    ''' <summary>
    ''' The checked option is saved before moving on. If no option is checked, the question's stored
    ''' value stays as it was, which is 0 if it was never answered.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If answer1.Checked = True Then
            aAnswers(iCurrentQuestion) = 1
        End If
        If answer2.Checked = True Then
            aAnswers(iCurrentQuestion) = 2
        End If
        If answer3.Checked = True Then
            aAnswers(iCurrentQuestion) = 3
        End If
        If answer4.Checked = True Then
            aAnswers(iCurrentQuestion) = 4
        End If
        If answer5.Checked = True Then
            aAnswers(iCurrentQuestion) = 5
        End If
        If answer6.Checked = True Then
            aAnswers(iCurrentQuestion) = 6
        End If

        ' The "&Finish >>" caption marks the last question. Finishing stops the countdown and
        ' calls GetResults(False); the timer calls it with True instead.
        If btnNext.Text = "&Finish >>" Then
            tmrTimeLimit.Enabled = False
            GetResults(False)
        Else
            ' For example, with iTotalQuestions = 10, going from question 9 to 10 loads question
            ' 10 and changes the caption to Finish.
            If iCurrentQuestion <= iTotalQuestions Then
                iCurrentQuestion += 1
                LoadQuestion(iCurrentQuestion)

                If iCurrentQuestion = iTotalQuestions Then
                    btnNext.Text = "&Finish >>"
                Else
                    btnNext.Text = "&Next >>"
                End If

                ' When the newly loaded question has no option checked, Next stays disabled until
                ' a choice is made.
                If answer1.Checked = False And answer2.Checked = False And answer3.Checked = False And answer4.Checked = False And answer5.Checked = False And answer6.Checked = False Then
                    btnNext.Enabled = False
                End If
                btnBack.Enabled = True

                ' Focus is moved onto line1, away from the answer controls.
                line1.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The current choice is saved first, so going back keeps it just as Next does.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If answer1.Checked = True Then
            aAnswers(iCurrentQuestion) = 1
        End If
        If answer2.Checked = True Then
            aAnswers(iCurrentQuestion) = 2
        End If
        If answer3.Checked = True Then
            aAnswers(iCurrentQuestion) = 3
        End If
        If answer4.Checked = True Then
            aAnswers(iCurrentQuestion) = 4
        End If
        If answer5.Checked = True Then
            aAnswers(iCurrentQuestion) = 5
        End If
        If answer6.Checked = True Then
            aAnswers(iCurrentQuestion) = 6
        End If
        If iCurrentQuestion >= 1 Then
            iCurrentQuestion -= 1
            LoadQuestion(iCurrentQuestion)
            ' On question 1 there is nothing earlier, so Back is disabled. Going back always
            ' leaves the last question, so the caption returns to Next.
            If iCurrentQuestion = 1 Then
                btnBack.Enabled = False
            Else
                btnBack.Enabled = True
            End If
            btnNext.Text = "&Next >>"
        End If
    End Sub

    Private Sub btnBegin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBegin.Click
        btnExit.Visible = True
        btnBegin.Enabled = False
        btnExit3.Enabled = False
        btnAbout.Enabled = False
        ' This undoes the transparent-over-picture setup from Load. The labels return to the form
        ' and take lblTestName's background color.
        lblTitle2.BackColor = lblTestName.BackColor
        lblTitle2.Parent = Me
        lblTimeLimit.BackColor = lblTestName.BackColor
        lblTimeLimit.Parent = Me
        lblQuestionCount.BackColor = lblTestName.BackColor
        lblQuestionCount.Parent = Me
        PictureBox1.Image = btnBack.Image
        lblTimeLimit.Visible = False
        lblQuestionCount.Visible = False
        Panel1.Visible = False
        statusBar1.Visible = True

        If iTimeLimit > 0 Then
            ' The clock text uses the same format as in tmrTimeLimit_Tick. With 125 remaining,
            ' Int(125 / 60) = 2 and 125 Mod 60 = 5, giving "02m 05s".
            Dim sTimeLeft As String = Format(Int(iTimeLimitMS / 60), "0#") & "m " & Format(iTimeLimitMS Mod 60, "0#") & "s"
            ToolStripStatusLabel1.Text = " Time Remaining: " & sTimeLeft
            ToolStripStatusLabel1.ForeColor = Color.DarkRed
            Me.Text = "FenreRel - " & sTimeLeft & " Remaining - " & lblTitle2.Text
            tmrTimeLimit.Enabled = True
        End If

        ' The first question is loaded before the separator lines are laid out, because line1 is
        ' placed from lblQuestion's position and height.
        LoadQuestion(1)

        Try
            ' The labels are used as thin 3D rules spanning the client width with a 4-pixel margin
            ' on each side. line1 sits under the question and line7 sits 8 pixels above Next.
            line1.AutoSize = False
            line1.Top = lblQuestion.Top + lblQuestion.Height + 6
            line1.Left = 4
            line1.Width = Me.ClientSize.Width - 8
            line1.Height = 2
            line1.BorderStyle = BorderStyle.Fixed3D
            line1.Visible = True

            line7.AutoSize = False
            line7.Top = btnNext.Top - 8
            line7.Left = 4
            line7.Width = Me.ClientSize.Width - 8
            line7.Height = 2
            line7.BorderStyle = BorderStyle.Fixed3D
            line7.Visible = True

        Catch ex As Exception

        End Try
        ' The tab order is rebuilt for question mode, so only the answer controls, Exit, Back and
        ' Next can be reached with Tab.
        Try
            For Each myControl As Control In Me.Controls
                myControl.TabStop = False
            Next
            For Each myControl As Control In Me.Panel1.Controls
                myControl.TabStop = False
            Next
            For Each myControl As Control In Me.Panel2.Controls
                myControl.TabStop = False
            Next


            answer1.TabStop = True
            answer2.TabStop = True
            answer3.TabStop = True
            answer4.TabStop = True
            answer5.TabStop = True
            answer6.TabStop = True
            txtAnswer1.TabStop = True
            txtAnswer2.TabStop = True
            txtAnswer3.TabStop = True
            txtAnswer4.TabStop = True
            txtAnswer5.TabStop = True
            txtAnswer6.TabStop = True
            btnExit.TabStop = True
            btnBack.TabStop = True
            btnNext.TabStop = True
        Catch ex As Exception

        End Try

        answer1.Focus()
        answer1.Enabled = True
        answer2.Enabled = True
        answer3.Enabled = True
        answer4.Enabled = True
        answer5.Enabled = True
        answer6.Enabled = True
        txtAnswer1.Enabled = True
        txtAnswer2.Enabled = True
        txtAnswer3.Enabled = True
        txtAnswer4.Enabled = True
        txtAnswer5.Enabled = True
        txtAnswer6.Enabled = True
        ' The start time is kept as a long date and time string.
        sBeginTime = Now.ToLongDateString & " " & Now.ToLongTimeString
    End Sub

    Private Sub tmrTimeLimit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTimeLimit.Tick
        ' Counts down one second a tick, shown as btnBegin_Click shows it. At zero the choice on
        ' screen is kept, as Next keeps it, and the quiz ends.
        iTimeLimitMS -= 1
        ' Format "0#" pads each part to two digits, so 59 remaining shows as "00m 59s".
        Dim sTimeLeft As String = Format(Int(iTimeLimitMS / 60), "0#") & "m " & Format(iTimeLimitMS Mod 60, "0#") & "s"
        ToolStripStatusLabel1.Text = " Time Remaining: " & sTimeLeft
        Me.Text = "FenreRel - " & sTimeLeft & " Remaining - " & lblTitle2.Text
        If iTimeLimitMS <= 0 Then
            tmrTimeLimit.Enabled = False
            Dim aChoices() As RadioButton = {answer1, answer2, answer3, answer4, answer5, answer6}
            For i As Integer = 0 To 5
                If aChoices(i).Checked = True Then aAnswers(iCurrentQuestion) = i + 1
            Next
            GetResults(True)
        End If
    End Sub

    ''' <summary>
    ''' Docks the image windows beside this window again; they call this after zooming out.
    ''' </summary>
    Public Sub frmMain_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Move can fire before the window handle exists, and the image windows are not
        ' repositioned until it does.
        If Not Me.IsHandleCreated Then Exit Sub
        Try
            frmImage.frmImage_Move(sender, e)
            frmImage2.frmImage2_Move(sender, e)
            frmImage3.frmImage3_Move(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' All three Exit buttons share this handler and close the form.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click, btnExit2.Click, btnExit3.Click
        Me.Close()
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click, btnAbout2.Click
        ' The About box is shown modally, owned by this form.
        frmAbout.ShowDialog(Me)
    End Sub

    Private Sub btnSaveResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveResults.Click
        ' The second filter saves the text report; the others save the HTML page when there is one.
        If Save1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' FilterIndex counts from 1. For example, choosing filter 2 writes sResults, while
                ' filter 1 writes sResultsHTML, or sResults if no HTML was built.
                File.WriteAllText(Save1.FileName, IIf(Save1.FilterIndex = 2 Or sResultsHTML = "", sResults, sResultsHTML))
            Catch ex As Exception
                MsgBox("Unable to save your results!" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "FenreRel - Save Failed")
            End Try
        End If
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Clipboard.SetText(sResults)
    End Sub

    ''' <summary>
    ''' This holds the index of the next results line to print. It carries over between PrintPage
    ''' calls so each page continues where the last one stopped.
    ''' </summary>
    Private iPrintLine As Integer = 0

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim dlgPrint As New PrintDialog
        dlgPrint.Document = PrintDocument1
        Try
            If dlgPrint.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The index is reset before each print job, so the output starts at the first
                ' line.
                iPrintLine = 0
                PrintDocument1.Print()
            End If
        Catch ex As Exception
            MsgBox("Unable to print your results!" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "FenreRel - Print Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Lays the results text out line by line within the margins, going on where the last page
    ''' stopped; long lines wrap inside the margins.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Carriage returns are removed and the text is split on line feeds, so both CRLF and LF
        ' line endings give one entry per line.
        Dim aLines() As String = Split(Replace(sResults, vbCr, ""), vbLf)
        Dim y As Single = e.MarginBounds.Top
        Using oFont As New Font("Courier New", 10)
            Do While iPrintLine < aLines.Length
                ' A space is added so an empty line still measures one line high. Passing the
                ' margin width makes the height include any wrapping.
                Dim fHeight As Single = e.Graphics.MeasureString(aLines(iPrintLine) & " ", oFont, e.MarginBounds.Width).Height
                ' A page ends when the next line would pass the bottom margin. The y > Top test
                ' lets at least one line print on each page, even one taller than the page, so
                ' printing always moves forward. For example, with a 900-unit margin height and
                ' 16-unit lines, 56 lines fit on a page.
                If y + fHeight > e.MarginBounds.Bottom And y > e.MarginBounds.Top Then Exit Do
                e.Graphics.DrawString(aLines(iPrintLine), oFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, y, e.MarginBounds.Width, fHeight))
                y += fHeight
                iPrintLine += 1
            Loop
        End Using
        e.HasMorePages = (iPrintLine < aLines.Length)
        ' After the last page, the index is reset for the next print.
        If Not e.HasMorePages Then iPrintLine = 0
    End Sub

    Private Sub lblTimeLimit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTimeLimit.Click
        ' Only the "Click Here..." prompts ask again for a quiz package.
        If lblTimeLimit.Text = "Click Here to Select a Quiz Package..." Or lblTimeLimit.Text = "Click Here to Select Another Quiz Package..." Then
            frmMain_Load(sender, e)
        End If
    End Sub

    ' Each box shows its text with doubled quotes made single.
    Private Sub UndoubleQuotes(ByVal txtBox As TextBox)
        ' Setting Text raises TextChanged again, so the check repeats on the new text until no
        ' pair of quotes is left.
        If InStr(txtBox.Text, """""") > 0 Then txtBox.Text = Replace(txtBox.Text, """""", """")
    End Sub

    Private Sub txtAnswer1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer1.TextChanged
        UndoubleQuotes(txtAnswer1)
    End Sub

    Private Sub txtAnswer2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer2.TextChanged
        UndoubleQuotes(txtAnswer2)
    End Sub

    Private Sub txtAnswer3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer3.TextChanged
        UndoubleQuotes(txtAnswer3)
    End Sub

    Private Sub txtAnswer4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer4.TextChanged
        UndoubleQuotes(txtAnswer4)
    End Sub

    Private Sub txtAnswer5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer5.TextChanged
        UndoubleQuotes(txtAnswer5)
    End Sub

    Private Sub txtAnswer6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer6.TextChanged
        UndoubleQuotes(txtAnswer6)
    End Sub

    Private Sub lblQuestion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQuestion.TextChanged
        UndoubleQuotes(lblQuestion)
    End Sub

    ' Clicking an answer's text chooses that answer.
    Private Sub txtAnswer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswer1.Click, txtAnswer2.Click, txtAnswer3.Click, txtAnswer4.Click, txtAnswer5.Click, txtAnswer6.Click
        Dim aTexts() As TextBox = {txtAnswer1, txtAnswer2, txtAnswer3, txtAnswer4, txtAnswer5, txtAnswer6}
        Dim aChoices() As RadioButton = {answer1, answer2, answer3, answer4, answer5, answer6}
        ' Sender is always one of the six listed boxes, so i is 0 to 5. A disabled option is not
        ' checked, which keeps clicks from acting before Begin.
        Dim i As Integer = Array.IndexOf(aTexts, sender)
        If aChoices(i).Enabled Then aChoices(i).Checked = True
    End Sub
End Class
