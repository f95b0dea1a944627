' Keeps the quiz's questions in parallel arrays indexed by question number (slots 0 to 3000), with
' the editor controls showing one question at a time. Removing a question shifts every later slot
' down one place. It then reloads the text fields, the three image windows and the navigation
' buttons from the arrays. ResetAll blanks the arrays through ClearQuestions, clears the mail and
' quiz settings, deletes temporary files and marks the quiz as new and unchanged. EmailResults
' sends a results text over SMTP using the stored mail settings, and images go through
' LoadImageClone so their files are not held open.
Imports System.Security.Permissions
Imports System.IO
Imports System.Text
Imports System.Net
Imports Chilkat

Imports System.IO.Compression
Imports System.Diagnostics.FileVersionInfo

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Deletes question iQuestion by moving every slot above it down one index, then shows the
    ''' question before it. For example, removing question 5 of 8 copies slot 6 into 5, 7 into 6 and
    ''' so on, and the editor then shows question 4.
    ''' </summary>
    Public Sub RemoveQuestion(ByVal iQuestion As Integer)
        Dim i
        Try

            ' The top slot has nothing above it to copy from, so it is blanked instead of shifted.
            If iQuestion < 3000 Then
                For i = iQuestion To 3000

                    ' All twelve arrays shift in the same step; shifting only some would pair one
                    ' question's text with another's answers or images.
                    aCorrectAnswers(i) = aCorrectAnswers(i + 1)

                    aQuestions(i) = aQuestions(i + 1)
                    aDescriptions(i) = aDescriptions(i + 1)

                    aAnswer1(i) = aAnswer1(i + 1)
                    aAnswer2(i) = aAnswer2(i + 1)
                    aAnswer3(i) = aAnswer3(i + 1)
                    aAnswer4(i) = aAnswer4(i + 1)
                    aAnswer5(i) = aAnswer5(i + 1)
                    aAnswer6(i) = aAnswer6(i + 1)

                    aImages(i) = aImages(i + 1)
                    aImages2(i) = aImages2(i + 1)
                    aImages3(i) = aImages3(i + 1)
                Next i
            Else
                aCorrectAnswers(3000) = 0

                aQuestions(3000) = ""
                aDescriptions(3000) = ""

                aAnswer1(3000) = ""
                aAnswer2(3000) = ""
                aAnswer3(3000) = ""
                aAnswer4(3000) = ""
                aAnswer5(3000) = ""
                aAnswer6(3000) = ""

                aImages(3000) = ""
                aImages2(3000) = ""
                aImages3(3000) = ""
            End If


            ' This count is only provisional; the scan further down recomputes it from the array
            ' contents.
            iTotalQuestions -= 1


            ' Removing the first question leaves the editor on question 1 rather than index 0.
            If iQuestion > 1 Then
                iCurrentQuestion = iQuestion - 1
            Else
                iCurrentQuestion = 1
            End If

            answer1.Text = aAnswer1(iCurrentQuestion)
            answer2.Text = aAnswer2(iCurrentQuestion)
            answer3.Text = aAnswer3(iCurrentQuestion)
            answer4.Text = aAnswer4(iCurrentQuestion)
            answer5.Text = aAnswer5(iCurrentQuestion)
            answer6.Text = aAnswer6(iCurrentQuestion)
            txtImage.Text = aImages(iCurrentQuestion)
            txtImage2.Text = aImages2(iCurrentQuestion)
            txtImage3.Text = aImages3(iCurrentQuestion)

            ' Each image window falls back to the built-in placeholder when its path is blank or
            ' when LoadImageClone throws.
            If txtImage.Text <> "" Then
                Try
                    LoadImageClone(txtImage.Text, frmImage.picImage)
                Catch ex As Exception
                    frmImage.picImage.Image = My.Resources.noimage
                End Try
            Else
                frmImage.picImage.Image = My.Resources.noimage
            End If
            If txtImage2.Text <> "" Then
                Try
                    LoadImageClone(txtImage2.Text, frmImage2.picImage)
                Catch ex As Exception
                    frmImage2.picImage.Image = My.Resources.noimage
                End Try
            Else
                frmImage2.picImage.Image = My.Resources.noimage
            End If
            If txtImage3.Text <> "" Then
                Try
                    LoadImageClone(txtImage3.Text, frmImage3.picImage)
                Catch ex As Exception
                    frmImage3.picImage.Image = My.Resources.noimage
                End Try
            Else
                frmImage3.picImage.Image = My.Resources.noimage
            End If

            ' All six boxes are cleared first, so only the one matching the stored answer number
            ' ends up checked; a stored 0, as in a blank slot, leaves none checked.
            correct1.Checked = False
            correct2.Checked = False
            correct3.Checked = False
            correct4.Checked = False
            correct5.Checked = False
            correct6.Checked = False
            If aCorrectAnswers(iCurrentQuestion) = 1 Then
                correct1.Checked = True
            End If
            If aCorrectAnswers(iCurrentQuestion) = 2 Then
                correct2.Checked = True
            End If
            If aCorrectAnswers(iCurrentQuestion) = 3 Then
                correct3.Checked = True
            End If
            If aCorrectAnswers(iCurrentQuestion) = 4 Then
                correct4.Checked = True
            End If
            If aCorrectAnswers(iCurrentQuestion) = 5 Then
                correct5.Checked = True
            End If
            If aCorrectAnswers(iCurrentQuestion) = 6 Then
                correct6.Checked = True
            End If
            txtQuestion.Text = aQuestions(iCurrentQuestion)
            txtDescription.Text = aDescriptions(iCurrentQuestion)

            If iCurrentQuestion > 1 Then
                btnBack.Enabled = True
            Else
                btnBack.Enabled = False
            End If
            btnFirst.Enabled = False

            ' The total becomes the highest index whose trimmed question text is not blank, not a
            ' count of filled slots. For example, text in slots 1, 2 and 5 gives 5.
            For i = 0 To 3000
                If Trim(aQuestions(i)) <> "" Then
                    iTotalQuestions = i
                End If
            Next

            ' Last stays enabled only while the current index is at least two below the total:
            ' current 4 of 6 enables it, and current 5 of 6 disables it.
            If iCurrentQuestion <= iTotalQuestions - 2 Then
                btnLast.Enabled = True
            Else
                btnLast.Enabled = False
            End If
            If (iCurrentQuestion >= 1) Then btnFirst.Enabled = True Else btnFirst.Enabled = False

            ' One is added to the shown total when the current index lies past the last filled
            ' slot. For example, current 4 with total 3 shows "Question 4 of 4".
            GroupBox3.Text = "Question " & iCurrentQuestion & " of " & iTotalQuestions + IIf(iCurrentQuestion > iTotalQuestions, 1, 0)

            ' UpdateMaxQuestions reads iCurrentQuestion, so it has to run before the decrement
            ' below.
            UpdateMaxQuestions()
            ' From here on, iCurrentQuestion is one below the number shown in the heading; showing
            ' question 4 leaves it at 3.
            iCurrentQuestion -= 1

            ' When no question text remains the total is 0, and the heading still reads as one
            ' question.
            If GroupBox3.Text = "Question 1 of 0" Then GroupBox3.Text = "Question 1 of 1"

        Catch ex As Exception
        End Try

        ' These checks sit outside the Try, so they still run if anything above threw.
        If iTotalQuestions < 1 Then
            btnDelete.Enabled = False
            btnFirst.Enabled = False
            btnLast.Enabled = False
            btnBack.Enabled = False
        End If

        ' Delete is disabled when the decremented current index equals the total or the total is
        ' negative, and enabled otherwise.
        If iCurrentQuestion = iTotalQuestions Or iTotalQuestions < 0 Then
            btnDelete.Enabled = False
        Else
            btnDelete.Enabled = True
        End If

        UpdateMenus()

        ' Every removal marks the quiz as having unsaved changes.
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
    End Sub

    ''' <summary>
    ''' Sends sResults to the configured recipients and returns True once the message is handed to
    ''' the server. It returns False when the user declines the substitute sender or when anything
    ''' throws, and it also returns the Boolean default False when mailing is off or the recipient
    ''' text fails the check below.
    ''' </summary>
    Public Function EmailResults(ByVal sResults As String) As Boolean
        Dim sThisUser As String = Environment.UserName
        Dim sThisMachine As String = Environment.MachineName
        Dim myMessage As System.Net.Mail.MailMessage = Nothing
        Dim SmtpMail = Nothing

        Try

            ' Only a loose check is made: the recipient text must contain both "@" and "."
            ' somewhere.
            If bEmailResults And Len(sEmailResultsTo) > 0 And InStr(sEmailResultsTo, "@") > 0 And InStr(sEmailResultsTo, ".") > 0 Then

                sEmailResultsTo = Trim(Replace(Trim(Replace(Trim(sEmailResultsTo), ",", ";")), " ", ";"))
                ' The sender is split the same way, so "a@x.com, b@y.com" is a list there too.
                sEmailResultsFrom = Trim(Replace(Trim(Replace(Trim(sEmailResultsFrom), ",", ";")), " ", ";"))

                myMessage = New System.Net.Mail.MailMessage()

                With myMessage

                    ' A single sender address is used as given; a sender list is replaced further
                    ' down by a recipient address.
                    If InStr(sEmailResultsFrom, ";") <= 0 Then
                        .From = New System.Net.Mail.MailAddress(sEmailResultsFrom)
                    End If

                    If InStr(sEmailResultsTo, ";") Then
                        Dim i As Integer = 0
                        For Each a As String In Split(sEmailResultsTo, ";")
                            ' ", " leaves an empty entry between two addresses.
                            If Trim(a) = "" Then Continue For
                            ' With a sender list, the first non-empty recipient also becomes the
                            ' sender.
                            If i = 0 And InStr(sEmailResultsFrom, ";") > 0 Then
                                .From = New System.Net.Mail.MailAddress(Trim(a))
                            End If
                            .To.Add(Trim(a))
                            i += 1
                        Next
                    Else
                        ' With one recipient and a sender list, that recipient also becomes the
                        ' sender.
                        If InStr(sEmailResultsFrom, ";") > 0 Then .From = New System.Net.Mail.MailAddress(sEmailResultsTo)
                        .To.Add(sEmailResultsTo)
                    End If

                    ' The substitute sender must be confirmed; answering No disposes the message
                    ' and returns before anything is sent.
                    If InStr(sEmailResultsFrom, ";") > 0 Then
                        If MsgBox("Your e-mail contains more than 1 recipient. FenreRel uses the recipient as the sender of the e-mail" & vbCrLf & _
                        "Since you have more than 1, FenreRel will use the first e-mail address as the sender." & vbCrLf & vbCrLf & _
                        "FenreRel will be sending from " & .From.ToString & ", do you wish to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Question, "Continue?") = MsgBoxResult.No Then
                            .Dispose()
                            Return False
                        End If
                    End If

                    ShowStatus("Sending Test E-Mail", True, True, True)

                    .Subject = Trim("FenreRel Results for " & sThisUser & " on " & sThisMachine)
                    .Body = ""
                    ' The results travel as a text/plain alternate view in ISO-8859-1 with 7-bit
                    ' transfer encoding, and the plain body is left empty.
                    Dim alternativeEmailView As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(sResults, System.Text.Encoding.GetEncoding("iso-8859-1"), "text/plain")
                    alternativeEmailView.TransferEncoding = System.Net.Mime.TransferEncoding.SevenBit
                    myMessage.AlternateViews.Add(alternativeEmailView)

                    myMessage.BodyEncoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                    ' The X-Mailer header takes the product name and version from the running
                    ' assembly's file version info.
                    .Headers.Add("X-Mailer", FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " version " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion & " by Jane Sample")

                    SmtpMail = New System.Net.Mail.SmtpClient(sSMTPServer)

                    ' Credentials are attached only when a user name is set; otherwise the client
                    ' keeps its default credential setting.
                    If Len(Trim(sSMTPUser)) > 0 And Len(Trim(sSMTPUser)) > 0 Then

                        Dim netCred = New System.Net.NetworkCredential(Trim(sSMTPUser), Trim(sSMTPPass))
                        SmtpMail.UseDefaultCredentials = False
                        SmtpMail.Credentials = netCred

                    End If

                End With

                ' Send blocks until the server answers; any failure goes to the Catch, which shows
                ' ex.Message.
                SmtpMail.Send(myMessage)

                ShowStatus("", False, True, True)

                Return True

            End If
        Catch ex As Exception
            ShowStatus("", False, True, True)

            MsgBox("Test E-Mail Failed..." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Test E-Mail Failed!")

            Return False
        Finally
            ' The message with its view and the client's connection are let go either way.
            If myMessage IsNot Nothing Then myMessage.Dispose()
            If SmtpMail IsNot Nothing Then SmtpMail.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sets the upper bound of the max-questions spinner to the total, plus one when the index
    ''' after the current one is beyond the total. With a total of 5, current 5 gives a bound of 6
    ''' and current 3 gives 5. Any exception is swallowed, so the result is always True.
    ''' </summary>
    Public Function UpdateMaxQuestions() As Boolean
        Try
            numMaxQuestions.Maximum = iTotalQuestions + IIf(iCurrentQuestion + 1 > iTotalQuestions, 1, 0)
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' When bAlphaList is set, "1" to "6" map to "A" to "F"; any other input, or an unset flag, is
    ''' returned unchanged. For example, "3" gives "C" with the flag set and "3" without it.
    ''' </summary>
    Public Function AlphaConvert(ByVal sAnswerNumber As String) As String
        Try
            If Not bAlphaList Then
                Return sAnswerNumber
            Else
                Select Case sAnswerNumber
                    Case "1"
                        Return "A"
                    Case "2"
                        Return "B"
                    Case "3"
                        Return "C"
                    Case "4"
                        Return "D"
                    Case "5"
                        Return "E"
                    Case "6"
                        Return "F"
                    Case Else
                        Return sAnswerNumber
                End Select
            End If
        Catch ex As Exception
            Return sAnswerNumber
        End Try
    End Function

    ''' <summary>
    ''' Copies the image into a new bitmap of the same size and disposes the original, so the file
    ''' is not kept locked as Image.FromFile would keep it. A blank path, a missing file or one
    ''' that is no image throws and leaves the picture box unchanged, so the caller can show its
    ''' fallback picture.
    ''' </summary>
    Sub LoadImageClone(ByVal sPath As String, ByVal picPicBox As PictureBox)

        If Not File.Exists(sPath) Then Throw New FileNotFoundException("The image file could not be found!", sPath)

        Dim oImage As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sPath)))
        ' The picture is redrawn into a fresh bitmap because an image from FromStream stays tied
        ' to its stream, while the new bitmap has no such tie.
        Dim newimg As Bitmap = New Bitmap(oImage.Width, oImage.Height)
        Dim g As Graphics = Graphics.FromImage(newimg)

        ' The draw is a 1:1 copy with no scaling, so nearest-neighbour and high-speed offset lose
        ' nothing.
        g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
        g.DrawImage(oImage, 0, 0, oImage.Width, oImage.Height)
        g.Dispose()
        oImage.Dispose()

        picPicBox.Image = newimg

    End Sub

    ''' <summary>
    ''' Blanks every question slot of the parallel arrays; the quiz settings are left as they are.
    ''' </summary>
    Private Sub ClearQuestions()
        Dim i
        ' Slot 0 is cleared too, since the scan in RemoveQuestion starts its search at index 0.
        For i = 0 To 3000

            aCorrectAnswers(i) = 0

            aQuestions(i) = ""
            aDescriptions(i) = ""

            aAnswer1(i) = ""
            aAnswer2(i) = ""
            aAnswer3(i) = ""
            aAnswer4(i) = ""
            aAnswer5(i) = ""
            aAnswer6(i) = ""

            aImages(i) = ""
            aImages2(i) = ""
            aImages3(i) = ""

        Next
    End Sub

    ''' <summary>
    ''' Returns the editor to an empty new quiz, clearing questions, settings, controls and
    ''' temporary files.
    ''' </summary>
    Public Sub ResetAll()

        bLoadingQuestions = False

        ' bResetting is true only while this reset runs and is cleared as the very last step.
        bResetting = True

        ' The new session id is a fresh GUID in upper case with its dashes removed, then an
        ' underscore, then the product version digits with the dots dropped.
        sGUID = System.Guid.NewGuid.ToString().ToUpper().Replace("-", "") & "_" & Replace(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion, ".", "")

        ClearQuestions()

        btnTest.Enabled = False

        sEmailResultsTo = ""
        sEmailResultsFrom = ""
        sSMTPServer = ""
        sSMTPUser = ""
        sSMTPPass = ""

        bEmailResults = False

        btnDelete.Enabled = False

        txtPW.Text = ""
        txtPWUse.Text = ""
        chkPW.Checked = False
        chkUpload.Checked = False

        lnkToggleEmail.Visible = False
        lnkToggleEmail.Text = "(Show...)"

        iCurrentQuestion = 0
        iCorrectAnswer = -1
        iTotalQuestions = 0
        iTimeLimit = 0
        iTimeLimitMS = 0
        iPassMark = 0
        sQuestionFileName = ""

        answer1.Text = ""
        answer2.Text = ""
        answer3.Text = ""
        answer4.Text = ""
        answer5.Text = ""
        answer6.Text = ""

        txtTitle.Text = ""
        txtQuizDescription.Text = ""

        txtEmail.Text = ""
        txtSMTP.Text = ""
        txtUser.Text = ""
        txtPass.Text = ""

        cbEmail.Checked = False

        ' The heading shows one question even though the total is 0, matching the empty case in
        ' RemoveQuestion.
        GroupBox3.Text = "Question 1 of 1"
        btnBack.Enabled = False
        btnLast.Enabled = False
        btnFirst.Enabled = False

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
        numScore.Value = 0
        numTimeout.Value = 0
        cbBack.Checked = False
        chkRandomize.Checked = False
        numMaxQuestions.Value = 0
        chkCompleteAttempts.Checked = False
        numCompleteAttempts.Value = 0

        sLastOpenedFile = ""

        ' Each window gets its own Try so that a failure on one does not stop the other
        ' placeholders from being set.
        Try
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

        ' The temporary file is deleted on a best-effort basis, and any error is ignored.
        If Trim(sTempFileName) <> "" Then
            Try
                File.Delete(sTempFileName)
            Catch ex As Exception
            End Try
        End If

        If Trim(sTemporaryPath) <> "" Then
            Try
                ' The folder is deleted with all its contents only when the path of its parent, in
                ' lower case, begins with the system temp path; a folder anywhere else is left in
                ' place.
                If Mid(LCase(Path.GetDirectoryName(sTemporaryPath)), 1, Len(Path.GetTempPath)) = LCase(Path.GetTempPath) Then
                    Directory.Delete(sTemporaryPath, True)
                End If
            Catch ex As Exception
            End Try
        End If

        UpdateMenus()

        ' Both paths are cleared even when deletion failed, so a later reset will not try again.
        sTempFileName = ""
        sTemporaryPath = ""

        ' A reset quiz counts as saved and as new until it is edited or loaded.
        bIsChanged = False
        ToggleSaveStatus(bIsChanged)

        bIsNew = True

        bResetting = False
    End Sub

End Class
