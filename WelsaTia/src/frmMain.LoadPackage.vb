#Region "Imports"

Imports System.IO
Imports System.Reflection
Imports System.Collections

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Core Functions"

    ''' <summary>
    ''' Opens a quiz package and loads it into the form. The package is unzipped into a new
    ''' temporary folder, edit-password and user-password marker entries are checked, and the
    ''' question file is decoded and checked for the expected format. Settings are then read into
    ''' the controls, and questions into the 1-based arrays. A missing file returns at once, without
    ''' ResetAll. With bGenerateNewGUID the stored quiz ID is replaced and the quiz is marked
    ''' changed.
    ''' </summary>
    Public Sub LoadQuestions(ByVal sFileName As String, Optional ByVal bGenerateNewGUID As Boolean = False)
        If Not (File.Exists(sFileName)) Then
            Exit Sub
        End If

        ' Keeps the path the caller passed in, because sFileName is later pointed at the extracted
        ' or decoded question file. This original path is what goes into the MRU list,
        ' sLastOpenedFile and the new-ID message.
        Dim sFileNameToUse As String

        sFileNameToUse = sFileName

        'Clean Up Everything
        ResetAll()

        'Set Variables
        bLoadingQuestions = True
        bShownStatus = False

        'Status Stuff
        ShowStatus("Loading Quiz Package", True, True, True)

        Dim sQuestionFileReader As StreamReader
        Dim sQuestionRaw As String
        Dim tmpInput As String
        Dim sVerifyRaw As String
        Dim iPWAttempts As Integer
        Dim sPWTmp As String
        Dim sPWFromPackage As String
        Dim sUpdateMessage As String
        Dim sTempZipPassword As String
        Dim sTemporaryPath As String

        'Read in the Question File
        sQuestionFileReader = New StreamReader(sFileName)
        ' This raw text of the package file is what gets decoded if unzipping fails. The outer
        ' Catch below swallows the error, so sQuestionRaw and sFileName then still refer to the
        ' original file.
        sQuestionRaw = sQuestionFileReader.ReadToEnd()
        sQuestionFileReader.Close()
        sUpdateMessage = ""

        'Get the temp path to use when loading the questions
        sTemporaryPath = Path.GetTempFileName()
        ' GetTempFileName creates a uniquely named empty file. Deleting it and creating a
        ' directory under the same name gives a fresh folder that no earlier load has used.
        File.Delete(sTemporaryPath)
        sTemporaryPath = sTemporaryPath & "\"
        Directory.CreateDirectory(sTemporaryPath)

        '************* Open Package with Password **************
        Try
            Dim objUnZipper2 As New ICSharpCode.SharpZipLib.Zip.FastZip()
            ' The zip password is computed by modXML.Encoder from the aZPW entries joined with
            ' "2". The same FastZip instance and password serve all three extractions below.
            sTempZipPassword = modXML.Encoder(Join(aZPW.ToArray(), "2"), True, 0, True, True, False)
            objUnZipper2.Password = sTempZipPassword
            ' The third argument is a file-name filter, so this pass extracts only entries
            ' matching "ezp" into the temporary folder.
            objUnZipper2.ExtractZip(sFileName, sTemporaryPath, "ezp")
            Try
                Dim sPWFilesCreate() As String
                sPWFilesCreate = Directory.GetFiles(sTemporaryPath, "*.ezp")
                ' UBound is 0 only when exactly one matching file was extracted. No match gives -1
                ' and several give more, and in both cases the package is treated as having no
                ' edit password. The marker's file name, without extension, trimmed and
                ' upper-cased, holds the encoded password.
                If UBound(sPWFilesCreate) = 0 Then
                    sPWFromPackage = UCase(Trim(Path.GetFileNameWithoutExtension(sPWFilesCreate(0))))
                    iPWAttempts = 0
                    sPWTmp = ""
                    Do
                        ' The box is pre-filled with the previous entry, and after the first miss
                        ' its prompt switches to the retry text.
                        sPWTmp = InputBox("This FenreRel Quiz Package is password protected." & vbCrLf & vbCrLf & IIf(iPWAttempts = 0, "Please enter the password below to continue", "Invalid Password! Please try again."), "Please enter your password", sPWTmp)
                        ' InputBox returns an empty string both for Cancel and for an empty entry,
                        ' so either one abandons the load. It removes the temporary folder, clears
                        ' the status display and resets the form.
                        If sPWTmp = "" Then
                            Try
                                ' The folder is deleted only when its path contains the system
                                ' temp path, case-insensitively. The same guard appears at each
                                ' cleanup below.
                                If InStr(LCase(sTemporaryPath), LCase(Path.GetTempPath())) > 0 Then
                                    Directory.Delete(sTemporaryPath, True)
                                End If
                            Catch ex As Exception
                            End Try
                            ShowStatus("", False, True, True)
                            bLoadingQuestions = False

                            'Clean Up Everything
                            ResetAll()
                            Exit Sub
                        Else
                            ' The count goes up before the comparison, so the third wrong entry
                            ' reaches 3 and ends the load. The first and second misses only
                            ' re-prompt.
                            iPWAttempts = iPWAttempts + 1
                            ' The entry must equal the decoded marker name exactly, case included.
                            ' A match leaves the loop and the load goes on.
                            If (sPWTmp = Encoder(sPWFromPackage, True, 0, True, True, False)) Then
                                Exit Do
                            Else
                                If (iPWAttempts >= 3) Then
                                    MsgBox("Too many invalid password attempts! The selected Quiz Package will not be opened.", MsgBoxStyle.Exclamation, "Invalid Password!")
                                    Try
                                        If InStr(LCase(sTemporaryPath), LCase(Path.GetTempPath())) > 0 Then
                                            Directory.Delete(sTemporaryPath, True)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    ShowStatus("", False, True, True)
                                    bLoadingQuestions = False

                                    'Clean Up Everything
                                    ResetAll()
                                    Exit Sub
                                End If
                            End If
                        End If
                    Loop
                    ' Registered users get the decoded edit password copied into txtPW, with chkPW
                    ' ticked when it is not empty. Unregistered users get a note in sUpdateMessage
                    ' instead.
                    If bRegistered Then
                        txtPW.Text = Encoder(sPWFromPackage, True, 0, True, True, False)
                        If Len(txtPW.Text) > 0 Then
                            chkPW.Checked = True
                        End If
                    End If
                    If bRegistered = False Then
                        ' sUpdateMessage collects one tab-indented "- " line per feature, with
                        ' CRLF between lines. The first entry has no leading line break. After
                        ' loading it is passed to PleaseRegister.
                        sUpdateMessage = sUpdateMessage & IIf(sUpdateMessage <> "", vbCrLf & vbTab & "- ", vbTab & "- ") & "Package Password Protection for Edits"
                    End If
                End If
            Catch ex As Exception
            End Try

            '****** Check for User Password **************
            Try
                ' The user password is handled like the edit password but never prompted for. A
                ' single "ezu" marker only fills txtPWUse and ticks chkPWUse. Any failure here is
                ' ignored.
                objUnZipper2.ExtractZip(sFileName, sTemporaryPath, "ezu")
                Dim sPWFilesCreate() As String
                sPWFilesCreate = Directory.GetFiles(sTemporaryPath, "*.ezu")
                If UBound(sPWFilesCreate) = 0 Then
                    sPWFromPackage = UCase(Trim(Path.GetFileNameWithoutExtension(sPWFilesCreate(0))))
                    txtPWUse.Text = Encoder(sPWFromPackage, True, 0, True, True, False)
                    If Len(txtPWUse.Text) > 0 Then
                        chkPWUse.Checked = True
                    End If
                End If
            Catch ex As Exception
            End Try

            '****** Unzip the rest of the file **************
            objUnZipper2.ExtractZip(sFileName, sTemporaryPath, "")

            'Decide which file to use
            sFileName = sTemporaryPath & "eztester.eztest"
            ' The local sTemporaryPath shadows the form field of the same name. Storing it keeps
            ' the extraction folder known after this method ends, which matters because image
            ' paths are pointed into it further down.
            Me.sTemporaryPath = sTemporaryPath
            sQuestionFileName = sFileName

            'Read in the New Question File
            sQuestionFileReader = New StreamReader(sQuestionFileName)
            ' Reached only when the full extraction succeeded. From here the extracted question
            ' file replaces the package text as the content to decode.
            sQuestionRaw = sQuestionFileReader.ReadToEnd()
            sQuestionFileReader.Close()
        Catch ex As Exception
        End Try

        'Set Variables
        bIsNew = False

        'Decode It
        tmpInput = ""
        Dim bIsEncrypted As Boolean = False

        'Test to see if it's an encrypted quiz
        Dim aCorrectAnswersCheck As New ArrayList
        Dim aQuestionsCheck As New ArrayList
        Dim aDescriptionsCheck As New ArrayList
        Dim aAnswer1Check As New ArrayList
        Dim aAnswer2Check As New ArrayList
        Dim aAnswer3Check As New ArrayList
        Dim aAnswer4Check As New ArrayList
        Dim aAnswer5Check As New ArrayList
        Dim aAnswer6Check As New ArrayList
        Dim aImagesCheck As New ArrayList
        Dim aImages2Check As New ArrayList
        Dim aImages3Check As New ArrayList

        ' A question file starting with sPackagePrefix marks the format whose questions live in
        ' the serialized eztester.ezq table. The text file then carries only the settings.
        If sQuestionRaw.StartsWith(sPackagePrefix) Then
            bIsEncrypted = True

            'Read the binary data file
            If File.Exists(sTemporaryPath & "eztester.ezq") Then
                Dim aDataTable As New Hashtable

                ' Open file for reading
                Dim aFileStream As New FileStream(sTemporaryPath & "eztester.ezq", FileMode.Open)
                ' Construct a BinaryFormatter and use it to deserialize the data to the stream.
                Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                ' The binder limits which types the formatter will build. Any other type makes
                ' Deserialize throw, which the Catch below absorbs.
                formatter.Binder = New QuizDataBinder()

                ' A data file that can't be read leaves the table empty, and the package is
                ' then taken as invalid below.
                Try
                    aDataTable = CType(formatter.Deserialize(aFileStream), Hashtable)
                Catch ex As Exception
                Finally
                    ' Close the file.
                    aFileStream.Close()
                End Try

                ' A missing key gives Nothing, and CType of Nothing to ArrayList stays Nothing.
                ' Only aQuestionsCheck is tested later, at the validity check.
                aCorrectAnswersCheck = CType(aDataTable("aCorrectAnswers"), ArrayList)
                aQuestionsCheck = CType(aDataTable("aQuestions"), ArrayList)
                aDescriptionsCheck = CType(aDataTable("aDescriptions"), ArrayList)
                aAnswer1Check = CType(aDataTable("aAnswer1"), ArrayList)
                aAnswer2Check = CType(aDataTable("aAnswer2"), ArrayList)
                aAnswer3Check = CType(aDataTable("aAnswer3"), ArrayList)
                aAnswer4Check = CType(aDataTable("aAnswer4"), ArrayList)
                aAnswer5Check = CType(aDataTable("aAnswer5"), ArrayList)
                aAnswer6Check = CType(aDataTable("aAnswer6"), ArrayList)
                aImagesCheck = CType(aDataTable("aImages"), ArrayList)
                aImages2Check = CType(aDataTable("aImages2"), ArrayList)
                aImages3Check = CType(aDataTable("aImages3"), ArrayList)

            End If


        End If

        ' The decoded text must start with "tester:" to count as decoded. If the first attempt
        ' fails, it is repeated with the fifth Encoder argument set to False.
        tmpInput = modXML.Encoder(sQuestionRaw, True, 0, True, True, bIsEncrypted)

        If Mid(tmpInput, 1, Len("tester:")) <> "tester:" Then
            'I'm guessing it's not encrypted, so try to use a non-aes
            'encryption method
            tmpInput = modXML.Encoder(sQuestionRaw, True, 0, True, False, bIsEncrypted)
        End If

        ' On success only the first "tester:" is removed, since Replace is limited to one
        ' replacement. The rest is written to a new temp file, which becomes sFileName. If neither
        ' attempt succeeds, sFileName still names the undecoded file, which is then checked as
        ' plain text.
        If Mid(tmpInput, 1, Len("tester:")) = "tester:" Then
            'It was successfully decoded
            sQuestionRaw = Replace(tmpInput, "tester:", "", 1, 1)

            'Writing the temporary file, loading the old file
            sTempFileName = System.IO.Path.GetTempFileName()
            Dim tw As StreamWriter
            tw = New StreamWriter(sTempFileName)
            tw.WriteLine(sQuestionRaw)
            tw.Flush()
            tw.Close()
            sFileName = sTempFileName
        End If

        'Verify that the file is a valid question file
        Dim fValidEZQF As Boolean
        fValidEZQF = False
        ' Split on CRLF, this becomes a list of fragments, and the file passes as XML only if
        ' every fragment occurs somewhere in it, case-sensitively. The file is not parsed. For
        ' prefixed packages the question fragments are left out, because their questions come from
        ' the binary file.
        sVerifyRaw = "<?xml version=" & Chr(34) _
            & vbCrLf & "<sections>" _
            & vbCrLf & "<section name=" & Chr(34) _
            & vbCrLf & "<item key=" & Chr(34) _
            & vbCrLf & "value=" & Chr(34) _
            & vbCrLf & "/>" _
            & vbCrLf & "ezqt" _
            & vbCrLf & Chr(34) & "title" & Chr(34) _
            & vbCrLf & IIf(bIsEncrypted = False, "question" & vbCrLf & Chr(34) & "question1" & Chr(34) & vbCrLf & "" & Chr(34) & "answer1" & Chr(34) & vbCrLf & "" & Chr(34) & "answer2" & Chr(34) & vbCrLf, "") _
            & "</section>" _
            & vbCrLf & "</sections>"

        Dim sVerifyRaw2 As String
        ' This is the fallback for INI-style files. Because "[question2]" is one of the fragments,
        ' an INI file with only one question section fails the check.
        sVerifyRaw2 = "[ezqt]" & vbCrLf & "title=" & vbCrLf & "[question1]" & vbCrLf & "answer1=" & vbCrLf & "answer2=" & vbCrLf & "[question2]"
        Try
            Dim fValidEZQFReader As StreamReader
            Dim sValidEZQF As String
            Dim sVerifyArray() As String
            Dim sVerifyIndiv As String
            fValidEZQFReader = New StreamReader(sFileName)
            sValidEZQF = fValidEZQFReader.ReadToEnd()
            fValidEZQFReader.Close()

            sVerifyArray = Split(sVerifyRaw, vbCrLf, , CompareMethod.Binary)
            Dim bIsValidXML As Boolean
            bIsValidXML = True
            For Each sVerifyIndiv In sVerifyArray
                ' InStr returns 0 when the fragment is absent. One absent fragment is enough to
                ' fail. A read error leaves fValidEZQF False through the empty Catch.
                If InStr(sValidEZQF, sVerifyIndiv, CompareMethod.Binary) = 0 Then
                    bIsValidXML = False
                End If
            Next

            If bIsValidXML = False Then
                sVerifyArray = Split(sVerifyRaw2, vbCrLf, , CompareMethod.Binary)
                Dim bIsValidINI As Boolean
                bIsValidINI = True
                For Each sVerifyIndiv In sVerifyArray
                    If InStr(sValidEZQF, sVerifyIndiv, CompareMethod.Binary) = 0 Then
                        bIsValidINI = False
                    End If
                Next
                If bIsValidINI = True Then
                    fValidEZQF = True
                End If
            Else
                fValidEZQF = True
            End If

        Catch ex As Exception
        End Try

        If bIsEncrypted = True Then
            ' A prefixed package is also rejected when its data file is missing or yielded no
            ' aQuestions list. This covers a data file that could not be deserialized.
            If File.Exists(sTemporaryPath & "eztester.ezq") = False Or aQuestionsCheck Is Nothing Then
                fValidEZQF = False
            End If
        End If

        If fValidEZQF = False Then
            ShowStatus("", False, True, True)
            MsgBox("The FenreRel Quiz Package File You Selected Is Invalid!", MsgBoxStyle.Critical, "FenreRel Builder - Invalid File Selected!")
            Try
                ' sTempFileName is a form field, so the check for the temp path decides whether it
                ' is deleted.
                If InStr(LCase(sTempFileName), LCase(Path.GetTempPath())) > 0 Then
                    File.Delete(sTempFileName)
                End If
                If InStr(LCase(sTemporaryPath), LCase(Path.GetTempPath())) > 0 Then
                    Directory.Delete(sTemporaryPath, True)
                End If
            Catch ex As Exception
            End Try

            'Clean Up Everything
            ResetAll()
        Else

            'Loading time - Get the info from the quiz package
            Dim objReader As New modXML.IniFile(sFileName)

            'Check for file format version
            If Trim(objReader.GetString("ezqt", "version", "")) = "" Then
                ShowStatus("", False, True, True)
                ' A package with no version entry gets a Yes/No prompt. No deletes the decoded
                ' temp file and resets the form. Yes carries on loading.
                If MsgBox("Unable to detect FenreRel Quiz Package Version." & vbCrLf & vbCrLf & "FenreRel Builder may have trouble opening this Quiz Package." & vbCrLf & vbCrLf & "Continue loading Quiz Package? Select Yes to Continue or No to Cancel.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Continue Loading Quiz Package?") = MsgBoxResult.No Then
                    Try
                        If sTempFileName <> "" Then File.Delete(sTempFileName)
                    Catch ex As Exception
                    End Try

                    'Clean Up Everything
                    ResetAll()
                    Exit Sub
                End If
            Else
                Try
                    Dim tmpVersionCheck As String
                    ' Dots are removed only to screen out non-numeric text, so "1.2.3" becomes
                    ' "123" and passes. The real comparison below uses System.Version on the
                    ' untouched string.
                    tmpVersionCheck = Replace(Trim(objReader.GetString("ezqt", "version", "")), ".", "")
                    If IsNumeric(tmpVersionCheck) = True Then
                        ' A stored version that is not newer than sPackageCurrentVersion loads
                        ' without a prompt. A newer one asks before continuing.
                        If New Version(Trim(objReader.GetString("ezqt", "version", ""))) <= New Version(sPackageCurrentVersion) Then
                            'OK
                        Else
                            ShowStatus("", False, True, True)
                            If MsgBox("FenreRel Builder may have trouble opening this Quiz Package since the version is newer than the expected " & sPackageCurrentVersion & "." & vbCrLf & vbCrLf & "Continue loading Quiz Package? Select Yes to Continue or No to Cancel.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Continue Loading Quiz Package?") = MsgBoxResult.No Then
                                Try
                                    If sTempFileName <> "" Then File.Delete(sTempFileName)
                                Catch ex As Exception
                                End Try

                                'Clean Up Everything
                                ResetAll()
                                Exit Sub
                            End If
                        End If
                    Else
                        ShowStatus("", False, True, True)
                        If MsgBox("Unable to detect FenreRel Quiz Package Version." & vbCrLf & vbCrLf & "FenreRel Builder may have trouble opening this Quiz Package." & vbCrLf & vbCrLf & "Continue loading Quiz Package? Select Yes to Continue or No to Cancel.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Continue Loading Quiz Package?") = MsgBoxResult.No Then
                            Try
                                If sTempFileName <> "" Then File.Delete(sTempFileName)
                            Catch ex As Exception
                            End Try

                            'Clean Up Everything
                            ResetAll()
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    ' New Version throws for strings such as "5" or "1..2", which pass the numeric
                    ' screen but are not valid versions. Those cases end here with the same prompt
                    ' as a missing version.
                    ShowStatus("", False, True, True)
                    If MsgBox("Unable to detect FenreRel Quiz Package Version." & vbCrLf & vbCrLf & "FenreRel Builder may have trouble opening this Quiz Package." & vbCrLf & vbCrLf & "Continue loading Quiz Package? Select Yes to Continue or No to Cancel.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Continue Loading Quiz Package?") = MsgBoxResult.No Then
                        Try
                            If sTempFileName <> "" Then File.Delete(sTempFileName)
                        Catch ex2 As Exception
                        End Try

                        'Clean Up Everything
                        ResetAll()
                        Exit Sub
                    End If
                End Try
            End If

            Dim sOriginalGUID As String = ""

            ' A stored ID of exactly 36 characters is kept unless a new one was requested. Any
            ' other length, or bGenerateNewGUID, creates a fresh ID.
            If Len(Trim(objReader.GetString("ezqt", "guid", ""))) = 36 And bGenerateNewGUID = False Then
                sGUID = Trim(objReader.GetString("ezqt", "guid", ""))
                Dim sTmpGUIDRevertUponError As String
                sTmpGUIDRevertUponError = sGUID

                Try

                    Dim sTmpGUID As String
                    sTmpGUID = ""
                    Dim sTmpGUIDSuffix As String
                    ' The suffix is "_" followed by the running product version with its dots
                    ' removed. An ID is 32 characters plus this suffix.
                    sTmpGUIDSuffix = "_" & Replace(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion, ".", "")

                    ' An ID from another product version keeps its first 32 characters and gets
                    ' the current suffix. The result is used only if it is still 36 characters,
                    ' which holds when the version has three digits once the dots are gone: 32 + 1
                    ' + 3.
                    If sGUID.EndsWith(sTmpGUIDSuffix) = False Then
                        sTmpGUID = sGUID.Substring(0, 32) & sTmpGUIDSuffix
                        If Len(sTmpGUID) = 36 Then
                            sGUID = sTmpGUID
                        End If
                    End If

                Catch ex As Exception
                    ' Any failure, such as an ID shorter than 32 characters before the suffix,
                    ' restores the ID exactly as read.
                    sGUID = sTmpGUIDRevertUponError
                End Try

            Else
                If bGenerateNewGUID = True Then
                    sOriginalGUID = Trim(objReader.GetString("ezqt", "guid", ""))
                End If
                ' A new GUID upper-cased without hyphens is 32 characters, followed by the same
                ' version suffix. Its length is not checked here.
                sGUID = Replace(UCase((System.Guid.NewGuid()).ToString()), "-", "") & "_" & Replace(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion, ".", "")
            End If

            'Base Properties
            txtTitle.Text = objReader.GetString("quiz", "title", "")
            txtQuizDescription.Text = objReader.GetString("quiz", "description", "")
            ' Val of non-numeric text is 0, and Int drops the fraction, so "45.7" becomes 45. A
            ' missing entry falls back to "0".
            iTimeLimit = CType(Int(Val(objReader.GetString("quiz", "time", "0"))), Integer)
            iPassMark = CType(Int(Val(objReader.GetString("quiz", "pass", "0"))), Integer)

            'Email Properties
            If LCase(Trim(objReader.GetString("quiz", "emailresults", ""))) = "yes" Then
                cbEmail.Checked = True
                txtEmail.Text = objReader.GetString("quiz", "emailto", "")
                txtSMTP.Text = objReader.GetString("quiz", "smtpserver", "")
                txtUser.Text = objReader.GetString("quiz", "smtpuser", "")
                txtPass.Text = objReader.GetString("quiz", "smtppass", "")
                If bRegistered = False Then
                    sUpdateMessage = sUpdateMessage & IIf(sUpdateMessage <> "", vbCrLf & vbTab & "- ", vbTab & "- ") & "Sending results via e-mail"
                End If
            End If

            'Upload Properties
            If objReader.GetString("ezqt", "upload", "no") = "yes" Then
                If bRegistered = False Then
                    sUpdateMessage = sUpdateMessage & IIf(sUpdateMessage <> "", vbCrLf & vbTab & "- ", vbTab & "- ") & "Uploading results to resultsportal.example"
                    chkUpload.Checked = True
                End If
                If objReader.GetString("ezqt", "authuser", "") <> "" Then
                    If Trim(objReader.GetString("ezqt", "authkey", "")) <> "" Then
                        Dim tmpKey As String = Trim(objReader.GetString("ezqt", "authkey", "Unknown"))
                        If Len(tmpKey) = 32 Then
                            If bRegistered = True Then
                                chkUpload.Checked = True
                            End If
                        End If
                    End If
                End If
            End If

            'Set initial display values
            If iTimeLimit >= 0 And iTimeLimit <= 100 Then
                numTimeout.Value = iTimeLimit
            End If
            If iPassMark >= 0 And iPassMark <= 100 Then
                numScore.Value = iPassMark
            End If

            ' The box is ticked only when "back" is "no", so a ticked cbBack stands for a stored
            ' "no". A missing entry defaults to "yes" and leaves it unticked.
            If LCase(Trim(objReader.GetString("quiz", "back", "yes"))) = "no" Then
                cbBack.Checked = True
            Else
                cbBack.Checked = False
            End If

            'Set initial display values
            If LCase(Trim(objReader.GetString("quiz", "alphalist", "no"))) = "yes" Then
                chkAlphaList.Checked = True
            Else
                chkAlphaList.Checked = False
            End If

            Dim tmpNumeric As Decimal

            Dim sTmpAttemptLimit As String
            If LCase(Trim(objReader.GetString("quiz", "limitattempts", "no"))) = "yes" Then
                chkCompleteAttempts.Checked = True
                sTmpAttemptLimit = Trim(objReader.GetString("quiz", "attemptlimit", "0"))
                ' The attempt limit is clamped into the control's range, so a value above Maximum
                ' becomes Maximum. Non-numeric text falls back to Minimum. Decimal.ToString turns
                ' the bound back into text for the final Val.
                If IsNumeric(sTmpAttemptLimit) = True Then
                    If Val(sTmpAttemptLimit) < numCompleteAttempts.Minimum Then
                        tmpNumeric = numCompleteAttempts.Minimum
                        sTmpAttemptLimit = tmpNumeric.ToString()
                    End If
                    If Val(sTmpAttemptLimit) > numCompleteAttempts.Maximum Then
                        tmpNumeric = numCompleteAttempts.Maximum
                        sTmpAttemptLimit = tmpNumeric.ToString()
                    End If
                Else
                    tmpNumeric = numCompleteAttempts.Minimum
                    sTmpAttemptLimit = tmpNumeric.ToString()
                End If
                numCompleteAttempts.Value = Val(sTmpAttemptLimit)
            End If


            Dim fStartsWithTF As Boolean
            Dim fPossiblyTF As Boolean
            fStartsWithTF = False
            fPossiblyTF = False
            Dim r As Object
            ' Questions fill slots 1 to 3000 of the arrays, and the first blank question ends the
            ' loop. A gap therefore hides every later question.
            For r = 1 To 3000
                'Load the questions
                If bIsEncrypted Then
                    ' The serialized lists are read at the same 1-based index, so each list's
                    ' element 0 is never read.
                    If Trim(CStr(aQuestionsCheck(r))) = "" Then
                        Exit For
                    End If
                    aQuestions(r) = CStr(aQuestionsCheck(r))
                    aDescriptions(r) = CStr(aDescriptionsCheck(r))
                    aAnswer1(r) = CStr(aAnswer1Check(r))
                    aAnswer2(r) = CStr(aAnswer2Check(r))
                    aAnswer3(r) = CStr(aAnswer3Check(r))
                    aAnswer4(r) = CStr(aAnswer4Check(r))
                    aAnswer5(r) = CStr(aAnswer5Check(r))
                    aAnswer6(r) = CStr(aAnswer6Check(r))
                    aCorrectAnswers(r) = CInt(aCorrectAnswersCheck(r))
                    ' For unregistered users, any non-blank answer 4, 5 or 6 in any question sets
                    ' the flag once. SuperTrim decides what counts as blank.
                    If fStartsWithTF = False And bRegistered = False Then
                        If SuperTrim(CStr(aAnswer4Check(r))) <> "" Or SuperTrim(CStr(aAnswer5Check(r))) <> "" Or SuperTrim(CStr(aAnswer6Check(r))) <> "" Then
                            fStartsWithTF = True
                        End If
                    End If
                    aImages(r) = CStr(aImagesCheck(r))

                    aImages2(r) = CStr(aImages2Check(r))
                    aImages3(r) = CStr(aImages3Check(r))
                    'Update Notification
                    If bRegistered = False Then
                        If Trim(aImages2(r)) <> "" Then
                            fPossiblyTF = True
                        End If
                        If Trim(aImages3(r)) <> "" Then
                            fPossiblyTF = True
                        End If
                    End If
                Else

                    If Trim(objReader.GetString("question" & r, "question", "")) = "" Then
                        Exit For
                    End If

                    'Load the questions
                    aQuestions(r) = objReader.GetString("question" & r, "question", "")
                    aDescriptions(r) = objReader.GetString("question" & r, "correctdescription", "")
                    aAnswer1(r) = objReader.GetString("question" & r, "answer1", "")
                    aAnswer2(r) = objReader.GetString("question" & r, "answer2", "")
                    aAnswer3(r) = objReader.GetString("question" & r, "answer3", "")
                    aAnswer4(r) = objReader.GetString("question" & r, "answer4", "")
                    aAnswer5(r) = objReader.GetString("question" & r, "answer5", "")
                    aAnswer6(r) = objReader.GetString("question" & r, "answer6", "")
                    If fStartsWithTF = False And bRegistered = False Then
                        If SuperTrim(aAnswer4(r)) <> "" Or SuperTrim(aAnswer5(r)) <> "" Or SuperTrim(aAnswer6(r)) <> "" Then
                            fStartsWithTF = True
                        End If
                    End If
                    Dim sTempCorrect As String
                    sTempCorrect = objReader.GetString("question" & r, "correct", "")
                    ' In the INI form, a correct answer that is non-numeric or outside 0 to 6 is
                    ' stored as 0. The serialized form converts aCorrectAnswersCheck with CInt and
                    ' no range check.
                    If IsNumeric(sTempCorrect) = False Then sTempCorrect = "0"
                    If Val(sTempCorrect) < 0 Or Val(sTempCorrect) > 6 Then sTempCorrect = "0"
                    aCorrectAnswers(r) = CInt(Val(sTempCorrect))
                    aImages(r) = objReader.GetString("question" & r, "image", "")

                    aImages2(r) = objReader.GetString("question" & r, "image2", "")
                    aImages3(r) = objReader.GetString("question" & r, "image3", "")
                    'Update Notification
                    If bRegistered = False Then
                        If Trim(aImages2(r)) <> "" Then
                            fPossiblyTF = True
                        End If
                        If Trim(aImages3(r)) <> "" Then
                            fPossiblyTF = True
                        End If
                    End If

                End If

                If Trim(aImages(r)) <> "" Then
                    ' An image path that does not exist as written is taken as relative to the
                    ' extraction folder, so "pic.png" becomes the temporary folder path plus
                    ' "pic.png". This is why the folder outlives the load.
                    If File.Exists(Trim(aImages(r))) = False Then
                        aImages(r) = sTemporaryPath & Trim(aImages(r))
                    End If
                End If
                If Trim(aImages2(r)) <> "" Then
                    If File.Exists(Trim(aImages2(r))) = False Then
                        aImages2(r) = sTemporaryPath & Trim(aImages2(r))
                    End If
                End If
                If Trim(aImages3(r)) <> "" Then
                    If File.Exists(Trim(aImages3(r))) = False Then
                        aImages3(r) = sTemporaryPath & Trim(aImages3(r))
                    End If
                End If

                'Increment The Total Questions
                iTotalQuestions = iTotalQuestions + 1
            Next

            If LCase(Trim(objReader.GetString("quiz", "randomized", "no"))) = "yes" Then
                Dim sTempMax As String
                chkRandomize.Checked = True
                sTempMax = Trim(objReader.GetString("quiz", "maxquestions", "-1"))
                ' Max questions is raised to the control's Minimum if below it and then lowered to
                ' the question count if above that. Non-numeric text takes Minimum directly.
                If IsNumeric(sTempMax) Then

                    If Val(sTempMax) < numMaxQuestions.Minimum.ToString Then
                        sTempMax = numMaxQuestions.Minimum.ToString
                    End If
                    If Val(sTempMax) > iTotalQuestions Then 'If greater than number of questions, make = to number of questions
                        sTempMax = iTotalQuestions.ToString
                    End If
                Else
                    sTempMax = numMaxQuestions.Minimum.ToString
                End If

                Try
                    'Manage the max questions settings
                    numMaxQuestions.Maximum = iTotalQuestions
                    If iTotalQuestions < Val(sTempMax) Then
                        numMaxQuestions.Maximum = 3000
                    End If
                    numMaxQuestions.Value = Val(sTempMax)
                Catch
                End Try
            End If

            If bRegistered = False Then
                If fStartsWithTF = True Then
                    sUpdateMessage = sUpdateMessage & IIf(sUpdateMessage <> "", vbCrLf & vbTab & "- ", vbTab & "- ") & "4 or more answers per question"
                End If
                If fPossiblyTF = True Then
                    sUpdateMessage = sUpdateMessage & IIf(sUpdateMessage <> "", vbCrLf & vbTab & "- ", vbTab & "- ") & "2 or more images per question"
                End If
                If sUpdateMessage <> "" Then
                    'Update/Reset Status Display
                    bLoadingQuestions = False
                    PleaseRegister(sUpdateMessage, True, "")
                    bLoadingQuestions = True

                End If
            End If

            'Add to the MRU
            ManageMRU(sFileNameToUse, True)

            'LastOpenedFile Field
            sLastOpenedFile = sFileNameToUse

            'Set the cursor to the first question
            iCurrentQuestion = 0
            ' iCurrentQuestion is zeroed first, so LoadQuestion(1) starts from a known position
            ' before the delete button is set.
            LoadQuestion(1)
            btnDelete.Enabled = True

            'Only Allow Them To Delete One Question
            If iCurrentQuestion = iTotalQuestions Or iTotalQuestions < 0 Then
                btnDelete.Enabled = False
            Else
                btnDelete.Enabled = True
            End If

            'Delete Temp. File
            Try
                ' Only the decoded copy is removed. The extraction folder stays because image
                ' paths may point into it.
                File.Delete(sTempFileName)
            Catch ex As Exception
            End Try

            'Status Stuff
            Try
                ShowStatus("", False, True, True)
            Catch ex As Exception
            End Try

            'Update Menu
            UpdateMenus()

            'Set Variables
            bLoadingQuestions = False
            bIsChanged = False

            ' Only the first 32 characters of each ID are shown, dropping the version suffix. The
            ' quiz is then marked changed, so the new ID counts as unsaved until the package is
            ' saved.
            If bGenerateNewGUID Then
                MsgBox("""" & sFileNameToUse & """" & vbCrLf & vbCrLf & "A new Quiz ID has been generated for the selected quiz package!" & vbCrLf & vbCrLf & vbTab & "Old Quiz ID: " & If(sOriginalGUID.Length > 32, sOriginalGUID.Substring(0, 32), sOriginalGUID) & vbCrLf & vbTab & "New Quiz ID: " & If(sGUID.Length > 32, sGUID.Substring(0, 32), sGUID) & vbCrLf & vbCrLf & "If this was a mistake simply start a new quiz package or open another quiz package without saving this one.", MsgBoxStyle.Information)
                bIsChanged = True
            End If

            ToggleSaveStatus(bIsChanged)

        End If

    End Sub

#End Region

    'Only lets the quiz data types through when reading a package's data file
    Private Class QuizDataBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' assemblyName is ignored and the type is matched by its full name only. Hashtable and
        ''' ArrayList are accepted directly. Otherwise Type.GetType resolves the name without
        ''' throwing, and only primitives, String and Decimal are returned. Every other name,
        ''' including one that cannot be resolved, throws SerializationException. LoadQuestions
        ''' catches that, which leaves the data table empty and the package invalid.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(Hashtable).FullName Then Return GetType(Hashtable)
            If typeName = GetType(ArrayList).FullName Then Return GetType(ArrayList)
            Dim tAllowed As Type = Type.GetType(typeName, False)
            If tAllowed IsNot Nothing AndAlso (tAllowed.IsPrimitive OrElse tAllowed Is GetType(String) OrElse tAllowed Is GetType(Decimal)) Then
                Return tAllowed
            End If
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in quiz data: " & typeName)
        End Function
    End Class

End Class
