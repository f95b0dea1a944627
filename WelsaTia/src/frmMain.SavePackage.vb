Imports System.Collections
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Net.Mail
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a quiz package from the per-question arrays below and the option controls, and shows
    ''' or hides the status window around the work. SaveQuiz calls GenerateTest after its checks;
    ''' GenerateTest fills a fresh temporary folder with a settings file, a serialized Hashtable of
    ''' the arrays, copied images and password marker files, then zips that folder to the chosen
    ''' path. Loops here visit slots 1 to 3000, but the whole arrays, index 0 and 3001 included, go
    ''' into the Hashtable. PackageImageName shares one name table per GenerateTest call, and
    ''' bIsSaving stays True while a package is being built.
    ''' </summary>
    Private aCorrectAnswers(3001) As Integer
    Private aQuestions(3001) As String
    Private aDescriptions(3001) As String
    Private aAnswer1(3001) As String
    Private aAnswer2(3001) As String
    Private aAnswer3(3001) As String
    Private aAnswer4(3001) As String
    Private aAnswer5(3001) As String
    Private aAnswer6(3001) As String
    Public aImages(3001) As String
    Public aImages2(3001) As String
    Public aImages3(3001) As String
    ''' <summary>
    ''' Stored in the package as its own Hashtable entry, separate from the arrays.
    ''' </summary>
    Private iTotalQuestions As Integer
    Private bIsSaving As Boolean
    Private bCSCEQ As Boolean

    Dim iCorrectAnswer As Integer = -1
    Dim iTimeLimit As Integer = 0
    Dim iTimeLimitMS As Integer = 0
    Dim iPassMark As Integer = 0

    Dim sTempFileName As String = ""
    Dim sTemporaryPath As String = ""

    Dim sEmailResultsTo As String = ""
    Dim sEmailResultsFrom As String = ""
    Dim bEmailResults As Boolean = False

    Dim sSMTPServer As String = ""
    Dim sSMTPUser As String = ""
    Dim sSMTPPass As String = ""

    Friend WithEvents txtSMTP As System.Windows.Forms.TextBox
    Friend WithEvents cbEmail As System.Windows.Forms.CheckBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents chkPWUse As System.Windows.Forms.CheckBox
    Friend WithEvents txtPWUse As System.Windows.Forms.TextBox
    Friend WithEvents chkAlphaList As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpload As System.Windows.Forms.CheckBox
    Friend WithEvents txtQuizDescription As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Written as the "version" key of the ezqt section of every package.
    ''' </summary>
    Dim sPackageCurrentVersion As String = "1.0.3" 'increment this when the package structure changes

    Private sGUID As String
    Private bShownStatus As Boolean

    ''' <summary>
    ''' Its items are joined with "2" and passed through Encoder to make the zip password. Nothing
    ''' in this file adds items.
    ''' </summary>
    Dim aZPW As New ArrayList
    ''' <summary>
    ''' Returns True only after the zip is written. Any exception in the steps is caught, shown in a
    ''' message box, and gives False.
    ''' </summary>
    Public Function GenerateTest(ByVal sFileName As String, Optional ByVal bNonUnicodeEncode As Boolean = False) As Boolean
        Dim i
        Dim sMissingOptions As String

        Dim sLastSaveFile As String = sFileName

        ' Cleared at the start, so it stays False even when this save fails.
        bIsNew = False
        bIsSaving = True

        Dim sTempPath As String = ""
        Try
            sMissingOptions = ""

            If bRegistered = False Then
                Try
                    If chkPW.Checked = True And Len(txtPW.Text) > 0 Then
                        sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Package Password Protection for Edits"
                    End If

                    If chkPWUse.Checked = True And Len(txtPWUse.Text) > 0 Then
                        sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Package Password Protection for Usage"
                    End If

                    If cbEmail.Checked = True Then
                        sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- E-Mail Settings"
                    End If

                    If chkUpload.Checked = True Then
                        sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Upload Results to quizresults.example"
                    End If

                    If chkRandomize.Checked = True Then
                        sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Randomized Question Order / Question Amount"
                    End If

                    If chkCompleteAttempts.Checked = True Then
                        sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Completion Attempt Limits"
                    End If

                    ' Each label is added once, guarded by InStr. For example, an answer 4 in slot
                    ' 2 and a second image in slot 7 add both labels, and the loop stops at slot
                    ' 7.
                    For i = 1 To 3000
                        If Trim(aAnswer4(i)) <> "" And InStr(sMissingOptions, "Questions 4 or Higher") = 0 Then
                            sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Questions 4 or Higher"
                        End If
                        If Trim(aImages2(i)) <> "" And InStr(sMissingOptions, "Images 2 or Higher") = 0 Then
                            sMissingOptions = sMissingOptions & IIf(sMissingOptions <> "", vbCrLf, "") & vbTab & "- Images 2 or Higher"
                        End If
                        If InStr(sMissingOptions, "Questions 4 or Higher") > 0 And InStr(sMissingOptions, "Images 2 or Higher") > 0 Then
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If


            ShowStatus("Saving Quiz Package")

            Dim sTempName As String
            Dim sTempName2 As String
            Dim sTempName3 As String

            sTempName = ""
            sTempName2 = ""
            sTempName3 = ""

            ' GetTempFileName creates an empty file with a unique name. It is deleted and its name
            ' reused as a folder, so each call works in a folder of its own.
            sTempPath = Path.GetTempFileName
            File.Delete(sTempPath)
            sTempPath = sTempPath & "\"
            Directory.CreateDirectory(sTempPath)

            ' The settings are written here in plain form, then read back and replaced by their
            ' encoded form further down.
            Dim INIHandler As New IniFile(sTempPath & "eztester.eztest")
            INIHandler.WriteString("ezqt", "version", sPackageCurrentVersion)
            INIHandler.WriteString("ezqt", "originalfilename", Path.GetFileName(sFileName))
            INIHandler.WriteString("ezqt", "date", Now.ToString)
            ' IIf evaluates both branches, but the author is left empty for unregistered builders.
            INIHandler.WriteString("ezqt", "author", IIf(bRegistered, sRegisteredName, ""))
            If bRegistered = True Then
                ' Both the name and the serial must be non-blank, or neither authuser nor authkey
                ' is written.
                If (Trim(sRegisteredName) <> "") And ((Trim(sRegisteredSerial)) <> "") Then
                    INIHandler.WriteString("ezqt", "authuser", Trim(sRegisteredName))
                    INIHandler.WriteString("ezqt", "authkey", modRegister.GenerateMD5(sRegisteredSerial.ToUpper))
                End If
            End If
            INIHandler.WriteString("ezqt", "upload", IIf(chkUpload.Checked, "yes", "no"))
            INIHandler.WriteString("ezqt", "guid", sGUID)
            If bRegistered = False Then
                Dim sUserString As String

                Try
                    ' If either variable is missing, ToString on Nothing throws and the catch
                    ' leaves the string empty. A single missing part is trimmed off: "@PC1"
                    ' becomes "PC1".
                    sUserString = Trim(Environment.GetEnvironmentVariable("USERNAME").ToString & "@" & Environment.GetEnvironmentVariable("COMPUTERNAME").ToString)
                    If sUserString.StartsWith("@") Then sUserString = sUserString.Substring(1)
                    If sUserString.EndsWith("@") Then sUserString = sUserString.Substring(0, Len(sUserString) - 1)
                    If sUserString = "@" Then sUserString = ""
                Catch ex3 As Exception
                    sUserString = ""
                End Try

                Try
                    ' Backslashes are doubled before semicolons are escaped, so the added
                    ' backslashes are not doubled again: "a;b" becomes "a\;b".
                    INIHandler.WriteString("ezqt", "other", "builder=unregistered" & IIf(sUserString <> "", ";author=" & sUserString.Replace("\", "\\").Replace(";", "\;"), ""))
                Catch ex4 As Exception
                    INIHandler.WriteString("ezqt", "other", "builder=unregistered")
                End Try
            End If

            INIHandler.WriteString("quiz", "title", Trim(txtTitle.Text))
            INIHandler.WriteString("quiz", "description", Trim(txtQuizDescription.Text))
            INIHandler.WriteString("quiz", "pass", numScore.Value)
            ' A checked cbBack writes "no", and an unchecked one writes "yes".
            INIHandler.WriteString("quiz", "back", IIf(cbBack.Checked = True, "no", "yes"))
            INIHandler.WriteString("quiz", "time", numTimeout.Value)
            INIHandler.WriteString("quiz", "alphalist", IIf(chkAlphaList.Checked, "yes", "no"))
            INIHandler.WriteString("quiz", "randomized", IIf(chkRandomize.Checked, "yes", "no"))
            ' Written as "0" unless randomizing is on and the count is positive. For example,
            ' randomize on with 10 gives "10", and randomize off with 10 gives "0".
            INIHandler.WriteString("quiz", "maxquestions", IIf(chkRandomize.Checked = True And numMaxQuestions.Value > 0, numMaxQuestions.Value.ToString, "0"))
            INIHandler.WriteString("quiz", "limitattempts", IIf(chkCompleteAttempts.Checked, "yes", "no"))
            INIHandler.WriteString("quiz", "attemptlimit", IIf(chkCompleteAttempts.Checked = True And numCompleteAttempts.Value > 0, numCompleteAttempts.Value.ToString, "0"))

            ' The e-mail and SMTP keys are written only when the box is checked, so an unchecked
            ' package carries none of them.
            If cbEmail.Checked = True Then
                INIHandler.WriteString("quiz", "emailresults", "yes")
                INIHandler.WriteString("quiz", "emailto", Trim(txtEmail.Text))
                INIHandler.WriteString("quiz", "emailfrom", Trim(txtEmail.Text))
                INIHandler.WriteString("quiz", "smtpserver", Trim(txtSMTP.Text))
                INIHandler.WriteString("quiz", "smtpuser", Trim(txtUser.Text))
                INIHandler.WriteString("quiz", "smtppass", Trim(txtPass.Text))
            End If

            Dim aExport As Hashtable
            aExport = New Hashtable
            ' Each ArrayList copies the array's elements into the Hashtable.
            aExport.Add("aQuestions", New ArrayList(aQuestions))
            aExport.Add("aDescriptions", New ArrayList(aDescriptions))
            aExport.Add("aAnswer1", New ArrayList(aAnswer1))
            aExport.Add("aAnswer2", New ArrayList(aAnswer2))
            aExport.Add("aAnswer3", New ArrayList(aAnswer3))
            aExport.Add("aAnswer4", New ArrayList(aAnswer4))
            aExport.Add("aAnswer5", New ArrayList(aAnswer5))
            aExport.Add("aAnswer6", New ArrayList(aAnswer6))
            aExport.Add("aCorrectAnswers", New ArrayList(aCorrectAnswers))

            ' These hold the names inside the package, not the source paths, so the serialized
            ' table points at the copied files.
            Dim aImgTemp(3000) As String
            Dim aImgTemp2(3000) As String
            Dim aImgTemp3(3000) As String
            Dim htImageNames As New Hashtable
            For i = 1 To 3000
                aImgTemp(i) = ""
                aImgTemp2(i) = ""
                aImgTemp3(i) = ""
                If Trim(aImages(i)) <> "" Then
                    sTempName = PackageImageName(Trim(aImages(i)), htImageNames)
                    aImgTemp(i) = sTempName
                    ' A missing source file throws here and fails the whole save. A repeated
                    ' source gets the same name and is copied over itself.
                    File.Copy(Trim(aImages(i)), sTempPath & sTempName, True)
                End If
                If Trim(aImages2(i)) <> "" Then
                    sTempName2 = PackageImageName(Trim(aImages2(i)), htImageNames)
                    aImgTemp2(i) = sTempName2
                    File.Copy(Trim(aImages2(i)), sTempPath & sTempName2, True)
                End If
                If Trim(aImages3(i)) <> "" Then
                    sTempName3 = PackageImageName(Trim(aImages3(i)), htImageNames)
                    aImgTemp3(i) = sTempName3
                    File.Copy(Trim(aImages3(i)), sTempPath & sTempName3, True)
                End If
            Next
            aExport.Add("aImages", New ArrayList(aImgTemp))
            aExport.Add("aImages2", New ArrayList(aImgTemp2))
            aExport.Add("aImages3", New ArrayList(aImgTemp3))

            aExport.Add("iTotalQuestions", iTotalQuestions)

            Dim fsStream As New FileStream(sTempPath & "eztester.ezq", FileMode.Create)
            Dim UTFSerializer As New BinaryFormatter()
            UTFSerializer.Serialize(fsStream, aExport)
            fsStream.Close()

            ' The plain settings are read, the file is deleted, and it is written again holding
            ' only the Encoder output of "tester:" plus the text. The fourth argument is True
            ' unless bNonUnicodeEncode is set.
            Dim srReader As StreamReader
            srReader = New StreamReader(sTempPath & "eztester.eztest")
            Dim sContents As String = srReader.ReadToEnd()
            srReader.Close()

            File.Delete(sTempPath & "eztester.eztest")

            Dim sOutput As String = Encoder("tester:" & sContents, False, 0, IIf(bNonUnicodeEncode, False, True), True, True)

            Dim tWriter As New StreamWriter(sTempPath & "eztester.eztest")
            tWriter.Write(sOutput)
            tWriter.Flush()
            tWriter.Close()

            ' The edit-password marker is written only for registered builders, while the usage
            ' marker below is written regardless. In both, only the file name changes with the
            ' password, and the body is always one space.
            If chkPW.Checked = True And Len(txtPW.Text) > 0 And bRegistered = True Then
                Dim twriterpw As StreamWriter

                twriterpw = New StreamWriter(sTempPath & UCase(Trim(Encoder(txtPW.Text, False, 0, IIf(bNonUnicodeEncode, False, True), True, False))) & ".ezp")
                twriterpw.Write(" ")
                twriterpw.Flush()
                twriterpw.Close()
            End If

            If chkPWUse.Checked = True And Len(txtPWUse.Text) > 0 Then
                Dim twriterpw As StreamWriter

                twriterpw = New StreamWriter(sTempPath & UCase(Trim(Encoder(txtPWUse.Text, False, 0, IIf(bNonUnicodeEncode, False, True), True, False))) & ".ezu")
                twriterpw.Write(" ")
                twriterpw.Flush()
                twriterpw.Close()
            End If


            Dim fz As New FastZip
            fz.Password = Encoder(Join(aZPW.ToArray, "2"), True, 0, True, True, False)
            ' The whole temporary folder is zipped recursively with empty filters, so every file
            ' written above goes into the package.
            fz.CreateZip(sFileName, sTempPath, True, "", "")

            ManageMRU(sLastSaveFile, True)


            ' SaveQuiz's quick save reuses this path on the next save without showing a dialog.
            sLastOpenedFile = sLastSaveFile

            ShowStatus("", False)

            ' The register notice comes after the status window is closed and the package is
            ' written, so it never blocks the save itself.
            If sMissingOptions <> "" And bRegistered = False Then
                bIsSaving = False
                PleaseRegister(sMissingOptions, True, "")
            End If

            bIsSaving = False

            Return True
        Catch ex As Exception
            ShowStatus("", False)
            MsgBox(ex.Message, vbOKOnly + vbExclamation, "Unable to generate Quiz!")
            bIsSaving = False
            Return False
        Finally
            'The temp folder goes whether or not the package was written
            If Trim(sTempPath) <> "" Then
                Try
                    ' The folder is deleted only when its path starts with the system temp path,
                    ' compared case-insensitively, so a bad value is never removed recursively.
                    If Mid(LCase(Path.GetDirectoryName(sTempPath)), 1, Len(Path.GetTempPath)) = LCase(Path.GetTempPath) Then
                        Directory.Delete(sTempPath, True)
                    End If
                Catch ex2 As Exception

                End Try
            End If
        End Try
    End Function

    'The name an image is saved under in the package: its own file name, unless an image from
    'another folder already has that name, when a number goes in front (pic.png, 2_pic.png...)
    Private Function PackageImageName(ByVal sImage As String, ByVal htNames As Hashtable) As String
        ' For example, C:\a\pic.png gets "pic.png". C:\b\pic.png then finds "pic.png" taken by
        ' another path and gets "2_pic.png". C:\a\pic.png again gets "pic.png".
        Dim sName As String = Path.GetFileName(sImage)
        Dim iCount As Integer = 1
        Do While htNames.ContainsKey(LCase(sName)) AndAlso LCase(htNames(LCase(sName))) <> LCase(sImage)
            iCount += 1
            sName = iCount & "_" & Path.GetFileName(sImage)
        Loop
        htNames(LCase(sName)) = sImage
        Return sName
    End Function

    ''' <summary>
    ''' With bShow True it sets the text, the wait cursors and the position, then shows the form.
    ''' With bShow False it restores the cursors and closes the form.
    ''' </summary>
    Public Sub ShowStatus(ByVal sText As String, Optional ByVal bShow As Boolean = True, Optional ByVal bPleaseWait As Boolean = True, Optional ByVal bShowWaitDots As Boolean = True)
        Try
            If bShow = True Then
                bShownStatus = True
                ' When bCSCEQ is set, the status form has no owner, stays topmost and is centred
                ' on the primary screen's working area instead of on this form.
                If bCSCEQ = False Then
                    frmStatus.Owner = Me
                Else
                    frmStatus.Owner = Nothing
                    frmStatus.TopMost = True
                End If
                ' With bPleaseWait, "Saving Quiz Package" becomes that text, a line break and
                ' "Please Wait...". Without it, "..." is appended only when bShowWaitDots is set
                ' and the text doesn't already end in "...".
                frmStatus.lblStatus.Text = sText & IIf(bPleaseWait, vbCrLf & "Please Wait...", IIf(sText.EndsWith("...") = False And bShowWaitDots, "...", ""))
                Me.Cursor = Cursors.WaitCursor
                frmStatus.Cursor = Cursors.WaitCursor

                If bCSCEQ = False Then
                    ' Centres on this form. For example, Left 100 and Width 800 with a status
                    ' width of 200 gives 100 + 400 - 100 = 400.
                    frmStatus.Left = Me.Left + (Me.Width / 2) - (frmStatus.Width / 2)
                    frmStatus.Top = Me.Top + (Me.Height / 2) - (frmStatus.Height / 2)
                Else
                    frmStatus.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - (frmStatus.Width / 2)
                    frmStatus.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - (frmStatus.Height / 2)
                End If
                If frmStatus.Visible = False Then frmStatus.Show()

                ' Lets the status window paint before the caller's long work blocks the message
                ' loop.
                Application.DoEvents()
            Else
                Try
                    Me.Cursor = Cursors.Default
                    frmStatus.Cursor = Cursors.Default

                    If frmStatus.Visible = True Then
                        frmStatus.Close()
                    End If

                    Application.DoEvents()
                    bShownStatus = False
                Catch ex2 As Exception

                End Try
            End If
        Catch ex As Exception
            ' If the show path throws part way, this puts the cursor back and closes the status
            ' form when it was marked as shown.
            Try
                Me.Cursor = Cursors.Default
                If bShownStatus = True Then
                    frmStatus.Cursor = Cursors.Default
                    frmStatus.Close()
                End If
            Catch ex2 As Exception

            End Try
        End Try
    End Sub


End Class
