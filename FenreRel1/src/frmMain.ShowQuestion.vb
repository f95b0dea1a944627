' Shows one quiz question on the main form and handles the form's start screen and shutdown.
' LoadQuestion fills the question label and six answer boxes from parallel arrays that share one
' question index, re-checks any stored choice, hides empty answer slots, opens up to three image
' windows stacked to the right of the form, and updates the status text and progress bar. Relative
' image paths are resolved against the folder of sQuestionFileName, which HideEverything takes
' from the command line. The closing handlers ask for confirmation once bIsLoaded is set, then
' delete temporary files and folders and save the last path setting.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every parallel array must have an entry at iQuestion; the first array reads sit outside any
    ''' Try, so an index out of range raises before any control changes.
    ''' </summary>
    Public Sub LoadQuestion(ByVal iQuestion As Integer)

        lblQuestion.Text = aQuestions(iQuestion)

        txtAnswer1.Text = aAnswer1(iQuestion)
        txtAnswer2.Text = aAnswer2(iQuestion)
        txtAnswer3.Text = aAnswer3(iQuestion)
        txtAnswer4.Text = aAnswer4(iQuestion)
        txtAnswer5.Text = aAnswer5(iQuestion)
        txtAnswer6.Text = aAnswer6(iQuestion)

        ' Clears all six choices so the previous question's selection is not carried over; the
        ' stored answer is applied again further down.
        answer1.Checked = False
        answer2.Checked = False
        answer3.Checked = False
        answer4.Checked = False
        answer5.Checked = False
        answer6.Checked = False

        Try
            ' Each answer box is reset to the regular style of its current font, and its
            ' TextChanged handler is then run directly with an empty sender so it acts on the new
            ' text now; any error here is swallowed so the rest of the question still loads.
            txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Regular)
            txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Regular)
            txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Regular)
            txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Regular)
            txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Regular)
            txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Regular)

            txtAnswer1_TextChanged("", EventArgs.Empty)
            txtAnswer2_TextChanged("", EventArgs.Empty)
            txtAnswer3_TextChanged("", EventArgs.Empty)
            txtAnswer4_TextChanged("", EventArgs.Empty)
            txtAnswer5_TextChanged("", EventArgs.Empty)
            txtAnswer6_TextChanged("", EventArgs.Empty)
        Catch ex As Exception

        End Try

        ' aAnswers holds the stored choice as 1 to 6, and 0 or less means unanswered and leaves
        ' all six unchecked; for example a stored 3 checks answer3, while a value above 6 checks
        ' nothing.
        If aAnswers(iQuestion) > 0 Then
            If aAnswers(iQuestion) = 1 Then answer1.Checked = True
            If aAnswers(iQuestion) = 2 Then answer2.Checked = True
            If aAnswers(iQuestion) = 3 Then answer3.Checked = True
            If aAnswers(iQuestion) = 4 Then answer4.Checked = True
            If aAnswers(iQuestion) = 5 Then answer5.Checked = True
            If aAnswers(iQuestion) = 6 Then answer6.Checked = True
        End If

        ' An empty answer text hides both the radio button and its box, so a slot is shown only
        ' when its text is non-empty, and a gap can appear if a middle answer is blank.
        If txtAnswer1.Text = "" Then
            answer1.Visible = False
            txtAnswer1.Visible = False
        Else
            answer1.Visible = True
            txtAnswer1.Visible = True
        End If

        If txtAnswer2.Text = "" Then
            answer2.Visible = False
            txtAnswer2.Visible = False
        Else
            answer2.Visible = True
            txtAnswer2.Visible = True
        End If

        If txtAnswer3.Text = "" Then
            answer3.Visible = False
            txtAnswer3.Visible = False
        Else
            answer3.Visible = True
            txtAnswer3.Visible = True
        End If

        If txtAnswer4.Text = "" Then
            answer4.Visible = False
            txtAnswer4.Visible = False
        Else
            answer4.Visible = True
            txtAnswer4.Visible = True
        End If

        If txtAnswer5.Text = "" Then
            answer5.Visible = False
            txtAnswer5.Visible = False
        Else
            answer5.Visible = True
            txtAnswer5.Visible = True
        End If

        If txtAnswer6.Text = "" Then
            answer6.Visible = False
            txtAnswer6.Visible = False
        Else
            answer6.Visible = True
            txtAnswer6.Visible = True
        End If


        ' A name is accepted as given if that file exists, otherwise it is looked up in the
        ' question file's folder; a blank or unresolved name hides the window instead. VB's And
        ' and Or evaluate every operand, so all of these checks run even when the name is blank.
        If Trim(aImages(iQuestion)) <> "" And (File.Exists(Trim(aImages(iQuestion))) Or File.Exists(Path.GetDirectoryName(sQuestionFileName) & "\" & Trim(aImages(iQuestion)))) Then
            Dim sImageFile As String
            ' IIf evaluates both branches, and the path as given wins when it exists; for example
            ' "map.png" missing from the working folder, with a question file at C:\Quiz\a.txt,
            ' resolves to C:\Quiz\map.png.
            sImageFile = IIf(File.Exists(Trim(aImages(iQuestion))), Trim(aImages(iQuestion)), Path.GetDirectoryName(sQuestionFileName) & "\" & Trim(aImages(iQuestion)))

            LoadImageClone(sImageFile, frmImage.picImage)

            frmImage.WindowState = FormWindowState.Normal
            If frmImage.picImageCursor = "Cursors.Cross" Then
                frmImage.picImage_Click("", EventArgs.Empty)
            End If

            ' Places the window 10 pixels to the right of the main form, level with its top;
            ' setting Owner ties the window to the main form, and Me.Select hands focus back so
            ' input keeps going to the answers.
            frmImage.Left = Me.Left + Me.Width + 10
            frmImage.Top = Me.Top
            frmImage.Show()
            frmImage.Owner = Me
            Me.Select()
        Else
            Try
                frmImage.Hide()
            Catch ex As Exception

            End Try
        End If

        If Trim(aImages2(iQuestion)) <> "" And (File.Exists(Trim(aImages2(iQuestion))) Or File.Exists(Path.GetDirectoryName(sQuestionFileName) & "\" & Trim(aImages2(iQuestion)))) Then
            Dim sImageFile As String
            sImageFile = IIf(File.Exists(Trim(aImages2(iQuestion))), Trim(aImages2(iQuestion)), Path.GetDirectoryName(sQuestionFileName) & "\" & Trim(aImages2(iQuestion)))

            LoadImageClone(sImageFile, frmImage2.picImage)

            frmImage2.WindowState = FormWindowState.Normal
            If frmImage2.picImageCursor = "Cursors.Cross" Then
                frmImage2.picImage_Click("", EventArgs.Empty)
            End If

            frmImage2.Left = Me.Left + Me.Width + 10
            ' Stacks the second window 10 pixels below the first, using frmImage's current Top and
            ' Height even when it is hidden for this question; for example a Top of 100 and a
            ' Height of 300 give 410.
            frmImage2.Top = frmImage.Top + frmImage.Height + 10
            frmImage2.Show()
            frmImage2.Owner = Me
            Me.Select()
        Else
            Try
                frmImage2.Hide()
            Catch ex As Exception

            End Try
        End If

        If Trim(aImages3(iQuestion)) <> "" And (File.Exists(Trim(aImages3(iQuestion))) Or File.Exists(Path.GetDirectoryName(sQuestionFileName) & "\" & Trim(aImages3(iQuestion)))) Then
            Dim sImageFile As String
            sImageFile = IIf(File.Exists(Trim(aImages3(iQuestion))), Trim(aImages3(iQuestion)), Path.GetDirectoryName(sQuestionFileName) & "\" & Trim(aImages3(iQuestion)))

            LoadImageClone(sImageFile, frmImage3.picImage)

            frmImage3.WindowState = FormWindowState.Normal
            If frmImage3.picImageCursor = "Cursors.Cross" Then
                frmImage3.picImage_Click("", EventArgs.Empty)
            End If

            frmImage3.Left = Me.Left + Me.Width + 10
            ' Stacks the third window 10 pixels below the second in the same way.
            frmImage3.Top = frmImage2.Top + frmImage2.Height + 10
            frmImage3.Show()
            frmImage3.Owner = Me
            Me.Select()
        Else
            Try
                frmImage3.Hide()
            Catch ex As Exception

            End Try
        End If

        ' The progress bar range runs from 1 to iTotalQuestions + 1, so question 5 of 10 sets a
        ' range of 1 to 11 with a value of 5; an iQuestion below 1 or above that maximum makes the
        ' Value assignment throw.
        iCurrentQuestion = iQuestion
        lblStatus.Text = " Question " & iCurrentQuestion & " of " & iTotalQuestions & " "
        ToolStripProgressBar1.Minimum = 1
        ToolStripProgressBar1.Maximum = iTotalQuestions + 1
        ToolStripProgressBar1.Value = iCurrentQuestion

        ' Only the one-question case relabels the Next button here.
        If iTotalQuestions = 1 Then
            btnNext.Text = "&Finish >>"
        End If

        Try
            ' Each visible slot from 2 to 6 gets a 2-pixel etched line just above its radio
            ' button, reaching to the right edge of its answer box; for example answer2.Left 10
            ' with txtAnswer2 at Left 30 and Width 200 gives a width of 220. Slot 1 never gets a
            ' line.
            If answer2.Visible = True Then
                With line2
                    .AutoSize = False
                    .Top = answer2.Top - 2
                    .Left = answer2.Left
                    .Width = (txtAnswer2.Left + txtAnswer2.Width) - answer2.Left
                    .Height = 2
                    .BorderStyle = BorderStyle.Fixed3D
                    .Visible = True
                End With
            Else
                line2.Visible = False
            End If

            If answer3.Visible = True Then
                With Me.line3
                    .AutoSize = False
                    .Top = answer3.Top - 2
                    .Left = answer3.Left
                    .Width = (txtAnswer3.Left + txtAnswer3.Width) - answer3.Left
                    .Height = 2
                    .BorderStyle = BorderStyle.Fixed3D
                    .Visible = True
                End With
            Else
                line3.Visible = False
            End If

            If answer4.Visible = True Then
                With Me.line4
                    .AutoSize = False
                    .Top = answer4.Top - 2
                    .Left = answer4.Left
                    .Width = (txtAnswer4.Left + txtAnswer4.Width) - answer4.Left
                    .Height = 2
                    .BorderStyle = BorderStyle.Fixed3D
                    .Visible = True
                End With
            Else
                line4.Visible = False
            End If

            If answer5.Visible = True Then
                With Me.line5
                    .AutoSize = False
                    .Top = answer5.Top - 2
                    .Left = answer5.Left
                    .Width = (txtAnswer5.Left + txtAnswer5.Width) - answer5.Left
                    .Height = 2
                    .BorderStyle = BorderStyle.Fixed3D
                    .Visible = True
                End With
            Else
                line5.Visible = False
            End If

            If answer6.Visible = True Then
                With Me.line6
                    .AutoSize = False
                    .Top = answer6.Top - 2
                    .Left = answer6.Left
                    .Width = (txtAnswer6.Left + txtAnswer6.Width) - answer6.Left
                    .Height = 2
                    .BorderStyle = BorderStyle.Fixed3D
                    .Visible = True
                End With
            Else
                line6.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets bDidActivate when the form is activated while any image window is visible, and
    ''' Deactivate clears it again; each check has its own Try so a failure on one image form still
    ''' lets the others be checked.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If frmImage.Visible = True And bDidActivate = False Then
                bDidActivate = True
            End If
        Catch ex As Exception

        End Try

        Try
            If frmImage2.Visible = True And bDidActivate = False Then
                bDidActivate = True
            End If
        Catch ex As Exception

        End Try

        Try
            If frmImage3.Visible = True And bDidActivate = False Then
                bDidActivate = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        bDidActivate = False
    End Sub

    ''' <summary>
    ''' End stops the whole application as soon as the main form has closed, taking the image
    ''' windows with it.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Confirmation is asked only once bIsLoaded is true, and answering No cancels the close
        ' before any cleanup runs.
        If bIsLoaded = True Then
            If MsgBox("Are you sure you want to exit?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "FenreRel - Are you sure?") = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' The form is hidden first, and each temporary file is then deleted on its own, with
        ' failures ignored so shutdown continues.
        Me.Visible = False

        If Trim(sTempFileResults) <> "" Then
            Try
                File.Delete(sTempFileResults)
            Catch ex As Exception

            End Try
        End If

        If Trim(sTempFileName) <> "" Then
            Try
                File.Delete(sTempFileName)
            Catch ex As Exception

            End Try
        End If

        If Trim(sTemporaryPath) <> "" Then
            Try
                ' The folder is deleted with its contents only when its lower-cased path contains
                ' the system temp path, so a folder outside the temp area is never removed.
                If InStr(LCase(sTemporaryPath), LCase(Path.GetTempPath.ToString)) > 0 Then
                    Directory.Delete(sTemporaryPath, True)
                End If
            Catch ex As Exception

            End Try
        End If

        ' The last path is written with SaveSetting only when it is set and bSavedSCEQPath marks
        ' it as recorded.
        If sSaveSCEQPath <> "" And bSavedSCEQPath = True Then
            SaveSetting("Jordan Example\FenreRel", "Settings", "LastPathClientSCEQ", sSaveSCEQPath)
        End If

    End Sub

    ''' <summary>
    ''' Sets up the start screen by disabling answer controls and buttons and moving the title
    ''' labels onto PictureBox1, so their transparent background shows the picture behind them;
    ''' btnAbout is placed 6 pixels to the right of btnExit3.
    ''' </summary>
    Public Sub HideEverything()
        btnBegin.Visible = False
        btnExit.Visible = False
        lblTimeLimit.Text = ""
        lblTimeLimit.Visible = True
        lblQuestionCount.Visible = False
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

        lblTitle2.Parent = PictureBox1
        lblTitle2.BackColor = Color.Transparent
        lblQuizDescription.Parent = PictureBox1
        lblQuizDescription.BackColor = Color.Transparent
        lblTimeLimit.Parent = PictureBox1
        lblTimeLimit.BackColor = Color.Transparent
        lblQuestionCount.Parent = PictureBox1
        lblQuestionCount.BackColor = Color.Transparent

        btnAbout.Top = btnExit3.Top
        btnAbout.Left = btnExit3.Left + btnExit3.Width + 6

        ' Command gives the raw argument string, which is trimmed and stripped of quotes before
        ' the marker strings are removed wherever they appear; "-/ftb/-" also sets
        ' bForceTrialBuilder, while "-/sceq/-" is only removed.
        sQuestionFileName = Replace(Trim(Command), """", "")
        If InStr(sQuestionFileName, "-/ftb/-") > 0 Then
            bForceTrialBuilder = True
            sQuestionFileName = sQuestionFileName.Replace("-/ftb/-", "")
        End If

        If InStr(sQuestionFileName, "-/sceq/-") > 0 Then
            sQuestionFileName = sQuestionFileName.Replace("-/sceq/-", "")
        End If

        ' Panel1 is made to fill the form, and the begin button, question count and second title
        ' are hidden last.
        Panel1.Dock = DockStyle.Fill
        btnBegin.Visible = False
        lblQuestionCount.Visible = False
        lblTitle2.Visible = False
    End Sub

End Class
