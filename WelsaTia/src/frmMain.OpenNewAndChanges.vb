' Holds the main form's handlers for opening and creating quiz packages, adding and clearing the
' second and third images, and tracking unsaved edits. Open and New share one flow: confirm or
' save pending changes through SaveQuiz, enforce a per-session count of three for unregistered
' users, then either call LoadQuestions with the chosen file or call ResetAll. Almost every field
' editor's change handler sets the shared bIsChanged flag and passes it to ToggleSaveStatus, and
' that flag drives the save prompts in Open and New. The answer 4–6 and password handlers also
' call PleaseRegister for unregistered users, except while bLoadingQuestions is True. Image 3
' depends on image 2, and image 2 depends on image 1, so they are added in that order and clearing
' image 2 also clears image 3.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' When True, the registration prompts in the change handlers are skipped. This file only reads
    ''' it; it is assigned elsewhere.
    ''' </summary>
    Dim bLoadingQuestions As Boolean
    ''' <summary>
    ''' Number of New Quiz Package actions this session, counted even when the user does not end up
    ''' changing anything.
    ''' </summary>
    Dim iRegNewCount As Integer
#End Region
#Region "Open Quiz Package"
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If CheckICSharpCode(False) = False Then Exit Sub
        ' Counts 0, 1 and 2 pass, so an unregistered user gets three opens; the fourth attempt
        ' goes to PleaseRegister and stops.
        If bRegistered = False AndAlso iRegOpenCount >= 3 Then PleaseRegister(vbTab & "- Opening more than 3 quiz packages per session", True, "") : Exit Sub
        If bIsChanged = True Then
            Dim btnResult As Microsoft.VisualBasic.MsgBoxResult = Microsoft.VisualBasic.MsgBoxResult.Cancel
            Try
                ' IIf evaluates both branches, so IO.Path.GetFileName always runs and can throw on
                ' a malformed path; the catch repeats the prompt without the file name. OkCancel
                ' (1) plus AbortRetryIgnore (2) adds up to YesNoCancel (3), and DefaultButton3
                ' makes Cancel the default. Remaining opens are computed before this one is
                ' counted: with iRegOpenCount = 0 the text says 2.
                btnResult = MsgBox(IIf(bRegistered = True, "", "Please Note:" & vbCrLf & "You are limited to opening 3 quiz packages per session." & vbCrLf & "You have " & 3 - (iRegOpenCount + 1) & " open(s) remaining in this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf) & "The " & IIf(sLastOpenedFile = "", "Untitled", """" & IO.Path.GetFileName(sLastOpenedFile) & """") & " Quiz Package file has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton3)
            Catch ex As Exception
                btnResult = MsgBox(IIf(bRegistered = True, "", "Please Note:" & vbCrLf & "You are limited to opening 3 quiz packages per session." & vbCrLf & "You have " & 3 - (iRegOpenCount + 1) & " open(s) remaining in this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf) & "The Quiz Package file has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton3)
            End Try

            If btnResult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                ' The argument tells SaveQuiz whether a file path is already known. If the save
                ' does not succeed, the open is abandoned so no edits are lost; choosing No skips
                ' saving and continues.
                If SaveQuiz(sLastOpenedFile <> "") = False Then Exit Sub
            ElseIf btnResult = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Exit Sub
            End If
        Else
            If bRegistered = False Then
                ' This notice is information only, with no way to cancel; the limit itself is
                ' enforced above.
                MsgBox("Please Note:" & vbCrLf & "You are limited to opening 3 quiz packages per session." & vbCrLf & "You have " & 3 - (iRegOpenCount + 1) & " open(s) remaining in this session." & vbCrLf & "Please register to remove this limitation.", MsgBoxStyle.Information)
            End If
        End If
        Try
            ' A starting folder is picked only on the first use; after that the dialog keeps
            ' whatever folder it already had.
            If open2.InitialDirectory = "" Then
                ' A backslash is added so that "My Quizzes" can be appended directly as a
                ' subfolder name.
                Dim path = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\"
                Dim sLastChar As String = Mid(path, Len(path), 1)
                If sLastChar <> "\" Then
                    path = path & "\"
                End If
                If IO.Directory.Exists(path & "My Quizzes") Then
                    open2.InitialDirectory = path & "My Quizzes"
                Else
                    ' Falls back to the Documents folder itself when there is no "My Quizzes"
                    ' subfolder.
                    open2.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
                End If
            End If
        Catch ex As Exception

        End Try
        ' The first two filter entries match the same extension. Only the chosen index tells them
        ' apart, and index 2 means "assign a new Quiz ID".
        open2.Filter = "FenreRel Quiz Packages (*.ezqt)|*.ezqt|EZQT - Open with new Quiz ID (*.ezqt)|*.ezqt|All Files (*.*)|*.*"
        open2.FilterIndex = 1
        ' Clears the control's default name so the dialog does not suggest it as a file name.
        If open2.FileName = "OpenFileDialog2" Then open2.FileName = ""
        If open2.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim bGenerateNewID As Boolean = False
            ' FilterIndex is 1-based, so 2 is the second entry, the new-ID option.
            If open2.FilterIndex = 2 Then
                ' This is also a Yes/No/Cancel box, with No as the default, so a new ID is never
                ' made by accident.
                Dim btnResult As Microsoft.VisualBasic.MsgBoxResult = MsgBox("""" & open2.FileName & """" & vbCrLf & vbCrLf & "You are about to open and generate a new Quiz ID for this quiz package." & vbCrLf & vbCrLf & "The Quiz ID is a unique identifier for each quiz and is used to track uploads to uploadhub.example" & vbCrLf & "It is also used to keep track how many times a user has completed a quiz and if they're at the Completion Attempt limit." & vbCrLf & vbCrLf & "You should only generate a new Quiz ID if you wish to re-save this quiz as if it were a completely new quiz." & vbCrLf & "It is also recommended that you save your changes to a new file because this cannot be undone!" & vbCrLf & vbCrLf & "Are you sure you want to generate a new Quiz ID for this quiz package?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton2)
                If btnResult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                    bGenerateNewID = True
                ElseIf btnResult = Microsoft.VisualBasic.MsgBoxResult.No Then
                    ' Choosing No still needs an OK to load with the existing ID; Cancel abandons
                    ' the open.
                    If MsgBox("You have chosen to not generate a new Quiz ID." & vbCrLf & vbCrLf & "This quiz package will be loaded with the existing Quiz ID.", MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                ElseIf btnResult = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
            Try
                ' Quotes are stripped from the chosen path before it is stored and passed to
                ' LoadQuestions.
                sQuestionFileName = Replace(open2.FileName, """", "")
                LoadQuestions(sQuestionFileName, bGenerateNewID)
                ' The success path and the failure path below make the same ShowStatus call, so
                ' the status display is refreshed either way.
                ShowStatus("", False, True, True)
                Try
                    ' Paths containing ".tmp" anywhere, in any letter case, do not become the save
                    ' dialog's folder or the remembered project path.
                    If InStr(LCase(open2.FileName), ".tmp") = 0 Then
                        save1.InitialDirectory = IO.Path.GetDirectoryName(open2.FileName)
                        Call SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathProjects", save1.InitialDirectory)
                    End If
                Catch ex As Exception

                End Try
                ' Only reached if LoadQuestions did not throw, so failed opens do not use up the
                ' allowance.
                iRegOpenCount = iRegOpenCount + 1
            Catch ex As Exception
                ShowStatus("", False, True, True)
            End Try
        End If
    End Sub
#End Region
#Region "New Quiz Package"
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' Same three-per-session limit as Open, counted by iRegNewCount.
        If bRegistered = False AndAlso iRegNewCount >= 3 Then PleaseRegister(vbTab & "- Creating more than 3 new quiz packages", True, "") : Exit Sub
        If bIsChanged = True Then
            Dim btnResult As Microsoft.VisualBasic.MsgBoxResult = Microsoft.VisualBasic.MsgBoxResult.Cancel
            Try
                ' Same Yes/No/Cancel prompt as in Open, with a fallback if GetFileName throws, and
                ' with the wording changed for new packages.
                btnResult = MsgBox(IIf(bRegistered = True, "", "Please Note:" & vbCrLf & "You are limited to 3 new quiz packages per session." & vbCrLf & "You have " & 3 - (iRegNewCount + 1) & " new package(s) remaining this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf) & "The " & IIf(sLastOpenedFile = "", "Untitled", """" & IO.Path.GetFileName(sLastOpenedFile) & """") & " Quiz Package file has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton3)
            Catch ex As Exception
                btnResult = MsgBox(IIf(bRegistered = True, "", "Please Note:" & vbCrLf & "You are limited to 3 new quiz packages per session." & vbCrLf & "You have " & 3 - (iRegNewCount + 1) & " new package(s) remaining this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf) & "The Quiz Package file has changed." & vbCrLf & vbCrLf & "Do you want to save the changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton3)
            End Try

            If btnResult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                ' A failed or cancelled save aborts creating the new package; No discards the
                ' edits and continues.
                If SaveQuiz(sLastOpenedFile <> "") = False Then Exit Sub
            ElseIf btnResult = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Exit Sub
            End If
        Else
            If bRegistered = False Then
                ' Unlike Open, an unregistered user with no pending changes must confirm here; the
                ' default button is No.
                If MsgBox("Please Note:" & vbCrLf & "You are limited to 3 new quiz packages per session." & vbCrLf & "You have " & 3 - (iRegNewCount + 1) & " new package(s) remaining this session." & vbCrLf & "Please register to remove this limitation." & vbCrLf & vbCrLf & "Are you sure you want to create a new quiz?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Are you sure?") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If
        ' Counted before the reset, so every confirmed New action uses up one of the three.
        iRegNewCount = iRegNewCount + 1
        ResetAll()
        ' Any change handlers raised while ResetAll runs would set bIsChanged to True, so it is
        ' cleared afterwards to leave the new package unmodified.
        bIsChanged = False
        Call ToggleSaveStatus(bIsChanged)
    End Sub
#End Region
#Region "Clear Image2"
    Public Sub ClearImage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sAdd As String = ""
        ' Nothing to clear when image 2 is empty, so no prompt is shown.
        If txtImage2.Text = "" Then Exit Sub
        ' Image 3 cannot exist without image 2, so clearing image 2 always clears image 3 as well;
        ' the prompt only mentions this when image 3 is set.
        If txtImage3.Text <> "" Then sAdd = "This will also clear Image 3." & vbCrLf
        If MsgBox(sAdd & "Are you sure you want to clear this image?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Are you sure?") = MsgBoxResult.No Then
            Exit Sub
        End If
        txtImage2.Text = ""
        ' Each cleared image form shows the noimage resource instead of the old picture.
        frmImage2.picImage.Image = My.Resources.noimage
        txtImage3.Text = ""
        frmImage3.picImage.Image = My.Resources.noimage
        Try
            ' If either image form is in its cross-cursor state, its picImage_Click handler is
            ' called with an empty sender. Errors from that call are ignored so the clear itself
            ' still completes.
            If frmImage2.picImageCursor = "Cursors.Cross" Then
                Call frmImage2.picImage_Click("", System.EventArgs.Empty)
            End If
            If frmImage3.picImageCursor = "Cursors.Cross" Then
                Call frmImage3.picImage_Click("", System.EventArgs.Empty)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Clear Image3"
    Public Sub ClearImage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clearing image 3 does not affect images 1 or 2.
        If txtImage3.Text = "" Then Exit Sub
        If MsgBox("Are you sure you want to clear this image?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Are you sure?") = MsgBoxResult.Yes Then
            txtImage3.Text = ""
            frmImage3.picImage.Image = My.Resources.noimage
            Try
                ' Same cross-cursor handling as in ClearImage2_Click, for image 3's form only.
                If frmImage3.picImageCursor = "Cursors.Cross" Then
                    Call frmImage3.picImage_Click("", System.EventArgs.Empty)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "Add Image2"
    Public Sub AddImage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Images must be filled in order; image 2 needs image 1's path to be set first.
        If txtImage.Text = "" Then MsgBox("You cannot add image 2 without first adding image 1!", MsgBoxStyle.Exclamation, "Invalid Option") : Exit Sub
        Try
            ' Pictures is the starting folder only the first time; later uses start in the last
            ' folder an image came from.
            If open1.InitialDirectory = "" Then
                open1.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)
            End If
        Catch ex As Exception

        End Try
        open1.Filter = "Images (*.gif;*.jpg;*.jpeg;*.png;*.ico;*.bmp;*.dib)|*.gif;*.jpg;*.jpeg;*.png;*.ico;*.bmp;*.dib|All Files (*.*)|*.*"
        If open1.FileName = "OpenFileDialog1" Then open1.FileName = ""
        If open1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' If LoadImageClone throws, the outer catch skips setting txtImage2, so the text
                ' box only holds paths that loaded successfully.
                Call LoadImageClone(open1.FileName, frmImage2.picImage)
                Try
                    Dim strPath As String
                    open1.InitialDirectory = IO.Path.GetDirectoryName(open1.FileName)
                    strPath = open1.InitialDirectory
                    ' Failing to remember the folder does not stop the image from being accepted.
                    Call SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathImages", strPath)
                Catch ex As Exception

                End Try
                txtImage2.Text = open1.FileName
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "Add Image3"
    Public Sub AddImage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Or evaluates both tests; if either image 1 or image 2 is empty, image 3 is refused.
        If txtImage.Text = "" Or txtImage2.Text = "" Then MsgBox("You cannot add image 3 without first adding image 1 and/or 2!", MsgBoxStyle.Exclamation, "Invalid Option") : Exit Sub
        Try
            If open1.InitialDirectory = "" Then
                open1.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)
            End If
        Catch ex As Exception

        End Try
        open1.Filter = "Images (*.gif;*.jpg;*.jpeg;*.png;*.ico;*.bmp;*.dib)|*.gif;*.jpg;*.jpeg;*.png;*.ico;*.bmp;*.dib|All Files (*.*)|*.*"
        If open1.FileName = "OpenFileDialog1" Then open1.FileName = ""
        If open1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' Same flow as AddImage2_Click: the picture is loaded first, the folder is
                ' remembered, and txtImage3 is set only if the load did not throw.
                Call LoadImageClone(open1.FileName, frmImage3.picImage)
                Try
                    Dim strPath As String
                    open1.InitialDirectory = IO.Path.GetDirectoryName(open1.FileName)
                    strPath = open1.InitialDirectory
                    Call SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathImages", strPath)
                Catch ex As Exception

                End Try
                txtImage3.Text = open1.FileName
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
#Region "Various Changes"
    ''' <summary>
    ''' Every handler in this region marks the package as changed and updates the save controls.
    ''' This is the state Open and New check before replacing the package.
    ''' </summary>
    Private Sub txtTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub numScore_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numScore.ValueChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        ' A zero value gets the grey Control background and any other value the normal Window
        ' background, so zero stands out visually.
        If numScore.Value = 0 Then
            numScore.BackColor = SystemColors.Control
        Else
            numScore.BackColor = SystemColors.Window
        End If
    End Sub

    Private Sub numTimeout_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTimeout.ValueChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        ' Same zero-value shading as numScore.
        If numTimeout.Value = 0 Then
            numTimeout.BackColor = SystemColors.Control
        Else
            numTimeout.BackColor = SystemColors.Window
        End If
    End Sub

    Private Sub cbBack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBack.CheckedChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub txtQuestion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuestion.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub answer1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer1.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub answer2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer2.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub answer3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer3.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub answer4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer4.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        ' For unregistered users, every edit to answers 4–6 outside of loading calls
        ' PleaseRegister, including edits that clear the text.
        If bRegistered = False And bLoadingQuestions = False Then PleaseRegister(vbTab & "- Answers 4 through 6", True, "txtanswers")
    End Sub

    Private Sub answer5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer5.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        If bRegistered = False And bLoadingQuestions = False Then PleaseRegister(vbTab & "- Answers 4 through 6", True, "txtanswers")
    End Sub

    Private Sub answer6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles answer6.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        If bRegistered = False And bLoadingQuestions = False Then PleaseRegister(vbTab & "- Answers 4 through 6", True, "txtanswers")
    End Sub

    Private Sub correct1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles correct1.CheckedChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub correct2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles correct2.CheckedChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub correct3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles correct3.CheckedChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub correct4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles correct4.CheckedChanged
        ' The prompt fires only when the box becomes checked, not when it is unchecked, and it
        ' fires before the change is marked.
        If bRegistered = False And correct4.Checked = True AndAlso bLoadingQuestions = False Then PleaseRegister(vbTab & "- Answers 4 through 6", True, "txtanswers")
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub correct5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles correct5.CheckedChanged
        If bRegistered = False And correct5.Checked = True AndAlso bLoadingQuestions = False Then PleaseRegister(vbTab & "- Answers 4 through 6", True, "txtanswers")
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub correct6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles correct6.CheckedChanged
        If bRegistered = False And correct6.Checked = True AndAlso bLoadingQuestions = False Then PleaseRegister(vbTab & "- Answers 4 through 6", True, "txtanswers")
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
    End Sub

    ''' <summary>
    ''' Whenever txtImage changes, txtImageFile is given the same text, in every branch and even
    ''' after an error.
    ''' </summary>
    Private Sub txtImage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImage.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)

        Try
            If Len(txtImage.Text) > 0 Then
                txtImageFile.Text = txtImage.Text
            Else
                txtImageFile.Text = txtImage.Text
            End If
        Catch ex As Exception
            txtImageFile.Text = txtImage.Text
        End Try
    End Sub

    ''' <summary>
    ''' Keeps txtImageFile2 equal to txtImage2 in the same way as for image 1.
    ''' </summary>
    Private Sub txtImage2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImage2.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)

        Try
            If Len(txtImage2.Text) > 0 Then
                txtImageFile2.Text = txtImage2.Text
            Else
                txtImageFile2.Text = txtImage2.Text
            End If
        Catch ex As Exception
            txtImageFile2.Text = txtImage2.Text
        End Try
    End Sub

    ''' <summary>
    ''' Keeps txtImageFile3 equal to txtImage3 in the same way as for image 1.
    ''' </summary>
    Private Sub txtImage3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImage3.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)

        Try
            If Len(txtImage3.Text) > 0 Then
                txtImageFile3.Text = txtImage3.Text
            Else
                txtImageFile3.Text = txtImage3.Text
            End If
        Catch ex As Exception
            txtImageFile3.Text = txtImage3.Text
        End Try
    End Sub

    Private Sub txtPW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPW.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        ' Emptying the password unchecks chkPW. Its handler then clears the already empty text,
        ' which raises no further change, so the two handlers do not loop.
        If Len(txtPW.Text) = 0 Then chkPW.Checked = False
    End Sub

    Private Sub txtPWUse_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtPWUse.TextChanged
        bIsChanged = True
        Call ToggleSaveStatus(bIsChanged)
        If Len(txtPWUse.Text) = 0 Then chkPWUse.Checked = False
    End Sub

    ''' <summary>
    ''' This handler does not set bIsChanged itself; the package is only marked as changed if
    ''' clearing txtPW actually changes its text.
    ''' </summary>
    Private Sub chkPW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPW.CheckedChanged
        If chkPW.Checked = True Then
            ' The prompt is shown, but the box stays checked and the password field is still
            ' enabled afterwards.
            If bRegistered = False And bLoadingQuestions = False Then PleaseRegister(vbTab & "- Package Password Protection for Edits", True, "chkPW")
            txtPW.Enabled = True
            txtPW.Select()
        Else
            txtPW.Enabled = False
            ' Unchecking always discards the password, so re-checking starts with an empty field.
            txtPW.Text = ""
        End If
    End Sub

    Private Sub chkPWUse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkPWUse.CheckedChanged
        ' Same behaviour as chkPW_CheckedChanged, applied to the usage password field.
        If chkPWUse.Checked = True Then
            If bRegistered = False And bLoadingQuestions = False Then PleaseRegister(vbTab & "- Package Password Protection for Usage", True, "chkPWUse")
            txtPWUse.Enabled = True
            txtPWUse.Select()
        Else
            txtPWUse.Enabled = False
            txtPWUse.Text = ""
        End If
    End Sub
#End Region

End Class
