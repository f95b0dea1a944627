Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The player's jobs, worked through its own window as a user works them.
''' </summary>
Public Class PlayerTests

    ''' <summary>
    ''' This two-question sample carries a two-minute time limit. WriteQuiz uses it as the template
    ''' for each tailored quiz.
    ''' </summary>
    Private ReadOnly sSample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "sample.ezqt")

    ''' <summary>A plain XML quiz of two questions with these extra quiz and ezqt items.</summary>
    Private Function WriteQuiz(ByVal sQuizItems As String, Optional ByVal sEzqtItems As String = "") As String
        ' Every call writes the same temp name, so it returns one file per test folder rather than
        ' accumulating copies.
        Dim sFile As String = Path.Combine(TempFolder(), "quiz.ezqt")
        ' The time item is replaced by sQuizItems, so a quiz with options has no time limit unless
        ' the options give one. Passing an empty string just removes the limit. The ezqt items go
        ' right after the version item. Both Replace calls match exact text, so a change to the
        ' sample's spacing silently leaves the file as it was.
        File.WriteAllText(sFile, File.ReadAllText(sSample).Replace("<item key=""time"" value=""2"" />", sQuizItems).Replace("<item key=""version"" value=""1.0.3"" />", "<item key=""version"" value=""1.0.3"" />" & sEzqtItems))
        Return sFile
    End Function

    ''' <summary>Chooses an answer by clicking its text, then goes on with Next (or Finish).</summary>
    Private Sub Answer(ByVal frm As FenreRel1.frmMain, ByVal oText As TextBox)
        ' The answer is chosen by clicking its text box, not its radio button, which is how the
        ' player lets a user pick.
        Click(oText)
        frm.btnNext.PerformClick()
    End Sub

    <Fact>
    Public Sub StartAsksForAPackageAndAsksAgainFromTheClickHerePrompt()
        Ui.Run(Sub()
                   ' No package path is given, so the player shows its warning and leaves the time
                   ' label as a prompt to choose one.
                   Dim frm As FenreRel1.frmMain = NewPlayer(Nothing)
                   Assert.Equal("You must select an FenreRel Quiz Package File!", Ui.Shown.Last())
                   Assert.Equal("Click Here to Select a Quiz Package...", frm.lblTimeLimit.Text)
                   ' The queued path is what the file dialog returns when the prompt label is
                   ' clicked.
                   Ui.Answers.Enqueue(sSample)
                   Click(frm.lblTimeLimit)
                   Assert.Equal(" Sample Quiz ", frm.lblTitle2.Text)
                   Assert.Equal("Time Limit: 2 Minute(s)", frm.lblTimeLimit.Text)
                   Assert.True(frm.btnBegin.Visible)
                   Assert.Equal("FenreRel -  Sample Quiz ", frm.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub AQuizIsTakenWithBeginNextBackAndFinishAndItsResultsShown()
        Ui.Run(Sub()
                   Dim frm As FenreRel1.frmMain = NewPlayer(sSample)
                   frm.btnBegin.PerformClick()
                   Assert.Equal("What is 2 + 2?", frm.lblQuestion.Text)
                   ' Next stays disabled until an answer is chosen on the current question.
                   Assert.False(frm.btnNext.Enabled)
                   Answer(frm, frm.txtAnswer2)
                   Assert.Equal("Which one is a colour?", frm.lblQuestion.Text)
                   ' On the last of the two questions, Next becomes Finish.
                   Assert.Equal("&Finish >>", frm.btnNext.Text)
                   frm.btnBack.PerformClick()
                   ' Going Back restores the answer chosen earlier. Next then returns to the
                   ' second question without answering it again.
                   Assert.True(frm.answer2.Checked)
                   frm.btnNext.PerformClick()
                   Answer(frm, frm.txtAnswer2)
                   ' Answer 2 is right for the first question and wrong for the second. One of two
                   ' gives 50%, which still passes.
                   Assert.Equal("FenreRel - Results: 50% (1 of 2 Correct) - You Passed!", frm.Text)
                   Assert.Contains("You Answered: 2.) Table" & vbNewLine & vbNewLine & "You Are Incorrect!" & vbNewLine & "The Correct Answer Is: 1.) Red", frm.txtResults.Text)
                   Assert.True(frm.btnSaveResults.Enabled And frm.btnPrint.Enabled And frm.btnCopy.Enabled And frm.btnExit2.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheTimeLimitCountsDownAndEndsTheQuizAtZeroKeepingTheChoiceOnScreen()
        Ui.Run(Sub()
                   Dim frm As FenreRel1.frmMain = NewPlayer(sSample)
                   frm.btnBegin.PerformClick()
                   ' Beginning the quiz starts the countdown from the sample's two minutes.
                   Assert.Equal(" Time Remaining: 02m 00s", frm.ToolStripStatusLabel1.Text)
                   ' The test gives the timer's ticks itself.
                   frm.tmrTimeLimit.Enabled = False
                   ' Timer.OnTick is protected, so it is called by reflection. Each call raises
                   ' Tick once, which the player counts as one second.
                   Dim oTick As Reflection.MethodInfo = GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                   oTick.Invoke(frm.tmrTimeLimit, {EventArgs.Empty})
                   Assert.Equal(" Time Remaining: 01m 59s", frm.ToolStripStatusLabel1.Text)
                   Assert.Equal("FenreRel - 01m 59s Remaining -  Sample Quiz ", frm.Text)
                   Click(frm.txtAnswer2)
                   ' The first tick plus these 119 make 120, which is exactly two minutes. The
                   ' last one reaches zero and ends the quiz.
                   For i As Integer = 1 To 119
                       oTick.Invoke(frm.tmrTimeLimit, {EventArgs.Empty})
                   Next
                   Assert.Contains("Sorry, But You Ran Out Of Time!", frm.txtResults.Text)
                   ' The answer clicked before time ran out is still recorded for question 1 and
                   ' scored as correct.
                   Assert.Contains("You Answered: 2.) 4" & vbNewLine & vbNewLine & "You Are Correct!", frm.txtResults.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub PackageOptionsGiveLettersAFakeBackButtonAndARandomSelection()
        Ui.Run(Sub()
                   Dim frm As FenreRel1.frmMain = NewPlayer(WriteQuiz("<item key=""alphalist"" value=""yes"" /><item key=""back"" value=""no"" /><item key=""randomized"" value=""yes"" /><item key=""maxquestions"" value=""1"" />"))
                   Assert.Equal("Total Questions: 1", frm.lblQuestionCount.Text)
                   frm.btnBegin.PerformClick()
                   Assert.Equal("A.)", frm.answer1.Text)
                   Assert.True(frm.btnFakeBack.Visible)
                   Assert.False(frm.btnBack.Visible)
                   ' With only one question selected, the first question is also the last, so Next
                   ' already reads Finish.
                   Assert.Equal("&Finish >>", frm.btnNext.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ThePlayerRefusesANewerPackageVersionWhenToldToAndAQuizTakenTooOften()
        Ui.Run(Sub()
                   Dim sNewer As String = WriteQuiz("")
                   ' The package version is raised above the player's own, and the queued No
                   ' declines to go on. LoadQuestions therefore returns False.
                   File.WriteAllText(sNewer, File.ReadAllText(sNewer).Replace("value=""1.0.3""", "value=""9.9.9"""))
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   Assert.False(New FenreRel1.frmMain().LoadQuestions(sNewer))
                   Assert.StartsWith("FenreRel may have trouble opening this Quiz Package since the version is newer", Ui.Shown.Last())

                   ' A fresh ID for each run keeps attempts recorded by earlier runs from counting
                   ' against this quiz. The suffix after the underscore is kept as the sample has
                   ' it.
                   Dim sGuid As String = Guid.NewGuid().ToString("N").ToUpper() & "_103"
                   Dim sLimited As String = WriteQuiz("<item key=""limitattempts"" value=""yes"" /><item key=""attemptlimit"" value=""1"" />")
                   File.WriteAllText(sLimited, File.ReadAllText(sLimited).Replace("0123456789ABCDEF0123456789ABCDEF_103", sGuid))
                   Assert.True(New FenreRel1.frmMain().LoadQuestions(sLimited))
                   ' A session stored under the quiz's ID in the player's results settings counts
                   ' as one attempt. With a limit of 1, the next load is refused.
                   SaveSetting("Jordan Sample\FenreRel", "Results\" & sGuid, "SESSION1", "taken")
                   Assert.False(New FenreRel1.frmMain().LoadQuestions(sLimited))
                   Assert.Equal("This FenreRel quiz can only be completed 1 time and you have already exceeded this limit!", Ui.Shown.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub APackageFromAnUnregisteredBuilderShowsWhatItsTrialIgnores()
        Ui.Run(Sub()
                   Dim oBuilder As WelsaTia.frmMain = NewBuilder()
                   oBuilder.txtTitle.Text = "Trial"
                   ' The question is given four answers, which the player then refuses from a
                   ' package made by an unregistered builder.
                   TypeQuestion(oBuilder, "Which?", 4, "a", "b", "c", "d")
                   oBuilder.btnNext.PerformClick()
                   ' The queued No answers the prompt raised when the password box is checked.
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   oBuilder.chkPWUse.Checked = True
                   oBuilder.txtPWUse.Text = "secret"
                   Dim sFile As String = WritePackage(oBuilder, Path.Combine(TempFolder(), "trial.ezqt"))
                   Dim frm As FenreRel1.frmMain = NewPlayer(sFile)
                   ' The player lists each feature it dropped from the package in a single
                   ' message, one per tabbed line.
                   Assert.Contains("The following features were ignored from this Quiz Package:" & vbNewLine & vbNewLine & vbTab & "- Password Protection" & vbNewLine & vbTab & "- More than Three Answers per Question", Ui.Shown.Last())
                   frm.btnBegin.PerformClick()
                   ' The fourth answer is among what is ignored, so its box stays hidden.
                   Assert.False(frm.txtAnswer4.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub ResultsAreSavedAsHtmlOrTextCopiedAndPrintedPageByPage()
        Ui.Run(Sub()
                   Dim frm As FenreRel1.frmMain = NewPlayer(sSample)
                   frm.btnBegin.PerformClick()
                   Answer(frm, frm.txtAnswer2)
                   Answer(frm, frm.txtAnswer1)
                   Dim sFolder As String = TempFolder()
                   ' The first filter index saves HTML, whose title carries the full results line.
                   ' Setting FilterIndex to 2 below saves plain text instead.
                   Ui.Answers.Enqueue(Path.Combine(sFolder, "results.htm"))
                   frm.btnSaveResults.PerformClick()
                   Assert.Contains("<title>FenreRel - Results: 100% (2 of 2 Correct) - You Passed!</title>", File.ReadAllText(Path.Combine(sFolder, "results.htm")))
                   frm.Save1.FilterIndex = 2
                   Ui.Answers.Enqueue(Path.Combine(sFolder, "results.txt"))
                   frm.btnSaveResults.PerformClick()
                   Assert.StartsWith("FenreRel" & vbNewLine & "Results For ""Sample Quiz"":", File.ReadAllText(Path.Combine(sFolder, "results.txt")))

                   frm.btnCopy.PerformClick()
                   ' Copy puts exactly the results text on the clipboard.
                   Assert.Equal(frm.txtResults.Text, Clipboard.GetText())

                   ' The pages as the printing engine asks PrintDocument1 for them, on a bitmap: no printer here.
                   Dim oPrintPage As Reflection.MethodInfo = GetType(Drawing.Printing.PrintDocument).GetMethod("OnPrintPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                   Using oPaper As New Drawing.Bitmap(850, 500), oGraphics As Drawing.Graphics = Drawing.Graphics.FromImage(oPaper)
                       Dim iPages As Integer = 0
                       Dim oPage As Drawing.Printing.PrintPageEventArgs
                       Do
                           ' The margin rectangle is 750 by 400 inside an 850 by 500 page. This
                           ' keeps pages short enough that the results need more than one.
                           oPage = New Drawing.Printing.PrintPageEventArgs(oGraphics, New Drawing.Rectangle(50, 50, 750, 400), New Drawing.Rectangle(0, 0, 850, 500), Nothing)
                           oPrintPage.Invoke(frm.PrintDocument1, {oPage})
                           iPages += 1
                       Loop While oPage.HasMorePages And iPages < 100
                       Assert.InRange(iPages, 2, 10)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ResultsAreSentByEmailAndUploadedToTheResultsSite()
        Ui.Run(Sub()
                   ' Going four folders up from the binaries reaches the folder that holds the
                   ' stubs directory.
                   Dim sRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
                   Dim sResults As String = TempFolder()
                   ' Port 0 makes the system choose a free port. The listener is stopped right
                   ' away so the stub server can bind to that number.
                   Dim oFree As New TcpListener(IPAddress.Loopback, 0)
                   oFree.Start()
                   Dim iPort As Integer = CType(oFree.LocalEndpoint, IPEndPoint).Port
                   oFree.Stop()
                   Using oServer As Process = Process.Start(New ProcessStartInfo("python3", """" & Path.Combine(sRoot, "stubs", "results-server.py") & """ --port " & iPort & " --dir """ & sResults & """") With {.UseShellExecute = False})
                       ' The server needs time to start, so connections are tried every 100 ms for
                       ' up to 10 seconds. The first one that succeeds ends the wait.
                       Dim dEnd As Date = Now.AddSeconds(10)
                       Do Until Now > dEnd
                           Try
                               Using oTry As New TcpClient("127.0.0.1", iPort)
                               End Using
                               Exit Do
                           Catch ex As SocketException
                               Threading.Thread.Sleep(100)
                           End Try
                       Loop
                       ' The player reads its upload address from settings, so pointing it at the
                       ' local stub sends the results there.
                       SaveSetting("Jordan Sample\FenreRel", "Settings", "ResultsUploadURL", "http://127.0.0.1:" & iPort & "/frontend/results/postresults.php")
                       Dim oSmtp As New SmtpSink(25)
                       ' The quiz options turn on emailing through the local SMTP sink. The
                       ' package options turn on uploading with an author and key.
                       Dim frm As FenreRel1.frmMain = NewPlayer(WriteQuiz("<item key=""emailresults"" value=""yes"" /><item key=""emailto"" value=""teacher@example.com"" /><item key=""emailfrom"" value=""quiz@example.com;office@example.com"" /><item key=""smtpserver"" value=""127.0.0.1"" />",
                                                                          "<item key=""date"" value=""2026-12-01 10:00:00"" /><item key=""upload"" value=""yes"" /><item key=""authuser"" value=""Jane"" /><item key=""authkey"" value=""0123456789abcdef0123456789abcdef"" />"))
                       frm.btnBegin.PerformClick()
                       Answer(frm, frm.txtAnswer2)
                       ' Answer 2 is right for the first question and wrong for the second, so
                       ' both the email and the stored upload report 50%.
                       Answer(frm, frm.txtAnswer2)
                       ' With a list of senders the one recipient sends.
                       Dim sMessage As String = oSmtp.WaitForMessage()
                       ' The server is stopped before its folder is read. That folder must then
                       ' hold exactly one stored result.
                       oServer.Kill()
                       Dim sStored As String = File.ReadAllText(Directory.GetFiles(sResults).Single())
                       Assert.Contains("From: teacher@example.com", sMessage)
                       Assert.Contains("Your Score: 50%", sMessage)
                       Assert.Contains("<item key=""score"" value=""50"" />", sStored)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductAndItsVersion()
        Ui.Run(Sub()
                   Dim frm As FenreRel1.frmMain = NewPlayer(sSample)
                   Dim sAbout As String = ""
                   ' The queued action receives the About form when it is shown. It reads the
                   ' product label and closes the form, which lets the click below return.
                   Ui.Answers.Enqueue(New Action(Of Form)(Sub(f)
                                                              sAbout = CType(f, FenreRel1.frmAbout).lblProduct.Text
                                                              f.Close()
                                                          End Sub))
                   frm.btnAbout.PerformClick()
                   Assert.Equal("FenreRel" & vbNewLine & "Version 1.0.3", sAbout)
               End Sub)
    End Sub

    <Fact>
    Public Sub AQuestionShowsItsImagesBesideTheWindowAndAClickZoomsOne()
        Ui.Run(Sub()
                   Dim sFile As String = WriteQuiz("")
                   ' Both images are written beside the quiz file, because the package names them
                   ' by file name only.
                   MakeImage(Path.Combine(Path.GetDirectoryName(sFile), "one.png"), 200, 150)
                   MakeImage(Path.Combine(Path.GetDirectoryName(sFile), "two.png"), 300, 250)
                   ' The image items follow each correct item, so the sample's questions refer to
                   ' the two pictures.
                   File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("<item key=""correct"" value=""2"" />", "<item key=""correct"" value=""2"" /><item key=""image"" value=""one.png"" /><item key=""image2"" value=""two.png"" />"))
                   Dim frm As FenreRel1.frmMain = NewPlayer(sFile, True)
                   frm.btnBegin.PerformClick()
                   Dim oImage As FenreRel1.frmImage = FenreRel1.My.MyProject.Forms.frmImage
                   Dim oImage2 As FenreRel1.frmImage2 = FenreRel1.My.MyProject.Forms.frmImage2
                   Assert.True(oImage.Visible And oImage2.Visible)
                   ' Only two images are named, so the third image form stays hidden.
                   Assert.False(FenreRel1.My.MyProject.Forms.frmImage3.Visible)
                   ' The first image window sits 10 pixels to the right of the main window at the
                   ' same top. The second sits 10 pixels below the first.
                   Assert.Equal(New Drawing.Point(frm.Left + frm.Width + 10, frm.Top), oImage.Location)
                   Assert.Equal(oImage.Top + oImage.Height + 10, oImage2.Top)
                   Assert.Equal(300, oImage2.picImage.Image.Width)
                   ' A click zooms the clicked image and gives it the Cross cursor. Clicking the
                   ' other image moves the zoom there and returns the first to SizeAll.
                   Click(oImage2.picImage)
                   Assert.Equal("Cursors.Cross", oImage2.picImageCursor)
                   Click(oImage.picImage)
                   Assert.Equal("Cursors.SizeAll", oImage2.picImageCursor)
                   Assert.Equal("Cursors.Cross", oImage.picImageCursor)
                   Answer(frm, frm.txtAnswer2)
                   ' Answering moves away from the question, which hides its image windows.
                   Assert.False(oImage.Visible Or oImage2.Visible)
               End Sub)
    End Sub

End Class
