' Loads a quiz package chosen by the user into the form's question arrays, labels and option
' fields, and returns whether the load succeeded. The package is first opened as a
' password-protected zip and extracted into a fresh temporary directory. When the text starts with
' sPackagePrefix, the question lists come from a binary table in eztester.ezq, read through
' QuizPackageBinder. The settings text is decoded into a temporary file, checked for marker
' fragments, and read through IniFile for version, trial limits, attempt limit, password, upload,
' email and layout options. Questions are then copied in order, or shuffled and optionally capped,
' into the form-level arrays.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " LoadQuestions() "
    ''' <summary>
    ''' sFileName is reassigned during the method, first to the extracted eztester.eztest and then
    ''' to the decoded temporary file, while sPackageFileName keeps the path the caller passed so
    ''' cleanup can tell them apart. Rejections before the version check return False directly;
    ''' later rejections jump to the results label.
    ''' </summary>
    Public Function LoadQuestions(ByVal sFileName As String) As Boolean

        Dim bIsValid As Boolean
        Dim iPosition As Integer
        Dim arQuestions As ArrayList, arAnswer1 As ArrayList, arAnswer2 As ArrayList, arAnswer3 As ArrayList, arAnswer4 As ArrayList, arAnswer5 As ArrayList, arAnswer6 As ArrayList
        Dim sQUESTIONS() As String, sANSWER1() As String, sANSWER2() As String, sANSWER3() As String, sANSWER4() As String, sANSWER5() As String, sANSWER6() As String
        Dim iCORRECT() As Integer, sCORRECTDESC() As String, sIMAGE() As String
        Dim iCORRECTTEMP() As Integer
        Dim sIMAGE2() As String, sIMAGE3() As String
        Dim iCounter As Integer, iQuestion As Integer
        Dim arCorrectAnswers As ArrayList, arDescriptions As ArrayList, arImages As ArrayList, arImages2 As ArrayList, arImages3 As ArrayList
        Dim bFoundAdditionalAnswers As Boolean
        Dim bFoundAdditionalImages As Boolean
        Dim sPackageFileName As String = sFileName
        Dim oIniFile As IniFile
        Dim bResult As Boolean

        '// Do not try and fool with testers that have been cancelled.
        bShownStatus = False
        ' These flags and texts are rebuilt from the package during this load, so they are cleared
        ' first to keep values from a previously loaded package out of the new one.
        bUnregistered = False
        sAuthor = ""
        sLimitations = ""

        ' DoEvents lets the form repaint the status before the extraction below blocks the UI
        ' thread.
        ShowStatus("Loading Quiz Package", True, True, True, False)
        System.Windows.Forms.Application.DoEvents()

        Dim sIniFileData As String

        ' The raw file is read before extraction, so if the file is not a zip archive sIniFileData
        ' still holds the original package text for the decoding step.
        Dim strReader As New StreamReader(sFileName)
        sIniFileData = strReader.ReadToEnd
        strReader.Close()

        Dim sTempLocation As String

        ' GetTempFileName creates a uniquely named empty file; deleting it and reusing its name as
        ' a directory gives a unique extraction folder. The trailing backslash lets later code
        ' append file names directly, as in sTempLocation & "eztester.ezq".
        sTempLocation = Path.GetTempFileName
        File.Delete(sTempLocation)
        sTempLocation = sTempLocation & "\"
        Directory.CreateDirectory(sTempLocation)

        Try

            ' A file that is not a zip archive makes this constructor throw, and the Catch below
            ' leaves sIniFileData and sFileName as the raw package, so plain-text packages
            ' continue to the decoding step.
            Dim zf As ICSharpCode.SharpZipLib.Zip.ZipFile = New ICSharpCode.SharpZipLib.Zip.ZipFile(sFileName)
            Try
                ' The archive password is built by passing a fixed string through Encoder twice.
                ' If it does not match the password the package was built with, reading an
                ' encrypted entry fails and control reaches the Catch below.
                zf.Password = Encoder(Encoder("2ZPW_PART_032ZPW_PART_0622ZPW_PART_082ZPW_PART_102ZPW_PART_112ZPW_PART_1222ZPW_PART_142ZPW_PART_172ZPW_PART_182ZPW_PART_1922ZPW_PART_242ZPW_PART_27", False, 0, True, True, False), True, 0, True, True, False)
                ' The root is normalised with GetFullPath so it has the same form as the combined
                ' target paths it is compared against.
                Dim sExtractRoot As String = Path.GetFullPath(sTempLocation)
                For Each zEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry In zf
                    Dim sTarget As String = Path.GetFullPath(Path.Combine(sExtractRoot, zEntry.Name))
                    ' An entry whose resolved path lands outside the extraction root, for example
                    ' a name like "..\x.txt", is skipped instead of written.
                    If Not sTarget.StartsWith(sExtractRoot, StringComparison.OrdinalIgnoreCase) Then
                        Continue For
                    End If
                    If zEntry.IsDirectory Then
                        Directory.CreateDirectory(sTarget)
                    ElseIf zEntry.IsFile Then
                        ' The parent folder is created for every file, because an archive need not
                        ' list a directory entry before the files inside it.
                        Directory.CreateDirectory(Path.GetDirectoryName(sTarget))
                        Using zInput As Stream = zf.GetInputStream(zEntry)
                            Using zOutput As FileStream = File.Create(sTarget)
                                zInput.CopyTo(zOutput)
                            End Using
                        End Using
                    End If
                Next
            Finally
                ' The Finally closes the archive whether or not extraction threw, so its file
                ' handle is released before the outer Catch runs.
                zf.Close()
            End Try
            Me.Cursor = Cursors.Default

            ' After a successful extraction the settings text comes from eztester.eztest inside
            ' the temporary folder. Its folder and path are kept in form fields so the extracted
            ' files can be found after this method returns.
            sFileName = sTempLocation & "eztester.eztest"
            sTemporaryPath = sTempLocation

            sQuestionFileName = sFileName

            Dim stReader As New StreamReader(sQuestionFileName)
            sIniFileData = stReader.ReadToEnd
            stReader.Close()

        Catch ex As Exception

            ' The status is cleared and loading goes on with whatever sIniFileData last held,
            ' normally the raw package text, so old unzipped packages still reach validation.
            ShowStatus("", False, True, True, False)

        End Try

        Dim sThisData As String = ""
        Dim sIniData As String
        Dim bIsZipped As Boolean = False

        ' Empty lists are created first so that packages without the binary table still have
        ' non-null lists. The zipped branch replaces them from the table.
        arCorrectAnswers = New ArrayList
        arQuestions = New ArrayList
        arDescriptions = New ArrayList
        arAnswer1 = New ArrayList
        arAnswer2 = New ArrayList
        arAnswer3 = New ArrayList
        arAnswer4 = New ArrayList
        arAnswer5 = New ArrayList
        arAnswer6 = New ArrayList
        arImages = New ArrayList
        arImages2 = New ArrayList
        arImages3 = New ArrayList

        ' Only text beginning with sPackagePrefix is treated as the zipped format. bIsZipped also
        ' changes how Encoder is called and which marker fragments validation requires.
        If sIniFileData.StartsWith(sPackagePrefix) Then

            bIsZipped = True

            If File.Exists(sTempLocation & "eztester.ezq") Then

                ' If deserialization throws, htQuizData stays this empty table, every Item lookup
                ' below returns Nothing, and arQuestions being Nothing causes the zipped-package
                ' check further down to reject the file.
                Dim htQuizData As New Hashtable
                Dim oReadStream As New FileStream(sTempLocation & "eztester.ezq", FileMode.Open)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                ' The binder limits which types the table may contain. Any other type makes
                ' Deserialize throw, and a table that can't be read is left empty, so the package
                ' is then taken as invalid below.
                formatter.Binder = New QuizPackageBinder()
                Try
                    htQuizData = formatter.Deserialize(oReadStream)
                Catch ex As Exception
                Finally
                    ' The stream is closed in the Finally, whether or not deserialization threw.
                    oReadStream.Close()
                End Try

                ' These keys must match the ones stored when the package was built. A missing key
                ' yields Nothing for that list.
                arCorrectAnswers = htQuizData.Item("aCorrectAnswers")
                arQuestions = htQuizData.Item("aQuestions")
                arDescriptions = htQuizData.Item("aDescriptions")
                arAnswer1 = htQuizData.Item("aAnswer1")
                arAnswer2 = htQuizData.Item("aAnswer2")
                arAnswer3 = htQuizData.Item("aAnswer3")
                arAnswer4 = htQuizData.Item("aAnswer4")
                arAnswer5 = htQuizData.Item("aAnswer5")
                arAnswer6 = htQuizData.Item("aAnswer6")
                arImages = htQuizData.Item("aImages")
                arImages2 = htQuizData.Item("aImages2")
                arImages3 = htQuizData.Item("aImages3")

            End If

        End If

        ' Two variants of Encoder are tried on the text, and the one whose output begins with the
        ' marker "tester:" is used. If neither does, sIniFileData and sFileName stay as they were,
        ' and validation below checks the undecoded file.
        sThisData = Encoder(sIniFileData, True, 0, True, True, bIsZipped)

        If Not Mid(sThisData, 1, Len("tester:")) = "tester:" Then
            sThisData = Encoder(sIniFileData, True, 0, True, False, bIsZipped)
        End If

        If Mid(sThisData, 1, Len("tester:")) = "tester:" Then
            ' A count of 1 strips only the leading marker, so any later "tester:" inside the
            ' content is kept.
            sIniFileData = Replace(sThisData, "tester:", "", , 1)
            ' The decoded text is written to its own temporary file because IniFile reads from a
            ' path. sFileName is redirected to it, and it is deleted near the end of a successful
            ' load.
            sTempFileName = Path.GetTempFileName
            Dim swWriter As New StreamWriter(sTempFileName)
            swWriter.WriteLine(sIniFileData)
            swWriter.Flush()
            swWriter.Close()
            sFileName = sTempFileName
        End If

        bIsValid = False

        ' These fragments must each appear somewhere in a decoded XML-style package; InStr only
        ' tests presence, not structure or order. For zipped packages the question and answer
        ' fragments are left out, because their questions come from the binary table.
        sIniData = "<?xml version=" & Chr(34) & vbNewLine & _
                   "<sections>" & vbNewLine & _
                   "<section name=" & Chr(34) & vbNewLine & _
                   "<item key=" & Chr(34) & vbNewLine & _
                   "value=" & Chr(34) & vbNewLine & _
                   "/>" & vbNewLine & _
                   "ezqt" & vbNewLine & _
                   Chr(34) & "title" & Chr(34) & vbNewLine & _
                   IIf(bIsZipped = False, "question" & vbNewLine & _
                   Chr(34) & "question1" & Chr(34) & vbNewLine & _
                   Chr(34) & "answer1" & Chr(34) & vbNewLine & _
                   Chr(34) & "answer2" & Chr(34) & vbNewLine, "") & _
                   "</section>" & vbNewLine & _
                   "</sections>"

        ' Fallback fragments for the older INI layout. Because "[question2]" is among them, an INI
        ' package with only one question fails this check.
        Dim sOldIniData As String = "[ezqt]" & vbNewLine & _
                                    "title=" & vbNewLine & _
                                    "[question1]" & vbNewLine & _
                                    "answer1=" & vbNewLine & _
                                    "answer2=" & vbNewLine & _
                                    "[question2]"

        Try

            Dim srTest As New StreamReader(sFileName)
            Dim sFileContent As String = srTest.ReadToEnd()
            srTest.Close()

            ' Every fragment must be found: a single miss sets bGoodFile to False, and then the
            ' older fragment set gets the same all-or-nothing test.
            Dim sLines() As String = Split(sIniData, vbNewLine)
            Dim bGoodFile As Boolean = True
            Dim sLineToCheck As String

            For Each sLineToCheck In sLines
                If InStr(sFileContent, sLineToCheck) = 0 Then
                    bGoodFile = False
                End If
            Next

            If bGoodFile = False Then

                Dim sOldLines() As String = Split(sOldIniData, vbNewLine)
                Dim bOldGoodFile As Boolean = True
                Dim sOldLineToCheck As String

                For Each sOldLineToCheck In sOldLines
                    If InStr(sFileContent, sOldLineToCheck) = 0 Then
                        bOldGoodFile = False
                    End If
                Next

                ' Either fragment set passing is enough to mark the package valid.
                If bOldGoodFile = True Then
                    bIsValid = True
                End If

            Else
                bIsValid = True
            End If

        Catch exErrorTestProcessingInitFile As Exception

        End Try

        '// If the program is trying to load a pre-version 1.0.0.0 package, won't have the internal db
        If bIsZipped = True Then

            ' A zipped package without a readable eztester.ezq table is rejected even when the
            ' text checks passed.
            If Not File.Exists(sTempLocation & "eztester.ezq") Or arQuestions Is Nothing Then
                ' A zipped package without a readable eztester.ezq table is rejected even if the
                ' text checks passed.
                bIsValid = False
            End If

        End If

        '// If not a FenreRel Quiz Package
        If bIsValid = False Then

            '// Inform the user of the file being invalid.
            HideEverything()
            ShowStatus("", False, True, True, False)
            MsgBox("The FenreRel Quiz Package File You Selected Is Invalid!", MsgBoxStyle.Critical, "FenreRel - Invalid File Selected!")
            Try
                ' The folder is removed only when a decoded or extracted file replaced the
                ' original path and the folder lies under the system temp path (compared
                ' case-insensitively), so a path outside temp is never deleted.
                If sFileName <> sPackageFileName And InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                    Directory.Delete(sTempLocation, True)
                End If

            Catch ex As Exception
            End Try

            Return False

        End If

        ' From here on, all settings are read from sFileName, which is either the decoded
        ' temporary file or, when decoding did not apply, the original package.
        oIniFile = New IniFile(sFileName)
        '// Keeps track of the version for this quiz package, if it can not determine the 
        '// package version an error will occur, the user will be prompted if they want
        '// to continue loading the file or cancel.
        sQuizPackageVersion = Trim(oIniFile.GetString("ezqt", "version", ""))

        ' An empty version string prompts the user; answering Yes continues loading with
        ' sQuizPackageVersion left empty.
        If sQuizPackageVersion = "" Then

            ShowStatus("", False, True, True, False)
            If MsgBox("Unable to detect FenreRel Quiz Package Version." & vbNewLine & vbNewLine & _
                      "FenreRel may have trouble opening this Quiz Package." & vbNewLine & vbNewLine & _
                      "Continue loading Quiz Package?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "FenreRel - Continue Loading Quiz Package?") = MsgBoxResult.No Then

                '// Clean out temporary files.
                Try
                    If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                        Directory.Delete(sTempLocation, True)
                    End If
                Catch ex As Exception
                End Try

                Return False

            End If

        Else

            Try

                ' Without the dots the version must be a number. It is compared part by part with
                ' the current version, so "1.1" is newer than "1.0.3" and "1.0.10" newer than "1.0.9".
                Dim sVersion As String = Replace(sQuizPackageVersion, ".", "")

                If IsNumeric(sVersion) Then

                    ' The Version constructor needs two to four numeric parts. A single-part
                    ' version such as "3" passes IsNumeric but throws here, and the Catch treats
                    ' it like an undetectable version. Text such as "1.2a" becomes "12a", fails
                    ' IsNumeric and takes the Else branch.
                    If New Version(sQuizPackageVersion) > New Version(sPackageCurrentVersion) Then

                        ShowStatus("", False, True, True, False)
                        If MsgBox("FenreRel may have trouble opening this Quiz Package since the version is newer than the expected " & sPackageCurrentVersion & "." & vbNewLine & vbNewLine & _
                                  "Continue loading Quiz Package?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "FenreRel - Continue Loading Quiz Package?") = MsgBoxResult.No Then

                            '// Clean out temporary files
                            Try
                                If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                                    Directory.Delete(sTempLocation, True)
                                End If
                            Catch ex As Exception
                            End Try

                            bResult = False
                            ' The results label returns bResult, set to False just above, so none
                            ' of the remaining settings are applied.
                            GoTo results

                        End If

                    End If

                Else

                    ShowStatus("", False, True, True, False)
                    If MsgBox("Unable to detect FenreRel Quiz Package Version." & vbNewLine & vbNewLine & _
                              "FenreRel may have trouble opening this Quiz Package." & vbNewLine & vbNewLine & _
                              "Continue loading Quiz Package?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "FenreRel - Continue Loading Quiz Package?") = MsgBoxResult.No Then

                        '// Clean out temporary files.
                        Try
                            If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                                Directory.Delete(sTempLocation, True)
                            End If
                        Catch ex As Exception
                        End Try

                        bResult = False
                        GoTo results

                    End If

                End If

            Catch ex As Exception

                ShowStatus("", False, True, True, False)
                If MsgBox("Unable to detect FenreRel Quiz Package Version." & vbNewLine & vbNewLine & _
                          "FenreRel may have trouble opening this Quiz Package." & vbNewLine & vbNewLine & _
                          "Continue loading Quiz Package?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "FenreRel - Continue Loading Quiz Package?") = MsgBoxResult.No Then

                    '// Clean out temporary files.
                    Try
                        If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                            Directory.Delete(sTempLocation, True)
                        End If
                    Catch exerror As Exception
                    End Try

                    bResult = False
                    GoTo results

                End If

            End Try

        End If

        ' Only unzipped packages must have text under question1/question; zipped packages take
        ' their questions from the binary table.
        If Trim(oIniFile.GetString("question1", "question", "")) = "" And Not bIsZipped = True Then

            '// Inform the user of the file being invalid.
            ShowStatus("", False, True, True, False)
            MsgBox("The FenreRel Quiz Package File You Selected Is Invalid!", MsgBoxStyle.Critical, "FenreRel - Invalid File Selected!")
            '// Clean out temporary files.
            Try
                If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                    Directory.Delete(sTempLocation, True)
                End If
            Catch ex As Exception
            End Try

            Return False

        End If

        ' Trial mode is entered when "builder=unregistered" appears in ezqt/other
        ' (case-insensitive) or bForceTrialBuilder is set. bTrulyUnregistered is set only by the
        ' package marker, and later decides whether the password prompt runs.
        If InStr(LCase(oIniFile.GetString("ezqt", "other", "")), "builder=unregistered") > 0 Or bForceTrialBuilder = True Then

            bUnregistered = True

            If InStr(LCase(oIniFile.GetString("ezqt", "other", "")), "builder=unregistered") > 0 Then
                bTrulyUnregistered = True
            End If

            Try
                Dim sOther As String
                Dim sOtherValue As String
                Dim aOtherValues() As String

                ' Escaped backslashes and semicolons are swapped for placeholders before splitting
                ' on ";" and restored afterwards. For example, "author=A\;B;builder=unregistered"
                ' splits into two parts and gives sAuthor "A;B".
                sOther = oIniFile.GetString("ezqt", "other", "").Replace("\\", "~%__sl_sep__%~").Replace("\;", "~%__sc_sep__%~")
                aOtherValues = sOther.Split(";")

                If aOtherValues.Length > 0 Then

                    For Each sOtherValue In aOtherValues

                        ' The key test is case-insensitive through ToLower, and Replace with
                        ' CompareMethod.Text strips "author=" in any letter case.
                        If sOtherValue.ToLower.StartsWith("author=") Then
                            sAuthor = Trim(Replace(sOtherValue, "author=", "", , , CompareMethod.Text).Replace("~%__sl_sep__%~", "\").Replace("~%__sc_sep__%~", ";"))
                        End If

                    Next

                End If

            Catch ex As Exception

                sAuthor = ""

            End Try

        End If

        '// if there is a GUID connected with the FenreRel Package then 
        '// check to see if the user should be using it, zero is unlimited
        '// attempts.
        If Len(Trim(oIniFile.GetString("ezqt", "guid", ""))) = 36 Then

            sGUID = Trim(oIniFile.GetString("ezqt", "guid", ""))
            Try

                ' Limits apply only to registered loads with limitattempts set to yes. The
                ' attemptlimit default of "-1", and any value of zero or below, means unlimited
                ' attempts.
                If LCase(Trim(oIniFile.GetString("quiz", "limitattempts", "no"))) = "yes" And Not bUnregistered Then

                    Dim sAttemptLimit As String = Trim(oIniFile.GetString("quiz", "attemptlimit", "-1"))
                    If IsNumeric(sAttemptLimit) Then

                        If Val(sAttemptLimit) > 0 Then

                            Dim oRegistry As RegistryKey
                            ' Earlier attempts are counted as the number of values under a
                            ' per-GUID key in HKCU; with a limit of 2 and two stored values the
                            ' quiz is blocked. If the key does not exist, OpenSubKey returns
                            ' Nothing, ValueCount throws, and the empty Catch lets loading
                            ' continue.
                            oRegistry = Registry.CurrentUser.OpenSubKey("SOFTWARE\VB and VBA Program Settings\Jordan Sample\FenreRel\Results\" & sGUID, False)
                            Dim iEarlierAttempts As Integer = oRegistry.ValueCount
                            oRegistry.Close()

                            If iEarlierAttempts >= Val(sAttemptLimit) Then

                                ShowStatus("", False, True, True, False)
                                ' IIf adds the plural "s" only for limits above 1.
                                MsgBox("This FenreRel quiz can only be completed " & Val(sAttemptLimit).ToString() & " time" & IIf(Val(sAttemptLimit) > 1, "s", "") & " and you have already exceeded this limit!", MsgBoxStyle.Exclamation, "FenreRel - Quiz Already Taken")
                                bResult = False
                                GoTo results

                            End If

                        End If

                    End If

                End If

            Catch ex As Exception
            End Try

        End If

        Try

            ' The password is the file name, without extension, of a .ezu file in the extracted
            ' folder. UBound equals 0 only when exactly one such file exists; none (UBound -1) or
            ' several skip both checks, as does an unzipped package whose folder is empty.
            Dim sQuizPassword As String() = Directory.GetFiles(sTempLocation, "*.ezu")

            ' In a truly unregistered load, password protection is only recorded as a limitation.
            ' The prompt below requires either flag to be False, so it is skipped when both are
            ' True.
            If UBound(sQuizPassword) = 0 And bUnregistered = True And bTrulyUnregistered Then
                sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - Password Protection"
            End If

            If UBound(sQuizPassword) = 0 And (bUnregistered = False Or bTrulyUnregistered = False) Then

                Dim sCurrentPassword As String

                ' The stored name is trimmed and upper-cased, then passed through Encoder before
                ' being compared with the user's entry.
                sCurrentPassword = UCase(Trim(Path.GetFileNameWithoutExtension(sQuizPassword(0))))

                Dim iAttempts As Integer = 0
                Dim sCurrentAttemptPassword As String = ""

PasswordAgain:

                ' The previous entry is pre-filled as the default, and the prompt text switches to
                ' the retry message once iAttempts is above zero.
                sCurrentAttemptPassword = InputBox("This FenreRel Quiz Package is password protected." & vbNewLine & vbNewLine & IIf(iAttempts = 0, "Please enter the password below to continue", "Invalid Password! Please try again."), "FenreRel - Quick Package Password Required", sCurrentAttemptPassword)

                ' InputBox returns an empty string both for Cancel and for an empty entry, and
                ' either one ends the load with the temporary folder removed.
                If sCurrentAttemptPassword = "" Then

                    Try
                        If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                            Directory.Delete(sTempLocation, True)
                        End If
                    Catch ex As Exception
                    End Try

                    ShowStatus("", False, True, True, False)

                    MsgBox("A password is required to open this Quiz Package", MsgBoxStyle.Exclamation, "FenreRel - Password Required!")

                    Try
                        If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                            Directory.Delete(sTempLocation, True)
                        End If
                    Catch ex As Exception
                    End Try

                    bResult = False
                    GoTo results

                Else

                    ' The counter is increased before comparing, so entries 1 and 2 loop back on a
                    ' mismatch and the third mismatch (iAttempts = 3) rejects the package.
                    iAttempts = iAttempts + 1

                    If Not sCurrentAttemptPassword = Encoder(sCurrentPassword, True, 0, True, True, False) Then

                        If iAttempts < 3 Then
                            GoTo PasswordAgain
                        Else

                            ShowStatus("", False, True, True, False)
                            MsgBox("Too many invalid password attempts! This Quiz Package will not be opened.", MsgBoxStyle.Exclamation, "FenreRel - Invalid Password!")

                            Try
                                If InStr(LCase(sTempLocation), LCase(Path.GetTempPath)) > 0 Then
                                    Directory.Delete(sTempLocation, True)
                                End If
                            Catch ex As Exception
                            End Try


                            bResult = False
                            GoTo results

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
        End Try

        '// Keep track of the Original File Name that was created for the package
        '// Can be used to upload the information to the server later.
        If Not Trim(oIniFile.GetString("ezqt", "originalfilename", "")) = "" Then
            ' Each of these fields is overwritten only when its key has text, so a blank key
            ' leaves the field's earlier value.
            sOriginalFileName = Trim(oIniFile.GetString("ezqt", "originalfilename", "Unknown"))
        End If

        '// Keep track of the date that the package was created.
        '// Can be used to upload the information to the server later.
        If Not Trim(oIniFile.GetString("ezqt", "date", "")) = "" Then
            sDateCreated = Trim(oIniFile.GetString("ezqt", "date", "Unknown"))
        End If

        '// Keep track of the author of the question package (displayed at the
        '// end of the quiz).
        If Not Trim(oIniFile.GetString("ezqt", "author", "")) = "" Then
            sPackageAuthor = Trim(oIniFile.GetString("ezqt", "author", "Unknown"))
        End If

        '// Keep track of the authenication user that can access the repository
        '// and upload/delete files.  If this is not changed, there will be no
        '// access allowed to upload files to the repository.
        If Not Trim(oIniFile.GetString("ezqt", "authuser", "")) = "" Then
            sAuthUser = Trim(oIniFile.GetString("ezqt", "authuser", ""))
        End If

        '// Keep track of the authenication key that must validate when uploading
        '// files to the repository.  This key must be 32 characters, if not valid
        '// it will be blank and modifications/uploads to the repository can not
        '// be made.
        If Trim(oIniFile.GetString("ezqt", "upload", "no")) = "yes" Then

            If bUnregistered = False Then

                If Not sAuthUser = "" Then
                    If Not Trim(oIniFile.GetString("ezqt", "authkey", "")) = "" Then

                        sAuthKey = Trim(oIniFile.GetString("ezqt", "authkey", "Unknown"))
                        ' The key must be exactly 32 characters to enable results XML; any other
                        ' length blanks sAuthKey and leaves bGenerateResultsXML unchanged.
                        If Len(sAuthKey) = 32 Then
                            bGenerateResultsXML = True
                        Else
                            sAuthKey = ""
                        End If

                    End If
                End If

            Else

                ' In trial mode an upload request is recorded as a limitation instead of being
                ' enabled.
                sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - Uploading Results"

            End If

        End If

        ' The title is padded with one space on each side for both labels, and the padded form is
        ' reused for the window caption at the end.
        lblTestName.Text = " " & oIniFile.GetString("quiz", "title", "") & " "
        lblTitle2.Text = " " & oIniFile.GetString("quiz", "title", "") & " "

        Try

            lblQuizDescription.Top = lblTitle2.Top + lblTitle2.Height + 2
            ' The description fills the space from just below the title down to 12 pixels above
            ' the centred Begin button. With Panel1.Height 400, btnBegin.Height 30 and Top 60, the
            ' height is 200 - 15 - 12 - 60 = 113.
            lblQuizDescription.Height = (Panel1.Height / 2) - (btnBegin.Height / 2) - 12 - lblQuizDescription.Top
            lblQuizDescription.Text = oIniFile.GetString("quiz", "description", "")
            lblQuizDescription.Visible = True

        Catch ex As Exception
        End Try

        ' With alphalist set to yes, each answer label shows a letter from AlphaConvert. The label
        ' is widened 4 pixels and its text box is moved right and narrowed by the same 4 pixels,
        ' so the box's right edge stays in place.
        If LCase(oIniFile.GetString("quiz", "alphalist", "no")) = "yes" Then
            bAlphaList = True
        End If

        Try

            If bAlphaList Then

                answer1.Text = AlphaConvert("1") & ".)"
                answer1.Width = answer1.Width + 4
                txtAnswer1.Left = txtAnswer1.Left + 4
                txtAnswer1.Width = txtAnswer1.Width - 4

                answer2.Text = AlphaConvert("2") & ".)"
                answer2.Width = answer2.Width + 4
                txtAnswer2.Left = txtAnswer2.Left + 4
                txtAnswer2.Width = txtAnswer2.Width - 4

                answer3.Text = AlphaConvert("3") & ".)"
                answer3.Width = answer3.Width + 4
                txtAnswer3.Left = txtAnswer3.Left + 4
                txtAnswer3.Width = txtAnswer3.Width - 4

                answer4.Text = AlphaConvert("4") & ".)"
                answer4.Width = answer4.Width + 4
                txtAnswer4.Left = txtAnswer4.Left + 4
                txtAnswer4.Width = txtAnswer4.Width - 4

                answer5.Text = AlphaConvert("5") & ".)"
                answer5.Width = answer5.Width + 4
                txtAnswer5.Left = txtAnswer5.Left + 4
                txtAnswer5.Width = txtAnswer5.Width - 4

                answer6.Text = AlphaConvert("6") & ".)"
                answer6.Width = answer6.Width + 4
                txtAnswer6.Left = txtAnswer6.Left + 4
                txtAnswer6.Width = txtAnswer6.Width - 4

            End If

        Catch ex As Exception
        End Try

        '// Load the time limit for the test.
        iTimeLimit = Int(Val(oIniFile.GetString("quiz", "time", "0")))
        '// Load the passing mark as set by the quiz builder
        iPassMark = Int(Val(oIniFile.GetString("quiz", "pass", "0")))

        ' Val reads the leading number and Int truncates, so "15min" gives 15 and "abc" gives 0.
        ' In trial mode any positive limit is dropped to 0 and listed as a limitation.
        If bUnregistered = True And iTimeLimit > 0 Then
            iTimeLimit = 0
            sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - Time Limit"
        End If

        Try
            If LCase(Trim(oIniFile.GetString("quiz", "emailresults", ""))) = "yes" Then

                If Not bUnregistered Then

                    sEmailResultsTo = Trim(oIniFile.GetString("quiz", "emailto", ""))
                    sEmailResultsFrom = Trim(oIniFile.GetString("quiz", "emailfrom", ""))

                    ' The recipient is accepted only when it contains both "@" and ".", and
                    ' emailing is enabled only if an SMTP server is also configured.
                    If Len(sEmailResultsTo) > 0 And InStr(sEmailResultsTo, "@") > 0 And InStr(sEmailResultsTo, ".") > 0 Then

                        '// Get the outgoing SMTP mail server name from the currently built 
                        '// quiz, if there is no smtp server identified then do not allow the 
                        '// results to be email-able.
                        sSMTPServer = Trim(oIniFile.GetString("quiz", "smtpserver", ""))

                        If Len(sSMTPServer) > 0 Then

                            '// Insure there is a "from" email address identified, if not use the 
                            '// To email address as the From address.
                            If Len(sEmailResultsFrom) < 1 Or (InStr(sEmailResultsFrom, "@") < 1 And InStr(sEmailResultsFrom, ".") < 1) Then
                                sEmailResultsFrom = sEmailResultsTo
                            End If

                            sSMTPUser = Trim(oIniFile.GetString("quiz", "smtpuser", ""))
                            sSMTPPass = Trim(oIniFile.GetString("quiz", "smtppass", ""))

                            ' bEmailResults is set only after every check above passes; this
                            ' method never clears it.
                            bEmailResults = True

                        End If

                    End If

                Else

                    sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - Sending Results"

                End If

            End If

        Catch ex As Exception
        End Try

        ' With back set to no, a substitute button takes the exact bounds of btnBack, and the real
        ' button is hidden, moved off-screen and removed from the tab order, so neither mouse nor
        ' keyboard can reach it.
        If LCase(Trim(oIniFile.GetString("quiz", "back", "yes"))) = "no" Then

            btnFakeBack.Left = btnBack.Left
            btnFakeBack.Top = btnBack.Top
            btnFakeBack.Width = btnBack.Width
            btnFakeBack.Height = btnBack.Height
            btnBack.Visible = False
            btnBack.Left = -1000
            btnBack.Top = -1000
            btnBack.TabStop = False
            btnFakeBack.Visible = True

        End If

        ' The minute value is multiplied by 60, so a limit of 15 gives 900.
        iTimeLimitMS = iTimeLimit * 60

        '// Hold the values of Randomization until later so we can double confirm that the user
        '// is a paying customer before displaying questions out of order.
        Dim bIsRandomized As Boolean = False
        ' -1 means no cap on the number of questions.
        Dim iMaxQuestionCount As Integer = -1

        Try

            ' Randomization is kept in a local until the questions are copied and is published to
            ' bRandomizedQuiz only at the end. Trial loads list it as a limitation instead.
            If LCase(Trim(oIniFile.GetString("quiz", "randomized", "no"))) = "yes" Then

                If Not bUnregistered Then
                    bIsRandomized = True
                Else
                    sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - Randomized Questions"
                End If

            End If

        Catch ex As Exception
        End Try

        '// Check to see if the amount of question should be limited
        Try

            ' The cap is taken only from a positive numeric value in a registered load, and the
            ' copy loop below applies it only when questions are randomized.
            Dim sMaxQuestions As String = Trim(oIniFile.GetString("quiz", "maxquestions", "-1"))

            If IsNumeric(sMaxQuestions) Then
                If Val(sMaxQuestions) > 0 Then
                    If Not bUnregistered Then
                        iMaxQuestionCount = Val(sMaxQuestions)
                    Else
                        sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - Question Amount"
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        '// Load the number of questions, answers, correct answers, and the descriptions of 
        '// why they were correct into a variable.  Should be able to hold 3,000 questions
        '// comfortably (cool).
        ReDim iCORRECTTEMP(3001)
        ' The arrays run from 0 to 3001, but only indexes 1 to 3000 are filled; index 0 stays
        ' unused to match the 1-based question numbering.
        ReDim iCORRECT(3001)
        ReDim sQUESTIONS(3001)
        ReDim sCORRECTDESC(3001)
        ReDim sANSWER1(3001)
        ReDim sANSWER2(3001)
        ReDim sANSWER3(3001)
        ReDim sANSWER4(3001)
        ReDim sANSWER5(3001)
        ReDim sANSWER6(3001)
        ReDim sIMAGE(3001)
        ReDim sIMAGE2(3001)
        ReDim sIMAGE3(3001)

        bFoundAdditionalAnswers = False
        bFoundAdditionalImages = False

        ' Loading stops at the first blank question, so questions must be numbered without gaps:
        ' with questions 1, 2 and 4, only two are loaded. In a zipped table, element 0 is skipped,
        ' and the list must contain a blank entry after its last question, because indexing past
        ' its end throws.
        For iQuestion = 1 To 3000

            If bIsZipped Then

                '// Stops loading when the question is blank
                If Trim(arQuestions(iQuestion)) = "" Then
                    Exit For
                End If

                sQUESTIONS(iQuestion) = arQuestions(iQuestion)
                sCORRECTDESC(iQuestion) = arDescriptions(iQuestion)
                sANSWER1(iQuestion) = arAnswer1(iQuestion)
                sANSWER2(iQuestion) = arAnswer2(iQuestion)
                sANSWER3(iQuestion) = arAnswer3(iQuestion)
                sIMAGE(iQuestion) = arImages(iQuestion)

                ' Trial loads drop answers 4 to 6 and images 2 and 3, but record whether any were
                ' present so the limitation text can mention them.
                If Not bUnregistered Then

                    sANSWER4(iQuestion) = arAnswer4(iQuestion)
                    sANSWER5(iQuestion) = arAnswer5(iQuestion)
                    sANSWER6(iQuestion) = arAnswer6(iQuestion)
                    sIMAGE2(iQuestion) = arImages2(iQuestion)
                    sIMAGE3(iQuestion) = arImages3(iQuestion)

                Else

                    If arAnswer4(iQuestion) <> "" Or arAnswer5(iQuestion) <> "" Or arAnswer6(iQuestion) <> "" Then
                        bFoundAdditionalAnswers = True
                    End If

                    If arImages2(iQuestion) <> "" Or arImages3(iQuestion) <> "" Then
                        bFoundAdditionalImages = True
                    End If

                    sANSWER4(iQuestion) = ""
                    sANSWER5(iQuestion) = ""
                    sANSWER6(iQuestion) = ""
                    sIMAGE2(iQuestion) = ""
                    sIMAGE3(iQuestion) = ""

                End If

                ' The stored correct answer is converted to Integer on assignment into iCORRECT.
                iCORRECT(iQuestion) = arCorrectAnswers(iQuestion)

            Else

                '// Stops loading when the question is blank
                If Trim(oIniFile.GetString("question" & iQuestion, "question", "")) = "" Then
                    Exit For
                End If

                sQUESTIONS(iQuestion) = oIniFile.GetString("question" & iQuestion, "question", "")
                sANSWER1(iQuestion) = oIniFile.GetString("question" & iQuestion, "answer1", "")
                sANSWER2(iQuestion) = oIniFile.GetString("question" & iQuestion, "answer2", "")
                sANSWER3(iQuestion) = oIniFile.GetString("question" & iQuestion, "answer3", "")

                If Not bUnregistered Then

                    '// DOES NOT BELONG TO THE BASIC PACKAGE:
                    '// - Add these three answer values and place them where
                    '// it would be appropriate in the decoder and normal flow
                    '// of the program.
                    sANSWER4(iQuestion) = oIniFile.GetString("question" & iQuestion, "answer4", "")
                    sANSWER5(iQuestion) = oIniFile.GetString("question" & iQuestion, "answer5", "")
                    sANSWER6(iQuestion) = oIniFile.GetString("question" & iQuestion, "answer6", "")

                    sIMAGE2(iQuestion) = oIniFile.GetString("question" & iQuestion, "image2", "")
                    sIMAGE3(iQuestion) = oIniFile.GetString("question" & iQuestion, "image3", "")

                Else

                    If Not oIniFile.GetString("question" & iQuestion, "answer4", "") = "" Or Not oIniFile.GetString("question" & iQuestion, "answer5", "") = "" Or Not oIniFile.GetString("question" & iQuestion, "answer6", "") = "" Then
                        bFoundAdditionalAnswers = True
                    End If

                    If Not oIniFile.GetString("question" & iQuestion, "image2", "") = "" Or Not oIniFile.GetString("question" & iQuestion, "image3", "") = "" Then
                        bFoundAdditionalImages = True
                    End If

                    sANSWER4(iQuestion) = ""
                    sANSWER5(iQuestion) = ""
                    sANSWER6(iQuestion) = ""
                    sIMAGE2(iQuestion) = ""
                    sIMAGE3(iQuestion) = ""

                End If

                ' The INI "correct" value is read as text and converted to Integer on assignment.
                iCORRECT(iQuestion) = oIniFile.GetString("question" & iQuestion, "correct", "")
                sCORRECTDESC(iQuestion) = oIniFile.GetString("question" & iQuestion, "correctdescription", "")
                sIMAGE(iQuestion) = oIniFile.GetString("question" & iQuestion, "image", "")

            End If

            ' Each loaded question adds one to the form-level total, which sizes the ordering step
            ' below.
            iTotalQuestions = iTotalQuestions + 1

        Next iQuestion

        If bFoundAdditionalAnswers = True Then
            sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - More than Three Answers per Question"
        End If

        If bFoundAdditionalImages = True Then
            sLimitations = sLimitations & IIf(Not sLimitations = "", vbNewLine, "") & " - More than One Image per Question"
        End If

        If iTotalQuestions >= 1 Then

            ' The order list holds the original numbers 1 to N, and ShuffleInPlace permutes it
            ' when randomization is on. aOrderList keeps the original number shown at each
            ' position: an order of [3, 1, 2] gives aOrderList(1) = 3.
            Dim arQuestionOrder As New ArrayList

            For iCounter = 1 To iTotalQuestions
                arQuestionOrder.Add(iCounter)
            Next

            If bIsRandomized = True Then
                ShuffleInPlace(arQuestionOrder)
            End If

            iPosition = 1

            For Each iOriginal As Integer In arQuestionOrder

                aQuestions(iPosition) = sQUESTIONS(iOriginal)
                aAnswer1(iPosition) = sANSWER1(iOriginal)
                aAnswer2(iPosition) = sANSWER2(iOriginal)
                aAnswer3(iPosition) = sANSWER3(iOriginal)
                aAnswer4(iPosition) = sANSWER4(iOriginal)
                aAnswer5(iPosition) = sANSWER5(iOriginal)
                aAnswer6(iPosition) = sANSWER6(iOriginal)
                aCorrectAnswers(iPosition) = iCORRECT(iOriginal)
                aDescriptions(iPosition) = sCORRECTDESC(iOriginal)
                aImages(iPosition) = sIMAGE(iOriginal)
                aImages2(iPosition) = sIMAGE2(iOriginal)
                aImages3(iPosition) = sIMAGE3(iOriginal)
                aOrderList(iPosition) = iOriginal

                ' When the cap is reached, the total is cut to it and copying stops. With 50
                ' questions and a cap of 20, positions 1 to 20 are filled and iTotalQuestions
                ' becomes 20. Loads without randomization ignore the cap.
                If iMaxQuestionCount > 0 And bIsRandomized = True Then
                    If iPosition >= iMaxQuestionCount Then
                        iTotalQuestions = iMaxQuestionCount
                        Exit For
                    End If
                End If

                iPosition = iPosition + 1

            Next

        End If

        lblQuestionCount.Text = "Total Questions: " & CStr(iTotalQuestions)
        ' The label is centred horizontally in Panel1 after its text, and so its width, has
        ' changed.
        lblQuestionCount.Left = Panel1.Width / 2 - lblQuestionCount.Width / 2

        Try
            ' Only the decoded settings file is deleted. The extracted folder whose path is in
            ' sTemporaryPath is left in place.
            File.Delete(sTempFileName)
        Catch exError As Exception
        End Try

        ShowStatus("", False, True, True, False)
        Me.Text = "FenreRel - " & lblTitle2.Text
        ' Randomization is published and the form marked loaded only on this success path; the
        ' jump paths skip both.
        bRandomizedQuiz = bIsRandomized
        bIsLoaded = True

        Return True

' This is the shared exit for rejections after the version check, and every path that jumps here
' sets bResult to False first.
results:

        Return bResult

End Function
#End Region

End Class

'// Only lets the quiz data file bring back plain lists, tables and simple values.
Friend NotInheritable Class QuizPackageBinder
    Inherits System.Runtime.Serialization.SerializationBinder

    ''' <summary>
    ''' These are exact, case-sensitive full type names matched with Array.IndexOf, so a type such
    ''' as a generic List is refused even though it comes from the core library.
    ''' </summary>
    Private Shared ReadOnly sAllowedTypes() As String = {"System.Collections.Hashtable", "System.Collections.ArrayList", _
                                                         "System.String", "System.Int16", "System.Int32", "System.Int64", _
                                                         "System.Boolean", "System.Double", "System.Single", "System.Decimal", _
                                                         "System.DateTime", "System.Byte", "System.Char", "System.DBNull", _
                                                         "System.Object[]", "System.String[]"}

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        ' A type is refused if its name is missing from the list or its assembly name does not
        ' start with "mscorlib", and throwing here makes Deserialize fail for the whole table.
        If Array.IndexOf(sAllowedTypes, typeName) < 0 OrElse Not assemblyName.StartsWith("mscorlib", StringComparison.OrdinalIgnoreCase) Then
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in quiz package: " & typeName)
        End If
        ' Returning Nothing lets the formatter resolve the allowed type from the assembly and type
        ' name it was given.
        Return Nothing
    End Function

End Class
