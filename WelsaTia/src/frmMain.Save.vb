' Saves the open quiz as a package file and clears an attached image from the editor form.
' SaveQuiz first clicks Next so the question being edited is stored, then checks the form fields,
' then applies the per-session save limit for unregistered users and the password warning for
' registered ones. After that it picks a target file, either silently from sLastOpenedFile or
' through the save dialog, and writes it with GenerateTest. It then reloads the question the user
' was on and updates the save status. iRegSaveCount and bSaveNow are the state this file keeps
' between calls.
Imports System.IO
Imports Chilkat
Imports ICSharpCode

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts successful saves in this session. It rises only after GenerateTest succeeds and the
    ''' file exists, so failed or cancelled saves don't use up the unregistered limit of 3.
    ''' </summary>
    Dim iRegSaveCount As Integer
    ''' <summary>
    ''' Once set, nothing in this file clears it, so every later SaveQuiz call skips the dialog
    ''' whenever sLastOpenedFile is set.
    ''' </summary>
    Dim bSaveNow As Boolean

    Public Function SaveQuiz(Optional ByVal bSaveAsNow As Boolean = False) As Boolean

        ' A False argument leaves an earlier True in place rather than resetting the flag.
        If bSaveAsNow = True Then bSaveNow = True

        ' The save is refused outright if this check fails, before any form state is touched.
        If CheckICSharpCode(False) = False Then Return (False)

        bIsSaving = True
        ' It is cleared here, so any text it holds at the validation messages below was set while
        ' the Next click ran.
        sLastError = ""
        ' Captured before the Next click, which may move iCurrentQuestion. For example, if
        ' iCurrentQuestion is 2, oldQuestion is 3; after saving, LoadQuestion(3) runs and the
        ' index is set back to 2.
        Dim oldQuestion = iCurrentQuestion + 1

        ' Save the current question
        btnNext.PerformClick()

        ' bIsSaving is only raised for the duration of the Next click, so the Next handler can
        ' tell it is running as part of a save.
        bIsSaving = False

        If Trim(txtTitle.Text) = "" Then
            MsgBox("Please specify a quiz title before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
            Return (False)
        End If

        ' Validation runs when the question box has text or no question is stored in slot 1.
        If Trim(txtQuestion.Text) <> "" Or aQuestions(1) = "" Then
            ' The current slot must be at or past the last stored question. Otherwise the save
            ' stops with the message in the Else branch.
            If iCurrentQuestion + 1 >= iTotalQuestions Then


                If Trim(txtQuestion.Text) = "" Then

                    MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                    Return (False)
                End If

                If Trim(answer1.Text) = "" Or Trim(answer2.Text) = "" Then

                    MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                    Return (False)
                End If

                ' Each checked box overwrites the previous value, so the highest checked answer
                ' wins, and 0 means none is checked.
                Dim iSelected As Integer = 0
                If correct1.Checked = True Then iSelected = 1
                If correct2.Checked = True Then iSelected = 2
                If correct3.Checked = True Then iSelected = 3
                If correct4.Checked = True Then iSelected = 4
                If correct5.Checked = True Then iSelected = 5
                If correct6.Checked = True Then iSelected = 6

                If iSelected = 0 Then

                    MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                    Return (False)
                End If


                ' Images must be filled in order: image 2 needs image 1, and image 3 needs images
                ' 1 and 2. ClearImage_Click keeps this rule by clearing all three together.
                If (txtImage2.Text <> "" And txtImage.Text = "") Or (txtImage3.Text <> "" And (txtImage.Text = "" Or txtImage2.Text = "")) Then

                    MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                    Return (False)
                End If

                If (Trim(answer1.Text) <> "" Or Trim(answer2.Text) <> "" Or _
                Trim(answer3.Text) <> "" Or Trim(answer4.Text) <> "" Or _
                Trim(answer5.Text) <> "" Or Trim(answer6.Text) <> "") And Trim(txtQuestion.Text) <> "" Then

                    If iSelected = 0 Then

                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                    ' The answer marked correct must have text. For example, with correct3 checked
                    ' and answer3 blank, the save stops here.
                    If iSelected = 1 And Trim(answer1.Text) = "" Then
                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                    If iSelected = 2 And Trim(answer2.Text) = "" Then
                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                    If iSelected = 3 And Trim(answer3.Text) = "" Then
                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                    If iSelected = 4 And Trim(answer4.Text) = "" Then
                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                    If iSelected = 5 And Trim(answer5.Text) = "" Then
                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                    If iSelected = 6 And Trim(answer6.Text) = "" Then
                        MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                        Return (False)
                    End If

                End If

            Else
                MsgBox(IIf(sLastError <> "", sLastError & vbCrLf & vbCrLf, "") & "Please complete your unfinished question before saving!", MsgBoxStyle.Exclamation, "Cannot Save")
                Return (False)
            End If

        End If


        ' iRegSaveCount reaches 3 only after three successful saves. A fourth attempt goes to the
        ' registration prompt and returns False.
        If bRegistered = False Then
            If iRegSaveCount >= 3 Then
                PleaseRegister(vbTab & "- Saving more than 3 quiz packages per session", True, "")
                Return (False)
            End If
        End If

        If bRegistered = False Then
            ' The remaining count already counts this save. With iRegSaveCount at 0, the text
            ' shows 3 - 1 = 2 remaining.
            MsgBox("Please Note:" & vbCrLf & _
                   "You are limited to saving 3 quiz packages per session." & vbCrLf & _
                   "You have " & CStr(3 - (iRegSaveCount + 1)) & " save(s) remaining in this session." & vbCrLf & _
                   "Please register to remove this limitation.", MsgBoxStyle.Information)
        End If

        If bRegistered Then
            ' A use password with no edit password asks for confirmation. No is the default
            ' button, and answering No moves focus to whichever edit-password control needs
            ' attention and cancels the save.
            If chkPWUse.Checked = True And Len(txtPWUse.Text) > 0 And (chkPW.Checked = False Or txtPW.Text = "") Then
                If MsgBox("This Quiz Package has ""Password Protect From Use"" set but no password set for Edits." & vbCrLf & vbCrLf & _
                  "It is recommended that you password protect this Quiz Package from Editing to prevent" & vbCrLf & _
                  "the possibility of unauthorized quiz users using FenreRel Builder to view your" & vbCrLf & _
                  "Quiz Usage password and gaining access to your quiz." & vbCrLf & vbCrLf & _
                  "Do you want to continue saving without setting an edit password?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                    If chkPW.Checked = True Then txtPW.Focus()
                    If chkPW.Checked = False Then chkPW.Focus()
                    Return (False)
                End If
            End If
        End If


        Try
            ' The dialog starts in the My Quizzes folder under the user's documents if that folder
            ' exists, and otherwise in the documents folder itself. Any exception is ignored,
            ' which leaves the dialog's own default.
            If save1.InitialDirectory = "" Then
                Dim sDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\"
                If Mid(sDir, Len(sDir), 1) <> "\" Then sDir &= "\"
                If Directory.Exists(sDir & "My Quizzes") Then
                    save1.InitialDirectory = sDir & "My Quizzes"
                Else
                    save1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                End If
            End If
        Catch ex As Exception

        End Try

        save1.Filter = "FenreRel Quiz Packages (*.ezqt)|*.ezqt|All Files (*.*)|*.*"
        ' This is the designer's default name for the control, so it is blanked rather than
        ' offered as a file name.
        If save1.FileName = "SaveFileDialog1" Then save1.FileName = ""
        save1.OverwritePrompt = True

        Dim boxOK As DialogResult
        ' Quick save reuses the last opened file without showing the dialog. If assigning the name
        ' throws, it falls back to the dialog.
        If bSaveNow = True And sLastOpenedFile <> "" Then
            Try
                save1.FileName = sLastOpenedFile
                boxOK = DialogResult.OK
            Catch ex As Exception
                boxOK = save1.ShowDialog()
            End Try
        Else
            Try
                ' Prefills the dialog with the last file name. A failed assignment still shows the
                ' dialog, just without that name.
                save1.FileName = sLastOpenedFile
            Catch ex As Exception

            End Try
            boxOK = save1.ShowDialog()
        End If

        ' Cancelling the dialog skips this block, and the function reaches its end returning the
        ' default False.
        If boxOK = Windows.Forms.DialogResult.OK Then

            Dim bNoWarning As Boolean = False

            Try

                Dim bReturn As Boolean = False
                ' bNoWarning stays False and is passed in for GenerateTest to use.
                bReturn = GenerateTest(save1.FileName, bNoWarning)

                iCurrentQuestion = CInt(oldQuestion)

                bIsSaving = True
                LoadQuestion(iCurrentQuestion)
                bIsSaving = False
                ' LoadQuestion gets the one-based value and the stored index goes back to
                ' zero-based, matching how oldQuestion was derived.
                iCurrentQuestion -= 1

                ' A True return alone is not enough: the target file must also exist on disk.
                If bReturn = True And File.Exists(save1.FileName) Then

                    ShowStatus("", False, True, True)

                    MsgBox("""" & save1.FileName & """" & vbCrLf & vbCrLf & _
                           "The FenreRel Quiz Package file has been saved!", MsgBoxStyle.Information, "Quiz Package Saved")

                    Try
                        ' Names containing .tmp in any letter case don't update the remembered
                        ' project folder.
                        If InStr(LCase(save1.FileName), ".tmp") = 0 Then

                            open2.InitialDirectory = Path.GetDirectoryName(save1.FileName)
                            ' SaveSetting stores the folder in the per-user Visual Basic settings
                            ' area of the registry so it persists between sessions.
                            SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathProjects", open2.InitialDirectory)

                        End If
                    Catch ex As Exception

                    End Try

                    iRegSaveCount = iRegSaveCount + 1
                    ' The form is marked unchanged only after a confirmed save.
                    bIsChanged = False
                    ToggleSaveStatus(bIsChanged)

                    Return (True)

                Else

                    ShowStatus("", False, True, True)
                    MsgBox("""" & save1.FileName & """" & vbCrLf & vbCrLf & _
                           "An error occurred saving the FenreRel Quiz Package file!", MsgBoxStyle.Exclamation, "Error Saving Quiz Package")
                    Return (False)
                End If


            Catch ex As Exception

                ShowStatus("", False, True, True)
                MsgBox("""" & save1.FileName & """" & vbCrLf & vbCrLf & _
                       "An error occurred saving the FenreRel Quiz Package file!" & vbCrLf & vbCrLf & _
                       "Details:" & ex.Message, MsgBoxStyle.Exclamation, "Error Saving Quiz Package")

                Return (False)

            End Try

        End If


    End Function

    ' Save
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' The Boolean result is ignored, because SaveQuiz already shows its own messages.
        SaveQuiz(False)

    End Sub

    ' Clear Image
    Public Sub ClearImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sMultiple As String = ""
        ' Images 2 and 3 depend on image 1, so there is nothing to clear unless image 1 is set.
        If txtImage.Text = "" Then Exit Sub
        ' Clearing image 1 always clears images 2 and 3 as well, and the warning names this only
        ' when one of them is set.
        If txtImage2.Text <> "" Or txtImage3.Text <> "" Then sMultiple = "This will also clear Image 2 and Image 3." & vbCrLf

        If MsgBox(sMultiple & "Are you sure you want to clear this image?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Are you sure?") = MsgBoxResult.No Then Exit Sub

        txtImage.Text = ""
        My.Forms.frmImage.picImage.Image = My.Resources.noimage
        txtImage2.Text = ""
        My.Forms.frmImage2.picImage.Image = My.Resources.noimage
        txtImage3.Text = ""
        My.Forms.frmImage3.picImage.Image = My.Resources.noimage

        Try
            ' Each image form still showing the cross cursor gets its click handler called once.
            ' Any exception from these calls is swallowed after the three images are already
            ' cleared.
            If My.Forms.frmImage.picImageCursor = "Cursors.Cross" Then My.Forms.frmImage.picImage_Click("", System.EventArgs.Empty)

            If My.Forms.frmImage2.picImageCursor = "Cursors.Cross" Then My.Forms.frmImage2.picImage_Click("", System.EventArgs.Empty)

            If My.Forms.frmImage3.picImageCursor = "Cursors.Cross" Then My.Forms.frmImage3.picImage_Click("", System.EventArgs.Empty)
        Catch ex As Exception

        End Try

    End Sub

End Class
