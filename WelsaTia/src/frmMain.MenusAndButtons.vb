' Event handlers for the main quiz editor window: e-mail result settings, question navigation and
' editing, the menus, opening recent packages, help and update links, image selection and building
' a self-contained executable quiz. iCurrentQuestion always holds one less than the shown question
' number, so btnBack_Click, btnDelete_Click and RemoveQuestion work with iCurrentQuestion + 1 as
' the stored slot. bQuestionJumpButton is set just before btnBack_Click or btnNext_Click is
' called, and btnBack_Click clears it on entry, so it affects only that one call. Most toolbar
' buttons have a menu item that calls the same handler, and UpdateMenus copies the buttons'
' enabled state onto those items. Changes to the e-mail fields set bIsChanged and recompute
' bEmailResults, which gates the Test button.
Imports System.IO
Imports System.Drawing
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub txtSMTP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtSMTP.TextChanged
        ' Any edit to the SMTP server marks the package unsaved, and emptying the field unticks
        ' chkPW. The Test button is enabled only while both the address and the server are
        ' non-empty.
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        If Len(txtSMTP.Text) = 0 Then
            chkPW.Checked = False
        End If
        If Len(txtEmail.Text) > 0 And Len(txtSMTP.Text) > 0 Then
            bEmailResults = True
        Else
            bEmailResults = False
        End If
        btnTest.Enabled = bEmailResults
    End Sub 'If they change the email settings

    Private Sub txtEmail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtEmail.TextChanged
        ' This repeats the SMTP handler's logic for the address field, so editing either field
        ' alone gives the same enabled state for the Test button.
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        If Len(txtEmail.Text) = 0 Then
            chkPW.Checked = False
        End If
        If Len(txtEmail.Text) > 0 And Len(txtSMTP.Text) > 0 Then
            bEmailResults = True
        Else
            bEmailResults = False
        End If
        btnTest.Enabled = bEmailResults
    End Sub 'If they change the email settings

    Private Sub txtPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtPass.TextChanged
        ' A password edit marks the package unsaved, but the Test button still depends only on the
        ' address and server fields.
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        If Len(txtEmail.Text) > 0 And Len(txtSMTP.Text) > 0 Then
            bEmailResults = True
        Else
            bEmailResults = False
        End If
        btnTest.Enabled = bEmailResults
    End Sub 'If they change the email settings

    Private Sub cbEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbEmail.CheckedChanged


        ' The two layouts differ by 130 pixels in both the group box height (324 against 194) and
        ' the form height (832 against 702). The form grows exactly as much as the box, and
        ' GroupBox3 is moved to sit 6 pixels below it.
        If cbEmail.Checked Then
            If Len(txtEmail.Text) > 0 And Len(txtSMTP.Text) > 0 Then
                bEmailResults = True
            Else
                bEmailResults = False
            End If
            btnTest.Enabled = bEmailResults
            txtEmail.Enabled = True
            txtSMTP.Enabled = True
            txtUser.Enabled = True
            txtPass.Enabled = True
            Label17.Enabled = True
            Label18.Enabled = True
            Label19.Enabled = True
            Label20.Enabled = True
            Label21.Enabled = True
            GroupBox1.Height = 324
            GroupBox3.Top = GroupBox1.Top + GroupBox1.Height + 6
            Me.Height = 832
            cbEmail.Text = "Email Results:"
            ' The registration prompt is skipped while questions are being loaded, so opening a
            ' package that has e-mail turned on does not bring up the nag.
            If bRegistered = False And bLoadingQuestions = False Then
                PleaseRegister(vbTab + "- Sending results via e-mail", True, "cbEmail")
            End If
            lnkToggleEmail.Left = cbEmail.Left + cbEmail.Width + 2
            lnkToggleEmail.Visible = True
            lnkToggleEmail.Text = "(Hide)"
            txtEmail.Select()
        Else
            GroupBox1.Height = 194
            GroupBox3.Top = GroupBox1.Top + GroupBox1.Height + 6
            Me.Height = 702
            cbEmail.Text = "Email Results..."
            ' Turning the option off clears bEmailResults outright, whatever the fields contain,
            ' so the Test button stays disabled until the box is ticked again.
            bEmailResults = False
            btnTest.Enabled = bEmailResults
            txtEmail.Enabled = False
            txtSMTP.Enabled = False
            txtUser.Enabled = False
            txtPass.Enabled = False
            lnkToggleEmail.Visible = False
            lnkToggleEmail.Text = "(Show...)"
            Label17.Enabled = False
            Label18.Enabled = False
            Label19.Enabled = False
            Label20.Enabled = False
            Label21.Enabled = False
        End If
    End Sub 'If they select the email results option

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnTest.Click
        btnTest.Enabled = False 'Just to let them know it was pressed.
        ' All the shared e-mail settings are blanked before the form is read, so nothing from an
        ' earlier test remains if validation stops partway through.
        sEmailResultsTo = ""
        sEmailResultsFrom = ""
        sSMTPServer = ""
        sSMTPUser = ""
        sSMTPPass = ""
        bEmailResults = False
        Try
            If cbEmail.Checked Then
                sEmailResultsTo = Trim(txtEmail.Text)
                sEmailResultsFrom = Trim(txtEmail.Text)
                If Len(sEmailResultsTo) > 0 And InStr(sEmailResultsTo, "@") > 0 And InStr(sEmailResultsTo, ".") > 0 Then
                    sSMTPServer = Trim(txtSMTP.Text)
                    If Len(sSMTPServer) > 0 Then
                        If Len(sEmailResultsFrom) < 1 Or (InStr(sEmailResultsFrom, "@") <= 0 And InStr(sEmailResultsFrom, ".") <= 0) Then
                            sEmailResultsFrom = sEmailResultsTo
                        End If
                        sSMTPUser = Trim(txtUser.Text)
                        sSMTPPass = Trim(txtPass.Text)
                        ' bEmailResults becomes True only when the address passes the check and
                        ' the server is non-empty. The message below and the final state of the
                        ' Test button both depend on it.
                        bEmailResults = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        If EmailResults("This is a test e-mail sent from FenreRel Builder.") = True Then
            MsgBox("Test Sent! Please check your email to confirm.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Test Sent!")
        Else
            ' The invalid-address message appears only when validation failed. If the settings
            ' were valid but EmailResults returned False, this handler shows no message of its
            ' own.
            If bEmailResults = False Then
                MsgBox("Invalid e-mail address specified! The test was not sent.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Test Not Sent!")
            End If
        End If
        ' The Test button is enabled again only if the settings were valid, so a bad address
        ' leaves it disabled until one of the fields changes.
        btnTest.Enabled = bEmailResults
    End Sub 'Test the results e-mail feature

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        Try
            ' A value of 0 means question 1 is already shown, so there is no earlier question to
            ' move to.
            If iCurrentQuestion < 1 Then
                Exit Sub
            End If
            ' The flag makes btnBack_Click load question 1 instead of the previous one.
            ' btnBack_Click also stores the shown question first.
            bQuestionJumpButton = True
            btnBack_Click(sender, e)
        Catch ex As Exception
        End Try
    End Sub 'Go To First Question in Quiz

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        Try
            ' These checks match CheckQuestion except for the final one that the correct answer's
            ' text is non-blank. When bIsSaving is set, the messages are suppressed but the
            ' handler still stops.
            If iCurrentQuestion <= iTotalQuestions Then
                If Trim(txtQuestion.Text) = "" Then
                    If bIsSaving = False Then
                        MsgBox("You must enter a question first!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Required field missing")
                    End If
                    Exit Sub
                End If
                If Trim(answer1.Text) = "" Or Trim(answer2.Text) = "" Then
                    If bIsSaving = False Then
                        MsgBox("You must enter at least 2 answers first!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Required field missing")
                    End If
                    Exit Sub
                End If
                Dim iTmpAnswer As Integer = 0
                ' Each ticked radio button overwrites iTmpAnswer, so the highest-numbered ticked
                ' answer wins. Here the value is only used to detect that no answer is ticked.
                If correct1.Checked = True Then
                    iTmpAnswer = 1
                End If
                If correct2.Checked = True Then
                    iTmpAnswer = 2
                End If
                If correct3.Checked = True Then
                    iTmpAnswer = 3
                End If
                If correct4.Checked = True Then
                    iTmpAnswer = 4
                End If
                If correct5.Checked = True Then
                    iTmpAnswer = 5
                End If
                If correct6.Checked = True Then
                    iTmpAnswer = 6
                End If
                If iTmpAnswer = 0 Then
                    If bIsSaving = False Then
                        MsgBox("You must select the correct answer first!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Required option missing")
                    End If
                    Exit Sub
                End If
                ' Images must be filled in from the first slot up. For example, image 3 set with
                ' image 2 empty is rejected, and so is image 2 set with image 1 empty.
                If (txtImage2.Text <> "" And txtImage.Text = "") Or (txtImage3.Text <> "" And (txtImage.Text = "" Or txtImage2.Text = "")) Then
                    If bIsSaving = False Then
                        MsgBox("Images must be in sequential order! i.e. If you select image 2 you must also select image 1, and if you select 3 you must also select 1 and 2!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid option")
                    End If
                    Exit Sub
                End If
                ' The flag is set in the same way btnFirst_Click sets it before calling
                ' btnBack_Click, this time for btnNext_Click. The Last button is disabled after
                ' the jump.
                bQuestionJumpButton = True
                btnNext_Click(sender, e)
                btnLast.Enabled = False
            End If
        Catch ex As Exception
        End Try
        ' UpdateMenus runs even when validation exits early or an exception is swallowed, so the
        ' menu items always match the buttons afterwards.
        UpdateMenus()
    End Sub 'Save current question and Go To Last Question in Quiz

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Delete does nothing on the last question. UpdateMenus also keeps the button disabled in
        ' that case.
        If iCurrentQuestion = iTotalQuestions Then
            Exit Sub
        End If
        If MsgBox("Are you sure you want to completely remove/delete " & GroupBox3.Text & " from this quiz?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Are you sure?") = MsgBoxResult.Yes Then
            ' Because iCurrentQuestion is one less than the shown number, adding 1 passes the
            ' number shown in GroupBox3. Question 4, for example, is removed with
            ' RemoveQuestion(4).
            RemoveQuestion(iCurrentQuestion + 1)
        End If
    End Sub 'Remove Current Question from Quiz

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clearing only happens after an explicit Yes, and No is the default button, so pressing
        ' Enter cancels.
        If MsgBox("Are you sure you want to clear all data (question, answers, images, reason) for " & GroupBox3.Text & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Are you sure?") <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        answer1.Text = ""
        answer2.Text = ""
        answer3.Text = ""
        answer4.Text = ""
        answer5.Text = ""
        answer6.Text = ""
        correct1.Checked = False
        correct2.Checked = False
        correct3.Checked = False
        correct4.Checked = False
        correct5.Checked = False
        correct6.Checked = False
        txtQuestion.Text = ""
        txtImage.Text = ""
        txtImage2.Text = ""
        txtImage3.Text = ""
        txtDescription.Text = ""
        Try
            ' Each preview window is reset to the placeholder picture in its own Try block, so a
            ' failure on one window does not stop the others from being reset.
            frmImage.picImage.Image = My.Resources.noimage
        Catch ex As Exception
        End Try
        Try
            frmImage2.picImage.Image = My.Resources.noimage
        Catch ex As Exception
        End Try
        Try
            frmImage3.picImage.Image = My.Resources.noimage
        Catch ex As Exception
        End Try
        If Trim(txtImage.Text) <> "" Then
            Try
                File.Delete(txtImage.Text)
            Catch ex As Exception
            End Try
        End If
        If Trim(txtImage2.Text) <> "" Then
            Try
                File.Delete(txtImage2.Text)
            Catch ex As Exception
            End Try
        End If
        If Trim(txtImage3.Text) <> "" Then
            Try
                File.Delete(txtImage3.Text)
            Catch ex As Exception
            End Try
        End If
    End Sub 'Clear all data from Current Question

    Public Function UpdateMenus() As Boolean
        Try
            ' Delete is disabled on the last question and when iTotalQuestions is negative, which
            ' btnBack_Click's scan leaves in place when no question has text.
            If iCurrentQuestion = iTotalQuestions Or iTotalQuestions < 0 Then
                btnDelete.Enabled = False
            Else
                btnDelete.Enabled = True
            End If
            ' Each menu item copies the current enabled state of its button, so this has to run
            ' after the buttons are updated. The function always returns True, even if an
            ' exception is swallowed.
            mnuClear.Enabled = btnClear.Enabled
            mnuRemove.Enabled = btnDelete.Enabled
            mnuRemove.Enabled = btnDelete.Enabled
            mnuNext.Enabled = btnNext.Enabled
            mnuPrevious.Enabled = btnBack.Enabled
            mnuFirst.Enabled = btnFirst.Enabled
            mnuLast.Enabled = btnLast.Enabled
        Catch ex As Exception
        End Try
        Return True
    End Function 'Sync menus with toolbar

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuExit.Click
        Me.Close()
    End Sub 'Exit

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuNew.Click
        Call btnNew_Click(sender, e)
    End Sub 'New

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuOpen.Click
        Call btnOpen_Click(sender, e)
    End Sub 'Open

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSave.Click
        ' bSaveNow is cleared before the save handler runs, so the menu's Save behaves as a normal
        ' save. mnuSaveNow_Click calls SaveQuiz(True) directly instead.
        bSaveNow = False
        Call btnSave_Click(sender, e)
    End Sub 'Save

    Private Sub mnuNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuNext.Click
        Call btnNext_Click(sender, e)
    End Sub 'Next Question

    Private Sub mnuPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuPrevious.Click
        Call btnBack_Click(sender, e)
    End Sub 'Previous Question

    Private Sub mnuFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuFirst.Click
        Call btnFirst_Click(sender, e)
    End Sub 'First Question

    Private Sub mnuLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuLast.Click
        Call btnLast_Click(sender, e)
    End Sub 'Last Question

    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuClear.Click
        Call btnClear_Click(sender, e)
    End Sub 'Clear Current Question

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuRemove.Click
        Call btnDelete_Click(sender, e)
    End Sub 'Remove Current Question

    Private Sub FileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles FileToolStripMenuItem.Click
        ' Clicking a top-level menu refreshes its items just before they drop down, so they match
        ' the toolbar buttons at that moment.
        UpdateMenus()
    End Sub 'Update Menus

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ToolStripMenuItem1.Click
        UpdateMenus()
    End Sub 'Update Menus

    Private Sub ViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ViewToolStripMenuItem.Click
        UpdateMenus()
    End Sub 'Update Menus

    Private Sub txtUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtUser.TextChanged
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        ' As with the password field, the user name does not affect the Test button, which still
        ' depends on the address and server.
        If Len(txtEmail.Text) > 0 And Len(txtSMTP.Text) > 0 Then
            bEmailResults = True
        Else
            bEmailResults = False
        End If
        btnTest.Enabled = bEmailResults
    End Sub 'If they change the email settings

    Private Sub mnuRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuRegister.Click
        If bRegistered = True Then
            ' The registered name is taken from the menu caption by removing the first occurrence
            ' of "&Registered to ". For example, "&Registered to Acme" is shown as "Acme".
            If MsgBox("You are already registered as """ & Replace(mnuRegister.Text, "&Registered to ", "", 1, 1) & """." & vbCrLf & vbCrLf & "Do you want to change your registration information?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Change registration information?") = MsgBoxResult.Yes Then
                frmRegister.Owner = Me
                frmRegister.ShowDialog()
            End If
        Else
            frmRegister.Owner = Me
            frmRegister.ShowDialog()
        End If
    End Sub 'Register or Change Registration

    Public Sub OpenMRUFile(ByVal sFileName As String)
        ' Opening a package needs the zip library, so nothing else happens if CheckICSharpCode
        ' reports it cannot be loaded.
        If CheckICSharpCode(False) = False Then
            Exit Sub
        End If

        Try
            If sFileName <> "" Then
                ' A missing or blank path shows a message and calls ManageMRU("", False) instead
                ' of opening. Any exception during this check takes the same route.
                If File.Exists(sFileName) = False Then
                    MsgBox(Chr(34) & sFileName & Chr(34) & vbCrLf & vbCrLf & "The selected Quiz Package does not exist!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Quiz Package Not Found!")
                    ManageMRU("", False)
                    Exit Sub 'Do nothing
                End If
            Else
                ManageMRU("", False)
                Exit Sub
            End If
        Catch ex As Exception
            ManageMRU("", False)
            Exit Sub
        End Try

        ' Unregistered use is limited by iRegOpenCount. Once it reaches 3, a fourth open in the
        ' session brings up the registration prompt and stops.
        If bRegistered = False Then
            If iRegOpenCount >= 3 Then
                PleaseRegister(vbTab & "- Opening more than 3 quiz packages per session", True, "")
                Exit Sub
            End If
        End If
        If bIsChanged = True Then
            Dim tmpResult As MsgBoxResult = MsgBoxResult.Cancel
            Try
                ' The remaining count shown is 3 - (iRegOpenCount + 1), the number left after this
                ' open. With two packages already opened this session, it reads 0. The Catch
                ' repeats the prompt without the file name.
                tmpResult = MsgBox(IIf(bRegistered, "", "Please Note:" & vbCrLf & "You are limited to opening 3 quiz packages per session." & vbCrLf & "You have " & (3 - (iRegOpenCount + 1)) & " open(s) remaining in this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf) & "The " & IIf(sLastOpenedFile = "", "Untitled", Chr(34) & Path.GetFileName(sLastOpenedFile) & Chr(34)) & " Quiz Package file has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton3)
            Catch ex As Exception
                tmpResult = MsgBox(IIf(bRegistered, "", "Please Note:" & vbCrLf & "You are limited to opening 3 quiz packages per session." & vbCrLf & "You have " & (3 - (iRegOpenCount + 1)) & " open(s) remaining in this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf) & "The Quiz Package file has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton3)
            End Try
            ' Yes saves first and aborts the open if the save fails, passing True only when a file
            ' is already open. Cancel aborts the open, and No continues without saving.
            If tmpResult = MsgBoxResult.Yes Then
                If SaveQuiz(sLastOpenedFile <> "") = False Then
                    Exit Sub
                End If
            ElseIf tmpResult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        Else
            If bRegistered = False Then
                MsgBox("Please Note:" & vbCrLf & "You are limited to opening 3 quiz packages per session." & vbCrLf & "You have " & (3 - (iRegOpenCount + 1)) & " open(s) remaining in this session." & vbCrLf & "Please register to remove this limitation.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
            End If
        End If
        Try
            ' Double quotes are removed from the path before loading, so a path that arrives
            ' quoted from a command line or a list still opens.
            sQuestionFileName = Replace(sFileName, Chr(34), "")
            LoadQuestions(sQuestionFileName, False)
            ShowStatus("", False, True, True)
            Try
                ' A path containing ".tmp" does not update the remembered folder, so temporary
                ' files never become the default location for the dialogs.
                If InStr(LCase(sFileName), ".tmp") = 0 Then
                    save1.InitialDirectory = Path.GetDirectoryName(sFileName)
                    open2.InitialDirectory = Path.GetDirectoryName(sFileName)
                    SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathProjects", save1.InitialDirectory)
                End If
            Catch ex As Exception
            End Try
            ' The count goes up only when LoadQuestions and ShowStatus finish without throwing, so
            ' a failed load does not use up one of the three opens.
            iRegOpenCount += 1
        Catch ex As Exception
            ShowStatus("", False, True, True)
        End Try
    End Sub

    Private Sub mnuMRU1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuMRU1.Click
        ' Each recent-file item keeps its full path in ToolTipText, and that path is passed on to
        ' OpenMRUFile.
        Call OpenMRUFile(mnuMRU1.ToolTipText)
    End Sub 'MRU#1

    Private Sub mnuMRU2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuMRU2.Click
        Call OpenMRUFile(mnuMRU2.ToolTipText)
    End Sub 'MRU#2

    Private Sub mnuMRU3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuMRU3.Click
        Call OpenMRUFile(mnuMRU3.ToolTipText)
    End Sub 'MRU#3

    Private Sub mnuMRU4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuMRU4.Click
        Call OpenMRUFile(mnuMRU4.ToolTipText)
    End Sub 'MRU#4

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuHelp.Click
        Try
            Dim WebBrowser As New Process
            ' The registered name is added to the help address only when it is longer than two
            ' characters. Otherwise the bare help page opens.
            WebBrowser.StartInfo.FileName = "http://www.quizbuilder.example/index.php?page=help" & IIf(Len(sRegisteredName) > 2, "&name=" & sRegisteredName, "")
            WebBrowser.StartInfo.UseShellExecute = True
            WebBrowser.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            WebBrowser.Start()
            ' UseShellExecute hands the address to the system's default browser. The Process
            ' object is closed straight after starting, which releases it without affecting the
            ' browser.
            WebBrowser.Close()
        Catch ex As Exception
            MsgBox("Unable to launch your browser to http://www.quizbuilder.example/help" & vbCrLf & vbCrLf & "Please visit http://www.quizbuilder.example/help manually to view the FenreRel Help Documentation.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub 'Launch Website

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuAbout.Click
        With frmAbout
            .Owner = Me
            .ShowDialog()
        End With
    End Sub 'About

    Private Sub mnuUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuUpdate.Click
        Dim sPostData As String = ""
        ' The query string carries the running assembly's product version, plus the registered
        ' name and serial when each is longer than two characters.
        sPostData &= "&v=" & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion
        sPostData &= IIf(Len(sRegisteredName) > 2, "&user=" & sRegisteredName, "")
        sPostData &= IIf(Len(sRegisteredSerial) > 2, "&ukey=" & sRegisteredSerial, "")
        Try
            Dim WebBrowser As New Process
            WebBrowser.StartInfo.FileName = "http://www.quizbuilder.example/index.php?page=update" & sPostData
            WebBrowser.StartInfo.UseShellExecute = True
            WebBrowser.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            WebBrowser.Start()
            WebBrowser.Close()
        Catch ex As Exception
            MsgBox("Unable to launch your browser to the updater page at http://www.quizbuilder.example/" & vbCrLf & vbCrLf & "Please visit http://www.quizbuilder.example/ manually to check for the latest version.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub 'Check for Updates

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' The shown question is stored first when it has any content, with the same checks as
        ' Next. Then the previous question is shown, or the first one after btnFirst_Click.
        Dim liveUpdate As Boolean = bIsChanged
        ' The jump flag is read and cleared before any early exit, so it cannot carry over into a
        ' later Back click.
        Dim bToFirst As Boolean = bQuestionJumpButton
        bQuestionJumpButton = False
        If iCurrentQuestion < 1 Then Exit Sub

        ' A completely blank question with no ticked answer is not stored, so moving back from a
        ' new, untouched question does not save an empty entry.
        If Trim(txtQuestion.Text & answer1.Text & answer2.Text & answer3.Text & answer4.Text & answer5.Text & answer6.Text & txtDescription.Text & txtImage.Text) <> "" Or correct1.Checked Or correct2.Checked Or correct3.Checked Or correct4.Checked Or correct5.Checked Or correct6.Checked Then
            Dim iGood As Integer = CheckQuestion()
            If iGood = 0 Then Exit Sub
            ' With question 3 shown, iCurrentQuestion is 2, so the fields are stored in slot 3 of
            ' every question array.
            Dim n As Integer = iCurrentQuestion + 1
            aQuestions(n) = Trim(txtQuestion.Text)
            aDescriptions(n) = Trim(txtDescription.Text)
            aAnswer1(n) = Trim(answer1.Text)
            aAnswer2(n) = Trim(answer2.Text)
            aAnswer3(n) = Trim(answer3.Text)
            aAnswer4(n) = Trim(answer4.Text)
            aAnswer5(n) = Trim(answer5.Text)
            aAnswer6(n) = Trim(answer6.Text)
            aImages(n) = Trim(txtImage.Text)
            aImages2(n) = Trim(txtImage2.Text)
            aImages3(n) = Trim(txtImage3.Text)
            aCorrectAnswers(n) = iGood
        End If

        ' The scan sets iTotalQuestions to the highest slot from 0 to 3000 whose question is not
        ' blank. If every slot is blank, it keeps its old value, so the arrays must have at least
        ' 3001 elements.
        For i As Integer = 0 To 3000
            If Trim(aQuestions(i)) <> "" Then iTotalQuestions = i
        Next

        ' LoadQuestion takes the shown number in iCurrentQuestion, which then goes back to being
        ' one below it, as Next keeps it.
        If bToFirst Then iCurrentQuestion = 1
        ' Continuing the example, LoadQuestion(2) shows question 2 and iCurrentQuestion drops to
        ' 1, which keeps Back enabled. After a jump to the first question, LoadQuestion(1) leaves
        ' it at 0 and disables Back.
        LoadQuestion(iCurrentQuestion)
        iCurrentQuestion -= 1
        btnBack.Enabled = (iCurrentQuestion > 0)
        btnDelete.Enabled = Not (iCurrentQuestion = iTotalQuestions Or iTotalQuestions < 0)
        ' If there were no unsaved changes before the move, the package is marked unchanged again.
        ' This covers the case where loading the fields set bIsChanged.
        If Not liveUpdate Then
            bIsChanged = False
            ToggleSaveStatus(bIsChanged)
        End If
        UpdateMenus()
    End Sub 'Store current question and Go To Previous Question in Quiz

    ' The checks Next makes before storing a question: returns the correct answer (1 to 6), or 0
    ' after telling the user what is missing.
    Private Function CheckQuestion() As Integer
        ' The arrays put the six controls in slot order, so the ticked index i maps to answer
        ' number i + 1 and back again.
        Dim aCorrect() As RadioButton = {correct1, correct2, correct3, correct4, correct5, correct6}
        Dim aAnswer() As TextBox = {answer1, answer2, answer3, answer4, answer5, answer6}
        Dim iGood As Integer = 0
        For i As Integer = 0 To 5
            If aCorrect(i).Checked Then iGood = i + 1
        Next
        ' The checks run in a fixed order and only the first failure is reported. Unlike
        ' btnLast_Click, the messages are shown even while bIsSaving is set.
        If Trim(txtQuestion.Text) = "" Then
            MsgBox("You must enter a question first!", MsgBoxStyle.Exclamation, "Required field missing")
        ElseIf Trim(answer1.Text) = "" Or Trim(answer2.Text) = "" Then
            MsgBox("You must enter at least 2 answers first!", MsgBoxStyle.Exclamation, "Required field missing")
        ElseIf iGood = 0 Then
            MsgBox("You must select the correct answer first!", MsgBoxStyle.Exclamation, "Required option missing")
        ElseIf (txtImage2.Text <> "" And txtImage.Text = "") Or (txtImage3.Text <> "" And (txtImage.Text = "" Or txtImage2.Text = "")) Then
            MsgBox("Images must be in sequential order! i.e. If you select image 2 you must also select image 1, and if you select 3 you must also select 1 and 2!", MsgBoxStyle.Exclamation, "Invalid option")
        ElseIf Trim(aAnswer(iGood - 1).Text) = "" Then
            MsgBox("You must select a valid correct answer first!", MsgBoxStyle.Exclamation, "Invalid option")
        Else
            Return iGood
        End If
        Return 0
    End Function

    ' Add Image
    Public Sub AddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' When no folder has been remembered yet, the dialog starts in the user's Pictures
            ' folder.
            If open1.InitialDirectory = "" Then open1.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)
        Catch ex As Exception
        End Try
        open1.Filter = "Images (*.gif;*.jpg;*.jpeg;*.png;*.ico;*.bmp;*.dib)|*.gif;*.jpg;*.jpeg;*.png;*.ico;*.bmp;*.dib|All Files (*.*)|*.*"
        ' The designer's default name is cleared, so the dialog does not suggest "OpenFileDialog1"
        ' as the file to open.
        If open1.FileName = "OpenFileDialog1" Then open1.FileName = ""
        If open1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' As with images 2 and 3, a file that fails to load leaves txtImage unchanged.
            Try
                Call LoadImageClone(open1.FileName, frmImage.picImage)
                Try
                    open1.InitialDirectory = Path.GetDirectoryName(open1.FileName)
                    ' Only after the picture loads is its folder remembered for the next time the
                    ' dialog is opened.
                    Call SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathImages", open1.InitialDirectory)
                Catch ex As Exception
                End Try
                txtImage.Text = open1.FileName
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Docks the image windows beside the main window again; they call this after zooming out.
    ''' </summary>
    Public Sub frmMain_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' LocationChanged can fire before the window handle exists, so the image windows are not
        ' repositioned until the form has been created.
        If Not Me.IsHandleCreated Then Exit Sub
        Try
            frmImage.frmImage_Move(sender, e)
            frmImage2.frmImage2_Move(sender, e)
            frmImage3.frmImage3_Move(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuSaveNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveNow.Click
        SaveQuiz(True)
    End Sub 'Save to the open file without asking

    Private Sub mnuToggleImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToggleImages.Click
        ' The menu caption holds the current state: "Hide Images" means the windows are visible
        ' now. The stored setting is "True" when they were just hidden.
        Dim bHide As Boolean = (mnuToggleImages.Text = "Hide Images")
        frmImage.Visible = Not bHide
        frmImage2.Visible = Not bHide
        frmImage3.Visible = Not bHide
        mnuToggleImages.Text = IIf(bHide, "Show Images", "Hide Images")
        SaveSetting("Jane Sample\FenreRel", "Settings", "HideImages", bHide.ToString)
    End Sub 'Show/Hide Images

    ''' <summary>
    ''' Writes the saved quiz and the player into one self-contained executable quiz, which unpacks
    ''' into a temporary ckz_ folder and runs the player on the quiz with -/sceq/-. In /csceq mode
    ''' nothing is asked: the .exe goes beside the package, with its name.
    ''' </summary>
    Private Sub mnuBuildEXE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuildEXE.Click
        ' The executable is built from the saved package file, so unsaved edits or an untitled
        ' quiz are saved first. If that save fails or is cancelled, nothing is built.
        If bIsChanged = True Or sLastOpenedFile = "" Then
            If SaveQuiz(sLastOpenedFile <> "") = False Then Exit Sub
        End If
        If CheckChilkat() = False Then
            MsgBox("Unable to load ""ChilkatDotNet.dll""!" & vbCrLf & vbCrLf & "This is required to create Self-Contained Executable Quiz files." & vbCrLf & vbCrLf & "Please reinstall FenreRel to resolve this issue.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The default executable name takes the package path and changes its extension. For
        ' example, "C:\Quizzes\Quiz.pkg" becomes "C:\Quizzes\Quiz.exe".
        Dim sExeFile As String = Path.ChangeExtension(sLastOpenedFile, ".exe")
        ' In /csceq mode the save dialog and its remembered folder are skipped, so that default
        ' path is used as it is.
        If bCSCEQ = False Then
            save3.Filter = "Self-Contained Executable Quiz (*.exe)|*.exe|All Files (*.*)|*.*"
            save3.FileName = Path.GetFileName(sExeFile)
            If save3.InitialDirectory = "" Then save3.InitialDirectory = Path.GetDirectoryName(sLastOpenedFile)
            If save3.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            sExeFile = save3.FileName
            Try
                save3.InitialDirectory = Path.GetDirectoryName(sExeFile)
                SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathBuild", save3.InitialDirectory)
            Catch ex As Exception
            End Try
        End If

        ShowStatus("Building Self-Contained Executable Quiz")
        ' The player files are taken from the folder this program runs from.
        Dim sPlayerPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim zipChilkat As New Chilkat.Zip
        Dim bBuilt As Boolean = False
        Try
            zipChilkat.UnlockComponent(sChilkatUnlock)
            zipChilkat.NewZip(sExeFile)
            zipChilkat.AutoRun = "FenreRel1.exe"
            ' The switch follows the name without a space: the player strips it from its command
            ' line and opens what is left, which must then be the file name exactly.
            zipChilkat.AutoRunParams = """" & Path.GetFileName(sLastOpenedFile) & """-/sceq/-"
            ' The player, its settings file and the libraries it loads, then the quiz.
            bBuilt = True
            ' AndAlso stops appending at the first file that fails, so bBuilt ends up False
            ' without WriteExe being attempted.
            For Each sPlayerFile As String In {"FenreRel1.exe", "FenreRel1.exe.config", "ICSharpCode.SharpZipLib.dll", "System.Resources.Extensions.dll", "System.Memory.dll", "System.Buffers.dll", "System.Numerics.Vectors.dll", "System.Runtime.CompilerServices.Unsafe.dll"}
                bBuilt = bBuilt AndAlso zipChilkat.AppendOneFileOrDir(Path.Combine(sPlayerPath, sPlayerFile), False)
            Next
            bBuilt = bBuilt AndAlso zipChilkat.AppendOneFileOrDir(sLastOpenedFile, False) AndAlso zipChilkat.WriteExe(sExeFile)
        Catch ex As Exception
            ' An exception's message is copied into LastErrorText, so the failure dialog below
            ' shows it in the same place as the library's own error text.
            zipChilkat.LastErrorText = ex.Message
        End Try
        ' The status line is cleared before any message box appears.
        ShowStatus("", False)
        If bBuilt Then
            ' In /csceq mode the success message is not shown, but a failure is still reported.
            If bCSCEQ = False Then MsgBox("""" & sExeFile & """" & vbCrLf & vbCrLf & "The Self-Contained Executable Quiz has been built!", MsgBoxStyle.Information, "Executable Quiz Built")
        Else
            MsgBox("""" & sExeFile & """" & vbCrLf & vbCrLf & "Unable to build the Self-Contained Executable Quiz!" & vbCrLf & vbCrLf & "Details: " & zipChilkat.LastErrorText, MsgBoxStyle.Exclamation, "Error Building Executable Quiz")
        End If
        ' The zip object is disposed whether the build succeeded or failed.
        zipChilkat.Dispose()
    End Sub 'Build EXE

End Class
