' Turns the finished quiz held on the form into a plain-text report and an HTML report, shows
' them, records a summary in the per-user settings store and, when the flags are set, uploads and
' emails the results. GetResults first builds a header holding a score placeholder, then renders
' each question into its own text and HTML block, and only then computes the score, bar graph and
' pass or fail text to put in place of the placeholder. The HTML is written to a temporary file
' that the embedded browser loads, and the text box is the fallback view. The work relies on the
' form's per-question arrays, read from index 1 to iTotalQuestions, and it overwrites sResults,
' sResultsHTML, sFinishTime and sTempFileResults.
Imports System.IO
Imports System.Net
Imports System.Text
Imports modXML

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bTimedOut picks the out-of-time wording, but only when iTimeLimit is above 0. The method
    ''' also switches the form from quiz layout to a resizable results window, so it should run
    ''' once, after the last answer is recorded.
    ''' </summary>
    Public Sub GetResults(Optional ByVal bTimedOut As Boolean = False)
        Try
            ' Fills the progress bar at the end. Any error from the bar is ignored so that
            ' building the results still goes ahead.
            ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
        Catch ex As Exception
        End Try
        ' Built in the same long date plus long time form as sBeginTime, because the upload
        ' section later runs both through DateTime.Parse.
        Me.sFinishTime = Now().ToLongDateString & " " & Now().ToLongTimeString

        Try
            ' Turns tab stops off on the form and on both panels, then turns them back on below
            ' for only the result-view buttons, the browser and the text box, so Tab moves through
            ' the results screen alone.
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

        ' The header is built in two parallel forms: plain text, and HTML with the test name
        ' passed through htmlentities.
        Me.sResults = "FenreRel" & vbNewLine & _
                      "Results For """ & Trim(Me.lblTestName.Text) & """:" & vbNewLine & _
                      "---------------------------------------------------------" & vbNewLine
        Me.sResults = Me.sResults & "Started At " & Me.sBeginTime & vbNewLine & _
                      "Finished At " & Me.sFinishTime & vbNewLine

        Me.sResultsHTML = "<b><font size=""+2"">FenreRel<br />Results For """ & Me.htmlentities(Trim(Me.lblTestName.Text)) & """:</font></b><br />" & vbCrLf & _
                          "<hr style=""margin: 0px; padding: 0px"" align=""left"" width=""80%"">" & vbCrLf
        Me.sResultsHTML = Me.sResultsHTML & "Started At " & Me.sBeginTime & "<br />" & vbNewLine & _
                          "Finished At " & Me.sFinishTime & "<br />" & vbNewLine

        ' The And here is the non-short-circuit Boolean And. If bTimedOut is set but no limit is
        ' set, the plain Else branch runs and no time line is written.
        If (bTimedOut And Me.iTimeLimit > 0) Then
            Me.sResults = Me.sResults & vbCrLf & "Sorry, But You Ran Out Of Time!" & vbCrLf & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "<br /><font size=""+1""><b>Sorry, But You Ran Out Of Time!</b></font><br />" & vbCrLf & "&nbsp;<br />" & vbCrLf
        ElseIf (Me.iTimeLimit > 0 And Not bTimedOut) Then
            ' The value is split as a count of seconds. For example, 125 gives Int(125 / 60) = 2
            ' and 125 Mod 60 = 5, so the line reads "2m 5s Remaining".
            Me.sResults = Me.sResults & "Finished With " & CStr(Int(Me.iTimeLimitMS / 60)) & "m " & (Me.iTimeLimitMS Mod 60) & "s Remaining" & vbCrLf & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "Finished With " & CStr(Int(Me.iTimeLimitMS / 60)) & "m " & (Me.iTimeLimitMS Mod 60) & "s Remaining<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf
        Else
            Me.sResults = Me.sResults & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf
        End If

        Me.sResults = Me.sResults & "<%%__results_total__%%>" & vbCrLf
        Me.sResultsHTML = Me.sResultsHTML & "<%%__results_total__%%><br />" & vbCrLf

        Dim sSelection As String = ""
        Dim iCountCorrect As Integer = 0
        Dim iCountWrong As Integer = 0
        Dim sQuestionResults As String = ""
        Dim iAnswerCount As Integer = 0
        ShowStatus("Generating Results", True, True, True, False)

        ' Keeps a copy of the finished header, because inside the loop Me.sResults and
        ' Me.sResultsHTML are reused as a buffer for one question at a time.
        Dim _sResults As String = Me.sResults
        Dim _sResultsHTML As String = Me.sResultsHTML

        Dim sPassFail, sBarGraphHTML, sBarGraph, sScoreHTML, sScoreText As String
        Dim iQuestion As Integer

        Dim arrResults As New System.Collections.ArrayList()
        Dim arrResultsHTML As New System.Collections.ArrayList()

        ' Each pass resets both buffers and adds one question's text block and HTML block to the
        ' two ArrayLists, which are joined after the loop.
        For iQuestion = 1 To Me.iTotalQuestions
            Me.sResults = ""
            Me.sResultsHTML = ""

            ' In a randomized quiz, aOrderList gives the question's source position, shown in
            ' parentheses. For example, "Question #2 of 10 (7)".
            Me.sResults = Me.sResults & "Question #" & iQuestion & " of " & Me.iTotalQuestions & IIf(Me.bRandomizedQuiz, " (" & Me.aOrderList(iQuestion) & ")", "") & ":" & vbCrLf & _
                          "----------------------------------" & vbCrLf & vbCrLf
            Me.sResults = Me.sResults & "Question: " & Me.aQuestions(iQuestion) & vbCrLf & vbCrLf & "Answers:" & vbCrLf & vbCrLf
            Me.sResultsHTML = Me.sResultsHTML & "<font size=""+1""><b>Question #" & iQuestion & " of " & Me.iTotalQuestions & IIf(Me.bRandomizedQuiz, " (" & Me.aOrderList(iQuestion) & ")", "") & ":</b></font>" & _
                                                "<br />" & vbNewLine & "<hr style=""margin: 0px; padding: 0px"" align=""left"" width=""400"">" & vbNewLine
            Me.sResultsHTML = Me.sResultsHTML & "<b>Question:</b> " & Me.htmlentities(Me.aQuestions(iQuestion)) & vbCrLf & "<br />&nbsp;<br /><b>Possible Answers:</b><br />&nbsp;<br />" & vbCrLf

            ' A slot with empty text is skipped, so a question can list fewer than six answers.
            ' The number or letter stays tied to the slot, not to its place in the list.
            If Me.aAnswer1(iQuestion) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "A.) ", "1.) ") & Me.aAnswer1(iQuestion) & vbCrLf
            End If
            If Me.aAnswer2(iQuestion) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "B.) ", "2.) ") & Me.aAnswer2(iQuestion) & vbCrLf
            End If
            If Me.aAnswer3(iQuestion) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "C.) ", "3.) ") & Me.aAnswer3(iQuestion) & vbCrLf
            End If
            If Me.aAnswer4(iQuestion) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "D.) ", "4.) ") & Me.aAnswer4(iQuestion) & vbCrLf
            End If
            If Me.aAnswer5(iQuestion) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "E.) ", "5.) ") & Me.aAnswer5(iQuestion) & vbCrLf
            End If
            If Me.aAnswer6(iQuestion) <> "" Then
                Me.sResults = Me.sResults & vbTab & vbTab & IIf(Me.bAlphaList, "F.) ", "6.) ") & Me.aAnswer6(iQuestion) & vbCrLf
            End If

            ' The HTML list bolds the slot whose number equals aCorrectAnswers. Each closing tag
            ' is appended after that answer's line break.
            Me.sResultsHTML = Me.sResultsHTML & "<blockquote>" & vbCrLf
            If Me.aAnswer1(iQuestion) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(iQuestion) = 1, "<b>", "") & IIf(Me.bAlphaList, "A.) ", "1.) ") & Me.htmlentities(Me.aAnswer1(iQuestion)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(iQuestion) = 1, "</b>", "")
            End If
            If Me.aAnswer2(iQuestion) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(iQuestion) = 2, "<b>", "") & IIf(Me.bAlphaList, "B.) ", "2.) ") & Me.htmlentities(Me.aAnswer2(iQuestion)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(iQuestion) = 2, "</b>", "")
            End If
            If Me.aAnswer3(iQuestion) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(iQuestion) = 3, "<b>", "") & IIf(Me.bAlphaList, "C.) ", "3.) ") & Me.htmlentities(Me.aAnswer3(iQuestion)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(iQuestion) = 3, "</b>", "")
            End If
            If Me.aAnswer4(iQuestion) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(iQuestion) = 4, "<b>", "") & IIf(Me.bAlphaList, "D.) ", "4.) ") & Me.htmlentities(Me.aAnswer4(iQuestion)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(iQuestion) = 4, "</b>", "")
            End If
            If Me.aAnswer5(iQuestion) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(iQuestion) = 5, "<b>", "") & IIf(Me.bAlphaList, "E.) ", "5.) ") & Me.htmlentities(Me.aAnswer5(iQuestion)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(iQuestion) = 5, "</b>", "")
            End If
            If Me.aAnswer6(iQuestion) <> "" Then
                Me.sResultsHTML = Me.sResultsHTML & vbTab & vbTab & IIf(Me.aCorrectAnswers(iQuestion) = 6, "<b>", "") & IIf(Me.bAlphaList, "F.) ", "6.) ") & Me.htmlentities(Me.aAnswer6(iQuestion)) & "<br />" & vbCrLf & IIf(Me.aCorrectAnswers(iQuestion) = 6, "</b>", "")
            End If
            Me.sResultsHTML = Me.sResultsHTML & vbCrLf & "</blockquote>" & vbCrLf

            ' 0 means the question was not answered. Only 1 to 6 map to answer slots. sSelection
            ' first holds the chosen text, and for a wrong answer it is overwritten with the
            ' correct text further down.
            If Me.aAnswers(iQuestion) = 0 Then
                sSelection = "No Answer Selected"
            End If
            If Me.aAnswers(iQuestion) = 1 Then
                sSelection = Me.aAnswer1(iQuestion)
            End If
            If Me.aAnswers(iQuestion) = 2 Then
                sSelection = Me.aAnswer2(iQuestion)
            End If
            If Me.aAnswers(iQuestion) = 3 Then
                sSelection = Me.aAnswer3(iQuestion)
            End If
            If Me.aAnswers(iQuestion) = 4 Then
                sSelection = Me.aAnswer4(iQuestion)
            End If
            If Me.aAnswers(iQuestion) = 5 Then
                sSelection = Me.aAnswer5(iQuestion)
            End If
            If Me.aAnswers(iQuestion) = 6 Then
                sSelection = Me.aAnswer6(iQuestion)
            End If

            ' Counts the answer slots with non-empty text, for the per-question summary saved to
            ' settings.
            iAnswerCount = 0
            If Me.aAnswer1(iQuestion) <> "" Then iAnswerCount = iAnswerCount + 1
            If Me.aAnswer2(iQuestion) <> "" Then iAnswerCount = iAnswerCount + 1
            If Me.aAnswer3(iQuestion) <> "" Then iAnswerCount = iAnswerCount + 1
            If Me.aAnswer4(iQuestion) <> "" Then iAnswerCount = iAnswerCount + 1
            If Me.aAnswer5(iQuestion) <> "" Then iAnswerCount = iAnswerCount + 1
            If Me.aAnswer6(iQuestion) <> "" Then iAnswerCount = iAnswerCount + 1
            ' Adds one record per question in the form
            ' "question_order:answerCount:chosen:correct", with "/" between records and none after
            ' the last. For example, question 2 from source position 5, with 4 answers, chosen 3
            ' and correct 1, gives "2_5:4:3:1".
            sQuestionResults = sQuestionResults & iQuestion & "_" & Me.aOrderList(iQuestion) & ":" & iAnswerCount & ":" & Me.aAnswers(iQuestion) & ":" & Me.aCorrectAnswers(iQuestion) & IIf(iQuestion < Me.iTotalQuestions, "/", "")

            ' The slot number prefix is shown only when an answer was chosen. Unanswered questions
            ' print just "No Answer Selected".
            Me.sResults = Me.sResults & vbNewLine & "You Answered: " & IIf(Me.aAnswers(iQuestion) <> 0, Me.AlphaConvert(Me.aAnswers(iQuestion)) & ".) ", "") & sSelection & vbNewLine
            Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbNewLine & "<b>You Answered:</b> " & IIf(Me.aAnswers(iQuestion) <> 0, Me.htmlentities(Me.AlphaConvert(Me.aAnswers(iQuestion))) & ".) ", "") & Me.htmlentities(sSelection) & "<br />" & vbNewLine

            ' A chosen value of 0 never equals a correct answer between 1 and 6, so an unanswered
            ' question counts as wrong.
            If Me.aCorrectAnswers(iQuestion) = Me.aAnswers(iQuestion) Then
                Me.sResults = Me.sResults & vbNewLine & "You Are Correct!"
                Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "<b>You Are Correct!</b>"
                iCountCorrect = iCountCorrect + 1
            Else
                ' Replaces the chosen text in sSelection with the correct answer's text, so the
                ' line below can show it.
                If Me.aCorrectAnswers(iQuestion) = 1 Then
                    sSelection = Me.aAnswer1(iQuestion)
                End If
                If Me.aCorrectAnswers(iQuestion) = 2 Then
                    sSelection = Me.aAnswer2(iQuestion)
                End If
                If Me.aCorrectAnswers(iQuestion) = 3 Then
                    sSelection = Me.aAnswer3(iQuestion)
                End If
                If Me.aCorrectAnswers(iQuestion) = 4 Then
                    sSelection = Me.aAnswer4(iQuestion)
                End If
                If Me.aCorrectAnswers(iQuestion) = 5 Then
                    sSelection = Me.aAnswer5(iQuestion)
                End If
                If Me.aCorrectAnswers(iQuestion) = 6 Then
                    sSelection = Me.aAnswer6(iQuestion)
                End If
                ' When bUnregistered is set, the correct slot's text is empty and its number is
                ' above 3, a fixed notice is printed in place of the answer text.
                Me.sResults = Me.sResults & vbNewLine & "You Are Incorrect!" & vbNewLine & "The Correct Answer Is: " & Me.AlphaConvert(Me.aCorrectAnswers(iQuestion)) & ".) " & IIf(Me.bUnregistered = True And sSelection = "" And Me.aCorrectAnswers(iQuestion) > 3, "UNKNOWN ANSWER - Feature not available in Trial Version!", sSelection)
                Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "<b>You Are Incorrect!</b><br />" & vbCrLf & "<b>The Correct Answer Is:</b> " & Me.AlphaConvert(Me.aCorrectAnswers(iQuestion)) & ".) " & Me.htmlentities(IIf(Me.bUnregistered = True And sSelection = "" And Me.aCorrectAnswers(iQuestion) > 3, "UNKNOWN ANSWER - Feature not available in Trial Version!", sSelection))

                ' A reason is shown only for a wrong answer, and only if aDescriptions holds more
                ' than whitespace.
                If Trim((Me.aDescriptions(iQuestion))) <> "" Then
                    Me.sResults = Me.sResults & vbNewLine & vbNewLine & "Reason: " & Me.aDescriptions(iQuestion)
                End If
                If Trim((Me.aDescriptions(iQuestion))) <> "" Then
                    Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b>Reason:</b> " & Me.htmlentities((Me.aDescriptions(iQuestion)))
                End If

                iCountWrong = iCountWrong + 1
            End If
            Me.sResults = Me.sResults & vbNewLine & vbNewLine
            Me.sResultsHTML = Me.sResultsHTML & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf

            arrResults.Add(Me.sResults)
            arrResultsHTML.Add(Me.sResultsHTML)
        Next
        ' The score is Int((100 / iTotalQuestions) * iCountCorrect), truncated and not rounded.
        ' For example, 2 of 3 correct gives 66.67, so 66%. The same expression is recomputed
        ' wherever the score appears.
        sScoreText = "Your Score: " & Int((100 / Me.iTotalQuestions) * iCountCorrect) & "%<%%__bargraph__%%>" & vbNewLine & "You Answered " & iCountCorrect & " Question(s) Out Of " & Me.iTotalQuestions & " Correctly."
        sScoreHTML = "<b><font size=""+1"">Your Score: " & Int((100 / Me.iTotalQuestions) * iCountCorrect) & "%</font><%%__bargraph__%%>" & "You Answered " & iCountCorrect & " Question(s) Out Of " & Me.iTotalQuestions & " Correctly.</b>"

        ' The text bar has 50 underscores, so each mark stands for 2%. Replace turns the first
        ' score/2 underscores into "|". For example, 2 of 4 correct is 50%, which gives 25 marks.
        sBarGraph = vbNewLine & vbNewLine & "0% [__________________________________________________] 100%" & vbNewLine
        sBarGraph = Replace(sBarGraph, "_", "|", 1, Int((100 / Me.iTotalQuestions) * iCountCorrect) / 2, CompareMethod.Text)

        sScoreText = Replace(sScoreText, "<%%__bargraph__%%>", sBarGraph, 1, -1, CompareMethod.Text)


        ' The HTML bar is a 400-pixel table with two cells: a blue cell score*4 pixels wide and a
        ' white cell filling the rest. For example, 50% gives widths of 200 and 200.
        sBarGraphHTML = "<table width=""500"" border=""0"" cellspacing=""4"" cellpadding=""0"">" & vbNewLine & _
                "  <tr>" & vbNewLine & _
                "    <td align=""right"" valign=""middle"">0%</td>" & vbNewLine & _
                "    <td align=""center"" valign=""middle""><table border=""0"" cellpadding=""0"" cellspacing=""0"" style=""border: 1px solid #000000; height: 20px;"" width=""400"">" & vbNewLine & _
                "  <tr>" & vbNewLine & _
                "    <td width=""" & Int((100 / Me.iTotalQuestions) * iCountCorrect) * 4 & """ bgcolor=""#0000ff"" style=""background: #0000ff""></td>" & vbNewLine & _
                "    <td width=""" & 400 - (Int((100 / Me.iTotalQuestions) * iCountCorrect) * 4) & """ bgcolor=""#ffffff"" style=""background: #ffffff""></td>" & vbNewLine & _
                "  </tr>" & vbNewLine & _
                "</table></td>" & vbNewLine & _
                "    <td valign=""middle"" align=""left"">100%</td>" & vbNewLine & _
                "  </tr>" & vbNewLine & _
                "</table>" & vbNewLine
        sScoreHTML = Replace(sScoreHTML, "<%%__bargraph__%%>", sBarGraphHTML, 1, -1, CompareMethod.Text)

        sPassFail = ""

        ' A pass mark of 0 or less shows no pass or fail text, and sPassFail stays empty, so the
        ' window and HTML titles get no suffix.
        If Me.iPassMark > 0 Then
            ' The pass test compares the truncated score, so 66.67% counts as 66 against the pass
            ' mark. sPassFail is reused in both the window title and the HTML title.
            If Int((100 / Me.iTotalQuestions) * iCountCorrect) >= Me.iPassMark Then
                sScoreText = sScoreText & vbNewLine & vbNewLine & "Congratulations! You Have Passed!"
                sScoreHTML = sScoreHTML & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b><font size=""+2"">Congratulations! You Have Passed!</font></b>"
                sPassFail = " - You Passed!"
            Else
                sScoreText = sScoreText & vbNewLine & vbNewLine & "Sorry, But You Have Failed."
                sScoreText = sScoreText & vbNewLine & "A Score Of " & Me.iPassMark & "% Or Higher Is Required To Pass"
                sScoreHTML = sScoreHTML & "<br />" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b><font size=""+2"">Sorry, But You Have Failed.</font></b>"
                sScoreHTML = sScoreHTML & "<br />" & vbCrLf & "<b>A Score Of " & Me.iPassMark & "% Or Higher Is Required To Pass</b>"
                sPassFail = " - You Failed! (A Score Of " & Me.iPassMark & "% Or Above Is Required)"
            End If
        End If

        ' Puts a divider and the "Detailed Results" heading after the score block, so the question
        ' blocks follow it once the placeholder is replaced.
        sScoreText = sScoreText & vbNewLine & "--------------------------------------------------------------------" & vbNewLine & vbNewLine & "Detailed Results:" & vbNewLine & vbNewLine

        sScoreHTML = sScoreHTML & "<br />" & vbCrLf & "<hr style=""margin: 0px; padding: 0px"" align=""left"" width=""80%"">" & vbCrLf & "&nbsp;<br />" & vbCrLf & "<b>Detailed Results:</b><br />" & vbCrLf & "&nbsp;<br />" & vbCrLf

        ' Restores the header saved before the loop and appends the question blocks in order. The
        ' placeholder is still in the header, so the score is put in place only after this join.
        Me.sResults = _sResults & Join(arrResults.ToArray(), "")
        Me.sResultsHTML = _sResultsHTML & Join(arrResultsHTML.ToArray(), "")

        arrResults.Clear()
        arrResultsHTML.Clear()
        arrResults = Nothing
        arrResultsHTML = Nothing
        Me.sResults = Replace(Me.sResults, "<%%__results_total__%%>", sScoreText, 1, -1, CompareMethod.Text)
        Me.sResultsHTML = Replace(Me.sResultsHTML, "<%%__results_total__%%>", sScoreHTML, 1, -1, CompareMethod.Text)

        ' Wraps the body in a full HTML document. Meta tags carry the product name and version
        ' from the assembly's file version info, plus the quiz and session GUIDs. The title
        ' repeats the score text used for the window title.
        Me.sResultsHTML = "<html>" & vbNewLine & _
                          "  <head>" & vbNewLine & _
                          "    <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & vbNewLine & _
                          "    <meta name=""GENERATOR"" content=""" & Me.htmlentities(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " version " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion) & " by Jordan Sample"">" & vbNewLine & _
                          "    <meta name=""FenreRel_QGID"" content=""" & Me.sGUID & """>" & vbNewLine & _
                          "    <meta name=""FenreRel_QSID"" content=""" & Me.sSessionGUID & """>" & vbCrLf & _
                          "    <title>" & "FenreRel - Results: " & Int((100 / Me.iTotalQuestions) * iCountCorrect) & "% (" & iCountCorrect & " of " & Me.iTotalQuestions & " Correct)" & sPassFail & "</title>" & vbNewLine & _
                          "  </head>" & vbNewLine & _
                          "<body>" & vbNewLine & _
                          "<span style=""font-family:'Courier New', Courier, monospace;"">" & vbNewLine & _
                          Me.sResultsHTML & _
                          "</span>" & vbNewLine & _
                          "</body>" & vbNewLine & _
                          "</html>" & vbNewLine

        ' The quiz and session GUIDs are appended to the text version only after the HTML is
        ' finished. In the HTML they appear only as meta tags.
        Me.sResults = Me.sResults & vbNewLine & vbNewLine & "------------------------------------------" & vbNewLine & "QGID: " & Me.sGUID
        Me.sResults = Me.sResults & vbNewLine & "QSID: " & Me.sSessionGUID

        Me.Panel2.Dock = DockStyle.Fill
        Me.txtResults.Text = Me.sResults

        Try
            ' GetTempFileName creates an empty file, which is then filled with the HTML and loaded
            ' into the browser. If any step throws, the HTML string is cleared and the view falls
            ' back to the text box, with Print hidden.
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

        ' A second fallback to the text box, used when the temporary file path held in
        ' sTempFileResults does not exist.
        If Not File.Exists(Me.sTempFileResults) Then
            Me.WebBrowser1.Visible = False
            Me.btnPrint.Visible = False
            Me.txtResults.Visible = True
        End If


        ' Turns the fixed-size quiz window into a resizable, maximizable results window, and
        ' removes the old size limits before the new size is set below.
        Me.statusBar1.Visible = False
        Me.Panel2.Visible = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimumSize = System.Drawing.Size.Empty
        Me.MaximumSize = System.Drawing.Size.Empty
        Me.Text = "FenreRel - Results: " & Int((100 / Me.iTotalQuestions) * iCountCorrect) & "% (" & iCountCorrect & " of " & Me.iTotalQuestions & " Correct)" & sPassFail

        ' Records when the last results were made, then stores a summary under a section named by
        ' the quiz GUID and keyed by the session GUID. The summary holds file name, test name,
        ' score, count, start, finish and question records, joined by "/" after each "/" in the
        ' text fields is turned into "\/". Storage errors are ignored.
        Try : SaveSetting("Jordan Sample\FenreRel", "Results", "LastDate", Now().ToString) : Catch ex As Exception : End Try
        Try : SaveSetting("Jordan Sample\FenreRel", "Results\" & Me.sGUID, Me.sSessionGUID, Replace(Trim(System.IO.Path.GetFileName(Me.sSourceFileName)), "/", "\/") & "/" & Replace(Trim(Me.lblTestName.Text), "/", "\/") & "/" & Int((100 / Me.iTotalQuestions) * iCountCorrect) & "/" & iCountCorrect & " of " & Me.iTotalQuestions & "/" & Replace(Me.sBeginTime, "/", "\/") & "/" & Replace(Me.sFinishTime, "/", "\/") & "/" & sQuestionResults) : SaveSetting("Jordan Sample\FenreRel", "Results\" & Me.sGUID, "", Trim(Me.lblTestName.Text)) : Catch ex As Exception : End Try


        Try
            ' Keeps a running total of result runs. A missing, non-numeric or below-1 stored value
            ' restarts the count at 1, and any other value goes up by one.
            Dim sCount As String = GetSetting("Jordan Sample\FenreRel", "Results", "Count", "0")
            If IsNumeric(sCount) Then
                If Val(sCount) < 1 Then
                    SaveSetting("Jordan Sample\FenreRel", "Results", "Count", "1")
                Else
                    SaveSetting("Jordan Sample\FenreRel", "Results", "Count", Trim(Str(Val(sCount) + 1)))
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
        ' Sizes the window to 800x600 and centres it on the primary screen's working area. The
        ' 650x475 minimum is set after the size, because the limits were cleared above.
        With Me
            .Width = 800
            .Height = 600
            .Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (.Width / 2)
            .Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (.Height / 2)
            .MinimumSize = New Size(650, 475)
            ' Puts focus on whichever view, browser or text box, ended up visible after the
            ' fallback checks.
            If Me.WebBrowser1.Visible Then Me.WebBrowser1.Focus()
            If Me.txtResults.Visible Then Me.txtResults.Focus()
            Me.btnExit2.Enabled = True
            Me.btnAbout2.Enabled = True
            Me.btnSaveResults.Enabled = True
            Me.btnCopy.Enabled = True
            Me.btnPrint.Enabled = True
            ' Pumps window messages until the browser has finished loading the temporary file, so
            ' the page is ready before any upload or email runs.
            If Me.WebBrowser1.Visible Then Do : Application.DoEvents() : Loop Until Me.WebBrowser1.IsBusy = False
            Application.DoEvents()

            Try
                If Me.bGenerateResultsXML Then
                    ' Takes a unique temporary path and deletes the empty file, so IniFile starts
                    ' from a path with no file on it.
                    Dim sTempFileResultsXML As String = Path.GetTempFileName()
                    Try
                        IO.File.Delete(sTempFileResultsXML)
                        Dim xmlR As New IniFile(sTempFileResultsXML)
                        xmlR.WriteString("results", "title", Trim(Me.lblTestName.Text))
                        xmlR.WriteString("results", "clientversion", Application.ProductVersion)
                        xmlR.WriteString("results", "quizversion", Replace(Me.sQuizPackageVersion, ".", ""))
                        xmlR.WriteString("results", "version", Replace(Me.sResultsCurrentVersion, ".", ""))
                        xmlR.WriteString("results", "originalfilename", Me.sOriginalFileName)
                        xmlR.WriteString("results", "actualfilename", Path.GetFileName(Me.sQuestionFileName))
                        ' DateTime.Parse needs the stored date strings to be readable under the
                        ' current culture. If a parse throws, the inner Catch skips the remaining
                        ' writes and the upload.
                        xmlR.WriteString("results", "datecreated", DateTime.Parse(Me.sDateCreated).ToString)
                        xmlR.WriteString("results", "datestart", DateTime.Parse(Me.sBeginTime).ToString)
                        xmlR.WriteString("results", "dateend", DateTime.Parse(Me.sFinishTime).ToString)
                        xmlR.WriteString("results", "author", Me.sPackageAuthor)
                        ' The taker is written as user name "@" machine name. Any "@" inside
                        ' either part is written as "\@", so the separator stays unambiguous.
                        xmlR.WriteString("results", "taker", Replace(System.Environment.UserName, "@", "\@") & "@" & Replace(System.Environment.MachineName, "@", "\@"))
                        xmlR.WriteString("results", "authuser", Me.sAuthUser)
                        xmlR.WriteString("results", "authkey", Me.sAuthKey)
                        xmlR.WriteString("results", "score", Trim(Str(Int((100 / Me.iTotalQuestions) * iCountCorrect))))
                        xmlR.WriteString("results", "pass", CStr(Me.iPassMark))
                        xmlR.WriteString("results", "time", CStr(Me.iTimeLimit))
                        xmlR.WriteString("results", "alphalist", IIf(Me.bAlphaList, "yes", "no"))
                        xmlR.WriteString("results", "quizguid", Me.sGUID)
                        xmlR.WriteString("results", "guid", Me.sSessionGUID)
                        Dim iUploadAnswerCount As Integer = 0
                        For iQuestion = 1 To Me.iTotalQuestions
                            iUploadAnswerCount = 0
                            If Me.aAnswer1(iQuestion) <> "" Then iUploadAnswerCount = iUploadAnswerCount + 1
                            If Me.aAnswer2(iQuestion) <> "" Then iUploadAnswerCount = iUploadAnswerCount + 1
                            If Me.aAnswer3(iQuestion) <> "" Then iUploadAnswerCount = iUploadAnswerCount + 1
                            If Me.aAnswer4(iQuestion) <> "" Then iUploadAnswerCount = iUploadAnswerCount + 1
                            If Me.aAnswer5(iQuestion) <> "" Then iUploadAnswerCount = iUploadAnswerCount + 1
                            If Me.aAnswer6(iQuestion) <> "" Then iUploadAnswerCount = iUploadAnswerCount + 1
                            ' Writes one section per question, "question1" to "questionN". The
                            ' source position is written only for randomized quizzes, and the
                            ' answer count is recomputed the same way as in the display loop.
                            If Me.bRandomizedQuiz Then xmlR.WriteString("question" & iQuestion, "question", Me.aOrderList(iQuestion))
                            xmlR.WriteString("question" & iQuestion, "answers", iUploadAnswerCount)
                            xmlR.WriteString("question" & iQuestion, "answer", Me.aAnswers(iQuestion))
                            xmlR.WriteString("question" & iQuestion, "correct", Me.aCorrectAnswers(iQuestion))
                        Next

                        ShowStatus("Uploading Results", True, True, True, True)
                        ' The upload address comes from the settings store and falls back to a
                        ' built-in address when none is set.
                        Dim sUploadURL As String = GetSetting("Jordan Sample\FenreRel", "Settings", "ResultsUploadURL", "https://www.quizresults.example/frontend/results/postresults.php")
                        Try
                            Dim wc As WebClient = New WebClient()
                            ' The response is decoded as ASCII, lowercased and searched for the
                            ' success element. If it is missing, the file is sent once more and
                            ' that second response is not checked. Network errors are ignored.
                            Dim bres() As Byte = wc.UploadFile(sUploadURL, "POST", sTempFileResultsXML)
                            Dim htmlChars = New ASCIIEncoding()
                            If InStr(LCase(htmlChars.GetString(bres)), "<result>success</result>") = 0 Then
                                bres = wc.UploadFile(sUploadURL, "POST", sTempFileResultsXML)
                            End If
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                    ' Clears the status and removes the temporary file whether or not the upload
                    ' worked.
                    ShowStatus("", False, True, True, False)
                    Try : IO.File.Delete(sTempFileResultsXML) : Catch ex As Exception : End Try
                End If

                If Me.bEmailResults Then
                    ShowStatus("Sending Results", True, True, True, True)
                    Application.DoEvents()
                    ' The plain-text version is wrapped to 80 columns for email. The HTML document
                    ' is passed as it stands.
                    EmailResults(TextWrap(Me.sResults, 80), Me.sResultsHTML)
                    ShowStatus("", False, True, True, False)
                    Application.DoEvents()
                End If

                ' The status line is cleared on both the normal path and the error path, so a
                ' failed upload or email never leaves a progress message showing.
                ShowStatus("", False, True, True, False)
            Catch ex As Exception
                ShowStatus("", False, True, True, False)
            End Try

        End With
    End Sub
End Class
