Imports System.IO
Imports System.Net
Imports System.Text
Imports modXML

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub GetResults(Optional ByVal bTimedOut As Boolean = False)
        Try
            ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
        Catch ex As Exception
        End Try
        ' The finish time is built from the current culture's long date and time. It is later read
        ' back with DateTime.Parse for the results file, so it must parse under that same culture.
        Me.sFinishTime = Now().ToLongDateString & " " & Now().ToLongTimeString

        ' Turning tab stops off and then on for the result controls makes Tab move only among
        ' them. Only direct children of the form, Panel1 and Panel2 are covered.
        Try
            For Each C As Control In Me.Controls
                C.TabStop = False
            Next
            For Each C As Control In Me.Panel1.Controls
                C.TabStop = False
            Next
            For Each C As Control In Me.Panel2.Controls
                C.TabStop = False
            Next
            Me.btnExit2.TabStop = True
            Me.btnPrint.TabStop = True
            Me.btnSaveResults.TabStop = True
            Me.btnCopy.TabStop = True
            Me.WebBrowser1.TabStop = True
            Me.txtResults.TabStop = True
        Catch ex As Exception
        End Try

        Me.sResults = "FenreRel" & vbNewLine & _
                      "Results For """ & Trim(Me.lblTestName.Text) & """:" & vbNewLine & _
                      "---------------------------------------------------------" & vbNewLine
        Me.sResults = Me.sResults & "Started At " & Me.sBeginTime & vbNewLine & _
                      "Finished At " & Me.sFinishTime & vbNewLine

        Me.sResultsHTML = "<b><font size=""+2"">FenreRel<br />Results For """ & Me.htmlentities(Trim(Me.lblTestName.Text)) & """:</font></b><br />" & vbCrLf & _
                          "<hr style=""margin: 0px; padding: 0px"" align=""left"" width=""80%"">" & vbCrLf
        Me.sResultsHTML = Me.sResultsHTML & "Started At " & Me.sBeginTime & "<br />" & vbNewLine & _
                          "Finished At " & Me.sFinishTime & "<br />" & vbNewLine

        ' A timeout message appears only when a time limit is set. A timeout with no limit falls
        ' through to the plain blank line.
        If (bTimedOut And Me.iTimeLimit > 0) Then
            Me.sResults = Me.sResults & vbCrLf & "Sorry, But You Ran Out Of Time!" & vbCrLf & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "<br /><font size=""+1""><b>Sorry, But You Ran Out Of Time!</b></font><br />" & vbCrLf & "&nbsp;<br />" & vbCrLf
        ElseIf (Me.iTimeLimit > 0 And Not bTimedOut) Then
            ' iTimeLimitMS is split by 60 into minutes and seconds. For example, 125 gives "2m
            ' 5s".
            Me.sResults = Me.sResults & "Finished With " & CStr(Int(Me.iTimeLimitMS / 60)) & "m " & (Me.iTimeLimitMS Mod 60) & "s Remaining" & vbCrLf & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "Finished With " & CStr(Int(Me.iTimeLimitMS / 60)) & "m " & (Me.iTimeLimitMS Mod 60) & "s Remaining<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf
        Else
            Me.sResults = Me.sResults & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf
        End If

        ' The score, bar graph and pass or fail text depend on every question, so this placeholder
        ' marks their spot in the header. The finished summary replaces it once the loop ends.
        Me.sResults = Me.sResults & "<%%__results_total__%%>" & vbCrLf
        Me.sResultsHTML = Me.sResultsHTML & "<%%__results_total__%%><br />" & vbCrLf

        Dim Selection As Object = ""
        Dim HC As Object = 0
        Dim HCWrong As Object = 0
        Dim QuestionGUIDS As String = ""
        Dim CQAnswersCount As Integer = 0
        ShowStatus("Generating Results", True, True, True, False)

        ' The loop below reuses sResults and sResultsHTML as scratch space for each question, so
        ' the header built so far is kept here and put back in front of the joined question blocks
        ' after the loop.
        Dim _sResults As String = Me.sResults
        Dim _sResultsHTML As String = Me.sResultsHTML

        Dim qqq, qqqq, qqqqq, qqqqqq, qqqqqqq As String
        Dim qq As Object

        Dim arrResults As New System.Collections.ArrayList()
        Dim arrResultsHTML As New System.Collections.ArrayList()

        For qq = 1 To Me.iTotalQuestions
            Me.sResults = ""
            Me.sResultsHTML = ""

            ' On a randomized quiz, the parenthesised number is the question's entry in
            ' aOrderList.
            Me.sResults = Me.sResults & "Question #" & qq & " of " & Me.iTotalQuestions & IIf(Me.bRandomizedQuiz, " (" & Me.aOrderList(qq) & ")", "") & ":" & vbCrLf & _
                          "----------------------------------" & vbCrLf & vbCrLf
            Me.sResults = Me.sResults & "Question: " & Me.aQuestions(qq) & vbCrLf & vbCrLf & "Answers:" & vbCrLf & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "<font size=""+1""><b>Question #" & qq & " of " & Me.iTotalQuestions & IIf(Me.bRandomizedQuiz, " (" & Me.aOrderList(qq) & ")", "") & ":</b></font>" & _
                                                "<br />" & vbNewLine & "<hr style=""margin: 0px; padding: 0px"" align=""left"" width=""400"">" & vbNewLine
            Me.sResultsHTML = Me.sResultsHTML & "<b>Question:</b> " & Me.htmlentities(Me.aQuestions(qq)) & vbCrLf & "<br />&nbsp;<br /><b>Possible Answers:</b><br />&nbsp;<br />" & vbCrLf

            If Me.aAnswer1(qq) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "A.) ", "1.) ") & Me.aAnswer1(qq) & vbCrLf
            End If
            If Me.aAnswer2(qq) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "B.) ", "2.) ") & Me.aAnswer2(qq) & vbCrLf
            End If
            If Me.aAnswer3(qq) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "C.) ", "3.) ") & Me.aAnswer3(qq) & vbCrLf
            End If
            If Me.aAnswer4(qq) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "D.) ", "4.) ") & Me.aAnswer4(qq) & vbCrLf
            End If
            If Me.aAnswer5(qq) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "E.) ", "5.) ") & Me.aAnswer5(qq) & vbCrLf
            End If
            If Me.aAnswer6(qq) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "F.) ", "6.) ") & Me.aAnswer6(qq) & vbCrLf
            End If

            Me.sResultsHTML = Me.sResultsHTML & "<blockquote>" & vbCrLf
            If Me.aAnswer1(qq) <> "" Then
                ' Only the correct answer is bolded in the HTML list. The plain-text list above
                ' gives no sign of which answer is correct.
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(qq) = 1, "<b>", "") & IIf(Me.bAlphaList, "A.) ", "1.) ") & Me.htmlentities(Me.aAnswer1(qq)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(qq) = 1, "</b>", "")
            End If
            If Me.aAnswer2(qq) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(qq) = 2, "<b>", "") & IIf(Me.bAlphaList, "B.) ", "2.) ") & Me.htmlentities(Me.aAnswer2(qq)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(qq) = 2, "</b>", "")
            End If
            If Me.aAnswer3(qq) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(qq) = 3, "<b>", "") & IIf(Me.bAlphaList, "C.) ", "3.) ") & Me.htmlentities(Me.aAnswer3(qq)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(qq) = 3, "</b>", "")
            End If
            If Me.aAnswer4(qq) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(qq) = 4, "<b>", "") & IIf(Me.bAlphaList, "D.) ", "4.) ") & Me.htmlentities(Me.aAnswer4(qq)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(qq) = 4, "</b>", "")
            End If
            If Me.aAnswer5(qq) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(qq) = 5, "<b>", "") & IIf(Me.bAlphaList, "E.) ", "5.) ") & Me.htmlentities(Me.aAnswer5(qq)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(qq) = 5, "</b>", "")
            End If
            If Me.aAnswer6(qq) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(qq) = 6, "<b>", "") & IIf(Me.bAlphaList, "F.) ", "6.) ") & Me.htmlentities(Me.aAnswer6(qq)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(qq) = 6, "</b>", "")
            End If
            Me.sResultsHTML = Me.sResultsHTML & vbCrLf & "</blockquote>" & vbCrLf

            ' 0 means the question was not answered. Only 1 to 6 map to answer slots. Selection
            ' first holds the chosen text, and for a wrong answer it is overwritten with the
            ' correct text further down.
            If Me.aAnswers(qq) = 0 Then
                Selection = "No Answer Selected"
            End If
            If Me.aAnswers(qq) = 1 Then
                Selection = Me.aAnswer1(qq)
            End If
            If Me.aAnswers(qq) = 2 Then
                Selection = Me.aAnswer2(qq)
            End If
            If Me.aAnswers(qq) = 3 Then
                Selection = Me.aAnswer3(qq)
            End If
            If Me.aAnswers(qq) = 4 Then
                Selection = Me.aAnswer4(qq)
            End If
            If Me.aAnswers(qq) = 5 Then
                Selection = Me.aAnswer5(qq)
            End If
            If Me.aAnswers(qq) = 6 Then
                Selection = Me.aAnswer6(qq)
            End If

            ' Counts only the answer slots that are not empty, so a question with four filled
            ' answers gives 4 whatever its layout.
            CQAnswersCount = 0
            If Me.aAnswer1(qq) <> "" Then CQAnswersCount = CQAnswersCount + 1
            If Me.aAnswer2(qq) <> "" Then CQAnswersCount = CQAnswersCount + 1
            If Me.aAnswer3(qq) <> "" Then CQAnswersCount = CQAnswersCount + 1
            If Me.aAnswer4(qq) <> "" Then CQAnswersCount = CQAnswersCount + 1
            If Me.aAnswer5(qq) <> "" Then CQAnswersCount = CQAnswersCount + 1
            If Me.aAnswer6(qq) <> "" Then CQAnswersCount = CQAnswersCount + 1
            ' Adds one entry per question as "number_order:answer slots used:chosen:correct", with
            ' "/" between entries and none after the last. For example, "1_3:4:2:2/2_1:3:0:1".
            QuestionGUIDS = QuestionGUIDS & qq & "_" & Me.aOrderList(qq) & ":" & CQAnswersCount & ":" & Me.aAnswers(qq) & ":" & Me.aCorrectAnswers(qq) & IIf(qq < Me.iTotalQuestions, "/", "")

            ' AlphaConvert is skipped for 0, so an unanswered question shows only "No Answer
            ' Selected".
            Me.sResults = Me.sResults & vbNewLine & "You Answered: " & IIf(Me.aAnswers(qq) <> 0, Me.AlphaConvert(Me.aAnswers(qq)) & ".) ", "") & Selection & vbNewLine
            Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbNewLine & "<b>You Answered:</b> " & IIf(Me.aAnswers(qq) <> 0, Me.htmlentities(Me.AlphaConvert(Me.aAnswers(qq))) & ".) ", "") & Me.htmlentities(Selection) & "<br />" & vbNewLine

            If Me.aCorrectAnswers(qq) = Me.aAnswers(qq) Then
                Me.sResults = Me.sResults & vbNewLine & "You Are Correct!"
                Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "<b>You Are Correct!</b>"
                HC = HC + 1
            Else
                If Me.aCorrectAnswers(qq) = 1 Then
                    Selection = Me.aAnswer1(qq)
                End If
                If Me.aCorrectAnswers(qq) = 2 Then
                    Selection = Me.aAnswer2(qq)
                End If
                If Me.aCorrectAnswers(qq) = 3 Then
                    Selection = Me.aAnswer3(qq)
                End If
                If Me.aCorrectAnswers(qq) = 4 Then
                    Selection = Me.aAnswer4(qq)
                End If
                If Me.aCorrectAnswers(qq) = 5 Then
                    Selection = Me.aAnswer5(qq)
                End If
                If Me.aCorrectAnswers(qq) = 6 Then
                    Selection = Me.aAnswer6(qq)
                End If
                ' When bUnregistered is set, a correct answer above slot 3 whose text is empty is
                ' shown as a fixed notice instead of a blank.
                Me.sResults = Me.sResults & vbNewLine & "You Are Incorrect!" & vbNewLine & "The Correct Answer Is: " & Me.AlphaConvert(Me.aCorrectAnswers(qq)) & ".) " & IIf(Me.bUnregistered = True And Selection = "" And Me.aCorrectAnswers(qq) > 3, "UNKNOWN ANSWER - Feature not available in Trial Version!", Selection)
                Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "<b>You Are Incorrect!</b><br />" & vbCrLf & "<b>The Correct Answer Is:</b> " & Me.AlphaConvert(Me.aCorrectAnswers(qq)) & ".) " & Me.htmlentities(IIf(Me.bUnregistered = True And Selection = "" And Me.aCorrectAnswers(qq) > 3, "UNKNOWN ANSWER - Feature not available in Trial Version!", Selection))

                If Trim((Me.aDescriptions(qq))) <> "" Then
                    Me.sResults = Me.sResults & vbNewLine & vbNewLine & "Reason: " & Me.aDescriptions(qq)
                End If
                If Trim((Me.aDescriptions(qq))) <> "" Then
                    Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b>Reason:</b> " & Me.htmlentities((Me.aDescriptions(qq)))
                End If

                HCWrong = HCWrong + 1
            End If
            Me.sResults = Me.sResults & vbNewLine & vbNewLine
            Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf

            arrResults.Add(Me.sResults)
            arrResultsHTML.Add(Me.sResultsHTML)
        Next
        ' Int truncates, so 7 of 9 correct gives 77.77... and shows 77. This expects
        ' iTotalQuestions to be at least 1.
        qqqqqqq = "Your Score: " & Int((100 / Me.iTotalQuestions) * HC) & "%<%%__bargraph__%%>" & vbNewLine & "You Answered " & HC & " Question(s) Out Of " & Me.iTotalQuestions & " Correctly."
        qqqqqq = "<b><font size=""+1"">Your Score: " & Int((100 / Me.iTotalQuestions) * HC) & "%</font><%%__bargraph__%%>" & "You Answered " & HC & " Question(s) Out Of " & Me.iTotalQuestions & " Correctly.</b>"

        qqqqq = vbNewLine & vbNewLine & "0% [__________________________________________________] 100%" & vbNewLine
        ' Turns the first score/2 of the 50 underscores into "|". For example, 80% changes 40
        ' underscores and leaves 10.
        qqqqq = Replace(qqqqq, "_", "|", 1, Int((100 / Me.iTotalQuestions) * HC) / 2, CompareMethod.Text)

        qqqqqqq = Replace(qqqqqqq, "<%%__bargraph__%%>", qqqqq, 1, -1, CompareMethod.Text)


        qqqq = "<table width=""500"" border=""0"" cellspacing=""4"" cellpadding=""0"">" & vbNewLine & _
                "  <tr>" & vbNewLine & _
                "    <td align=""right"" valign=""middle"">0%</td>" & vbNewLine & _
                "    <td align=""center"" valign=""middle""><table border=""0"" cellpadding=""0"" cellspacing=""0"" style=""border: 1px solid #000000; height: 20px;"" width=""400"">" & vbNewLine & _
                "  <tr>" & vbNewLine & _
                "    <td width=""" & Int((100 / Me.iTotalQuestions) * HC) * 4 & """ bgcolor=""#0000ff"" style=""background: #0000ff""></td>" & vbNewLine & _
                "    <td width=""" & 400 - (Int((100 / Me.iTotalQuestions) * HC) * 4) & """ bgcolor=""#ffffff"" style=""background: #ffffff""></td>" & vbNewLine & _
                "  </tr>" & vbNewLine & _
                "</table></td>" & vbNewLine & _
                "    <td valign=""middle"" align=""left"">100%</td>" & vbNewLine & _
                "  </tr>" & vbNewLine & _
                "</table>" & vbNewLine
        qqqqqq = Replace(qqqqqq, "<%%__bargraph__%%>", qqqq, 1, -1, CompareMethod.Text)

        qqq = ""

        ' A pass mark of 0 or less shows no pass or fail text, and qqq stays empty, so the window
        ' and HTML titles get no suffix.
        If Me.iPassMark > 0 Then
            ' The pass test uses the truncated score, so a 79.9 against a pass mark of 80 counts
            ' as a fail.
            If Int((100 / Me.iTotalQuestions) * HC) >= Me.iPassMark Then
                qqqqqqq = qqqqqqq & vbNewLine & vbNewLine & "Congratulations! You Have Passed!"
                qqqqqq = qqqqqq & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b><font size=""+2"">Congratulations! You Have Passed!</font></b>"
                qqq = " - You Passed!"
            Else
                qqqqqqq = qqqqqqq & vbNewLine & vbNewLine & "Sorry, But You Have Failed."
                qqqqqqq = qqqqqqq & vbNewLine & "A Score Of " & Me.iPassMark & "% Or Higher Is Required To Pass"
                qqqqqq = qqqqqq & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b><font size=""+2"">Sorry, But You Have Failed.</font></b>"
                qqqqqq = qqqqqq & "<br />" & vbCrLf & "<b>A Score Of " & Me.iPassMark & "% Or Higher Is Required To Pass</b>"
                qqq = " - You Failed! (A Score Of " & Me.iPassMark & "% Or Above Is Required)"
            End If
        End If

        ' The detailed-results heading goes into the summary block, so it lands at the
        ' placeholder, just before the question blocks that follow the header.
        qqqqqqq = qqqqqqq & vbNewLine & "--------------------------------------------------------------------" & vbNewLine & vbNewLine & "Detailed Results:" & vbNewLine & vbNewLine

        qqqqqq = qqqqqq & "<br />" & vbCrLf & "<hr style=""margin: 0px; padding: 0px"" align=""left"" width=""80%"">" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b>Detailed Results:</b><br />" & vbCrLf & "&nbsp;<br />" & vbCrLf

        Me.sResults = _sResults & Join(arrResults.ToArray(), "")
        Me.sResultsHTML = _sResultsHTML & Join(arrResultsHTML.ToArray(), "")

        arrResults.Clear()
        arrResultsHTML.Clear()
        arrResults = Nothing
        arrResultsHTML = Nothing
        Me.sResults = Replace(Me.sResults, "<%%__results_total__%%>", qqqqqqq, 1, -1, CompareMethod.Text)
        Me.sResultsHTML = Replace(Me.sResultsHTML, "<%%__results_total__%%>", qqqqqq, 1, -1, CompareMethod.Text)

        ' The question blocks are wrapped in a full HTML page. The title repeats the score and the
        ' pass or fail suffix, and the meta tags carry the quiz and session GUIDs.
        Me.sResultsHTML = "<html>" & vbNewLine & _
                          "  <head>" & vbNewLine & _
                          "    <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & vbNewLine & _
                          "    <meta name=""GENERATOR"" content=""" & Me.htmlentities(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " version " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion) & " by Jordan Sample"">" & vbNewLine & _
                          "    <meta name=""FenreRel_QGID"" content=""" & Me.sGUID & """>" & vbNewLine & _
                          "    <meta name=""FenreRel_QSID"" content=""" & Me.sSessionGUID & """>" & vbCrLf & _
                          "    <title>" & "FenreRel - Results: " & Int((100 / Me.iTotalQuestions) * HC) & "% (" & HC & " of " & Me.iTotalQuestions & " Correct)" & qqq & "</title>" & vbNewLine & _
                          "  </head>" & vbNewLine & _
                          "<body>" & vbNewLine & _
                          "<span style=""font-family:'Courier New', Courier, monospace;"">" & vbNewLine & _
                          Me.sResultsHTML & _
                          "</span>" & vbNewLine & _
                          "</body>" & vbNewLine & _
                          "</html>" & vbNewLine

        ' The GUIDs are added to the plain text only. The HTML carries them in its meta tags.
        Me.sResults = Me.sResults & vbNewLine & vbNewLine & "------------------------------------------" & vbNewLine & "QGID: " & Me.sGUID
        Me.sResults = Me.sResults & vbNewLine & "QSID: " & Me.sSessionGUID

        Me.Panel2.Dock = DockStyle.Fill
        Me.txtResults.Text = Me.sResults

        Try
            ' GetTempFileName creates the file. It is kept in sTempFileResults and is not deleted
            ' here, because the browser loads it by file URI.
            Me.sTempFileResults = Path.GetTempFileName()
            Dim oTmpStreamWriter As New System.IO.StreamWriter(Me.sTempFileResults)
            oTmpStreamWriter.Write(Me.sResultsHTML)
            oTmpStreamWriter.Flush()
            oTmpStreamWriter.Close()
            ShowStatus("Loading Results", True, True, True, True)
            Me.WebBrowser1.Url = New Uri(Me.sTempFileResults)
            Me.txtResults.Visible = False
        Catch ex As Exception
            Me.sResultsHTML = ""
            Me.WebBrowser1.Visible = False
            Me.btnPrint.Visible = False
            Me.txtResults.Visible = True
        End Try

        ' This also falls back to text when no exception was raised but the temp file is gone.
        If Not File.Exists(Me.sTempFileResults) Then
            Me.WebBrowser1.Visible = False
            Me.btnPrint.Visible = False
            Me.txtResults.Visible = True
        End If


        Me.statusBar1.Visible = False
        Me.Panel2.Visible = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimumSize = System.Drawing.Size.Empty
        Me.MaximumSize = System.Drawing.Size.Empty
        Me.Text = "FenreRel - Results: " & Int((100 / Me.iTotalQuestions) * HC) & "% (" & HC & " of " & Me.iTotalQuestions & " Correct)" & qqq

        Try : SaveSetting("Jordan Sample\FenreRel", "Results", "LastDate", Now().ToString) : Catch ex As Exception : End Try
        ' Fields in this history value are joined by "/". Slashes inside the file name, title and
        ' times are stored as "\/". The question entries go last and keep their own bare "/"
        ' separators. The section holds one value per session, named by the session GUID.
        Try : SaveSetting("Jordan Sample\FenreRel", "Results\" & Me.sGUID, CStr(Me.sSessionGUID), Replace(Trim(System.IO.Path.GetFileName(Me.sSourceFileName)), "/", "\/") & "/" & Replace(Trim(Me.lblTestName.Text), "/", "\/") & "/" & Int((100 / Me.iTotalQuestions) * HC) & "/" & HC & " of " & Me.iTotalQuestions & "/" & Replace(Me.sBeginTime, "/", "\/") & "/" & Replace(Me.sFinishTime, "/", "\/") & "/" & QuestionGUIDS) : SaveSetting("Jordan Sample\FenreRel", "Results\" & Me.sGUID, "", Trim(Me.lblTestName.Text)) : Catch ex As Exception : End Try


        Try
            ' A missing, non-numeric or below-1 count restarts at 1. Otherwise it goes up by one.
            ' Trim removes the leading space that Str puts before a positive number.
            Dim qqg As String = GetSetting("Jordan Sample\FenreRel", "Results", "Count", "0")
            If IsNumeric(qqg) Then
                If Val(qqg) < 1 Then
                    SaveSetting("Jordan Sample\FenreRel", "Results", "Count", "1")
                Else
                    SaveSetting("Jordan Sample\FenreRel", "Results", "Count", Trim(Str(Val(qqg) + 1)))
                End If
            Else
                SaveSetting("Jordan Sample\FenreRel", "Results", "Count", "1")
            End If
        Catch ex As Exception
        End Try

        If Me.sResultsHTML = "" And Me.sResults = "" Then
            Me.btnSaveResults.Enabled = False
            Me.btnCopy.Enabled = False
            Me.btnPrint.Enabled = False
        End If
        Try : frmImage.Hide() : Catch ex As Exception : End Try
        Try : frmImage2.Hide() : Catch ex As Exception : End Try
        Try : frmImage3.Hide() : Catch ex As Exception : End Try
        With Me
            .Width = 800
            .Height = 600
            ' The window is centred on the primary screen's working area.
            .Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (.Width / 2)
            .Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (.Height / 2)
            .MinimumSize = New Size(650, 475)
            If Me.WebBrowser1.Visible Then Me.WebBrowser1.Focus()
            If Me.txtResults.Visible Then Me.txtResults.Focus()
            Me.btnExit2.Enabled = True
            Me.btnAbout2.Enabled = True
            Me.btnSaveResults.Enabled = True
            Me.btnCopy.Enabled = True
            Me.btnPrint.Enabled = True
            ' This pumps messages until the browser has finished loading the results page, before
            ' the upload and e-mail below run on this same thread.
            If Me.WebBrowser1.Visible Then Do : Application.DoEvents() : Loop Until Me.WebBrowser1.IsBusy = False
            Application.DoEvents()

            Try
                If Me.bGenerateResultsXML Then
                    ' The file GetTempFileName creates is deleted straight away, so IniFile starts
                    ' without an existing file.
                    Dim sTempFileResultsXML As String = Path.GetTempFileName()
                    Try
                        IO.File.Delete(sTempFileResultsXML)
                        Dim xmlR As New IniFile(sTempFileResultsXML)
                        xmlR.WriteString("results", "title", Trim(Me.lblTestName.Text))
                        xmlR.WriteString("results", "clientversion", Application.ProductVersion)
                        ' The dots are removed from versions, so "1.2.3" is written as "123".
                        xmlR.WriteString("results", "quizversion", Replace(Me.sQuizPackageVersion, ".", ""))
                        xmlR.WriteString("results", "version", Replace(Me.sResultsCurrentVersion, ".", ""))
                        xmlR.WriteString("results", "originalfilename", Me.sOriginalFileName)
                        xmlR.WriteString("results", "actualfilename", Path.GetFileName(Me.sQuestionFileName))
                        ' DateTime.Parse throws on text it cannot read. The outer Catch then skips
                        ' the upload, and the temp file is still deleted below.
                        xmlR.WriteString("results", "datecreated", DateTime.Parse(Me.sDateCreated).ToString)
                        xmlR.WriteString("results", "datestart", DateTime.Parse(Me.sBeginTime).ToString)
                        xmlR.WriteString("results", "dateend", DateTime.Parse(Me.sFinishTime).ToString)
                        xmlR.WriteString("results", "author", Me.sPackageAuthor)
                        ' An "@" inside the user or machine name is written as "\@", so the bare
                        ' "@" between them stays the only separator.
                        xmlR.WriteString("results", "taker", Replace(System.Environment.UserName, "@", "\@") & "@" & Replace(System.Environment.MachineName, "@", "\@"))
                        xmlR.WriteString("results", "authuser", Me.sAuthUser)
                        xmlR.WriteString("results", "authkey", Me.sAuthKey)
                        xmlR.WriteString("results", "score", Trim(Str(Int((100 / Me.iTotalQuestions) * HC))))
                        xmlR.WriteString("results", "pass", CStr(Me.iPassMark))
                        xmlR.WriteString("results", "time", CStr(Me.iTimeLimit))
                        xmlR.WriteString("results", "alphalist", IIf(Me.bAlphaList, "yes", "no"))
                        xmlR.WriteString("results", "quizguid", Me.sGUID)
                        xmlR.WriteString("results", "guid", CStr(Me.sSessionGUID))
                        Dim tmpCQAnswersCount As Integer = 0
                        For qq = 1 To Me.iTotalQuestions
                            tmpCQAnswersCount = 0
                            If Me.aAnswer1(qq) <> "" Then tmpCQAnswersCount = tmpCQAnswersCount + 1
                            If Me.aAnswer2(qq) <> "" Then tmpCQAnswersCount = tmpCQAnswersCount + 1
                            If Me.aAnswer3(qq) <> "" Then tmpCQAnswersCount = tmpCQAnswersCount + 1
                            If Me.aAnswer4(qq) <> "" Then tmpCQAnswersCount = tmpCQAnswersCount + 1
                            If Me.aAnswer5(qq) <> "" Then tmpCQAnswersCount = tmpCQAnswersCount + 1
                            If Me.aAnswer6(qq) <> "" Then tmpCQAnswersCount = tmpCQAnswersCount + 1
                            ' The original question number is written only for randomized quizzes.
                            If Me.bRandomizedQuiz Then xmlR.WriteString("question" & qq, "question", Me.aOrderList(qq))
                            xmlR.WriteString("question" & qq, "answers", tmpCQAnswersCount)
                            xmlR.WriteString("question" & qq, "answer", Me.aAnswers(qq))
                            xmlR.WriteString("question" & qq, "correct", Me.aCorrectAnswers(qq))
                        Next

                        ShowStatus("Uploading Results", True, True, True, True)
                        Dim touri As Object = GetSetting("Jordan Sample\FenreRel", "Settings", "ResultsUploadURL", "https://www.quizresults.example/frontend/results/postresults.php")
                        Try
                            Dim wc As WebClient = New WebClient()
                            Dim bres() As Byte = wc.UploadFile(touri, "POST", sTempFileResultsXML)
                            Dim htmlChars = New ASCIIEncoding()
                            ' The reply is checked case-insensitively for the success tag. A
                            ' failed reply gets one more upload, and the result of that second
                            ' upload is not checked.
                            If InStr(LCase(htmlChars.GetString(bres)), "<result>success</result>") = 0 Then
                                bres = wc.UploadFile(touri, "POST", sTempFileResultsXML)
                            End If
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                    ' The status is cleared and the temp file deleted whether or not the upload
                    ' succeeded.
                    ShowStatus("", False, True, True, False)
                    Try : IO.File.Delete(sTempFileResultsXML) : Catch ex As Exception : End Try
                End If

                If Me.bEmailResults Then
                    ShowStatus("Sending Results", True, True, True, True)
                    Application.DoEvents()
                    ' The plain-text results are wrapped at 80 columns for the e-mail body.
                    EmailResults(TextWrap(Me.sResults, 80), Me.sResultsHTML)
                    ShowStatus("", False, True, True, False)
                    Application.DoEvents()
                End If

                ShowStatus("", False, True, True, False)
            Catch ex As Exception
                ShowStatus("", False, True, True, False)
            End Try

        End With
    End Sub
End Class
