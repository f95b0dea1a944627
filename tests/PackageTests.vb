''' <summary>
''' Packages as the builder writes them and both programs read them (modXML's IniFile and Encoder).
''' </summary>
Public Class PackageTests

    ''' <summary>
    ''' The builder writes a package with an image and three typed questions, and the player opens
    ''' it. The test then checks that the title, the question count, the second question's answers
    ''' and the image width all survive the trip.
    ''' </summary>
    <Fact>
    Public Sub APackageWrittenByTheBuilderOpensInThePlayerWithTheSameQuestions()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   frm.txtImage.Text = MakeImage(Path.Combine(TempFolder(), "map.png"), 64, 48)
                   TypeQuiz(frm)
                   Dim sFile As String = WritePackage(frm, Path.Combine(TempFolder(), "capitals.ezqt"))
                   ' The written file must begin with these two fixed bytes. Only the start is
                   ' checked here; the player's successful load below confirms the rest.
                   Assert.True(File.ReadAllBytes(sFile).Take(2).SequenceEqual({CByte(80), CByte(75)}))
                   Dim oPlayer As New FenreRel1.frmMain()
                   Assert.True(oPlayer.LoadQuestions(sFile))
                   ' The player adds a space on each side of the title, so the expected text
                   ' carries them too.
                   Assert.Equal(" Capitals ", oPlayer.lblTitle2.Text)
                   Assert.Equal("Total Questions: 3", oPlayer.lblQuestionCount.Text)
                   ' Questions are addressed from 1, so index 2 is the second typed question. The
                   ' hidden third answer box is part of what the player shows for it.
                   oPlayer.LoadQuestion(2)
                   Assert.Equal("Capital of Italy?", oPlayer.lblQuestion.Text)
                   Assert.Equal("Milan", oPlayer.txtAnswer2.Text)
                   Assert.False(oPlayer.txtAnswer3.Visible)
                   oPlayer.LoadQuestion(1)
                   ' Loading question 1 fills the player's shared image form. Its width must equal
                   ' the 64 pixels given to MakeImage above, which shows the image was stored in
                   ' the package and read back out.
                   Assert.Equal(64, FenreRel1.My.MyProject.Forms.frmImage.picImage.Image.Width)
               End Sub)
    End Sub

    <Fact>
    Public Sub AUsagePasswordWrittenByTheBuilderIsReadBackByTheBuilder()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   ' This queued No is the reply to the prompt that checking the password box
                   ' raises on the next line. Without it the prompt would find no answer waiting.
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   frm.chkPWUse.Checked = True
                   frm.txtPWUse.Text = "Sesame 42"
                   Dim sFile As String = WritePackage(frm, Path.Combine(TempFolder(), "locked.ezqt"))
                   Dim oOther As WelsaTia.frmMain = NewBuilder()
                   ' A second, fresh builder opens the file, so the password and question it shows
                   ' can only have come from the package.
                   oOther.LoadQuestions(sFile)
                   Assert.True(oOther.chkPWUse.Checked)
                   Assert.Equal("Sesame 42", oOther.txtPWUse.Text)
                   Assert.Equal("Capital of France?", oOther.txtQuestion.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub APlainXmlQuizLoadsAndAFileThatIsNotAQuizIsRefused()
        Ui.Run(Sub()
                   Dim oPlayer As New FenreRel1.frmMain()
                   ' The plain XML sample from the test data folder loads directly. It holds two
                   ' questions.
                   Assert.True(oPlayer.LoadQuestions(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "sample.ezqt")))
                   Assert.Equal("Total Questions: 2", oPlayer.lblQuestionCount.Text)
                   Dim sNotAQuiz As String = Path.Combine(TempFolder(), "notes.ezqt")
                   File.WriteAllText(sNotAQuiz, "<notes><note>nothing here</note></notes>")
                   ' The file is well-formed XML but has no quiz structure. LoadQuestions returns
                   ' False, and its last message names the package as invalid.
                   Assert.False(New FenreRel1.frmMain().LoadQuestions(sNotAQuiz))
                   Assert.Equal("The FenreRel Quiz Package File You Selected Is Invalid!", Ui.Shown.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub AnOlderIniQuizLoads()
        Ui.Run(Sub()
                   Dim sFile As String = Path.Combine(TempFolder(), "old.ezqt")
                   ' The older format is INI sections: one for the package, one for the quiz, and
                   ' one per numbered question with its answers and the number of its correct
                   ' answer.
                   File.WriteAllText(sFile, "[ezqt]" & vbCrLf & "version=1.0.0" & vbCrLf & "title=Old" & vbCrLf & "[quiz]" & vbCrLf & "title=Old Quiz" & vbCrLf & _
                                     "[question1]" & vbCrLf & "question=Up or down?" & vbCrLf & "answer1=Up" & vbCrLf & "answer2=Down" & vbCrLf & "correct=1" & vbCrLf & _
                                     "[question2]" & vbCrLf & "question=Left?" & vbCrLf & "answer1=Yes" & vbCrLf & "answer2=No" & vbCrLf & "correct=2" & vbCrLf)
                   Dim oPlayer As New FenreRel1.frmMain()
                   Assert.True(oPlayer.LoadQuestions(sFile))
                   Assert.Equal(" Old Quiz ", oPlayer.lblTitle2.Text)
                   Assert.Equal("Total Questions: 2", oPlayer.lblQuestionCount.Text)
               End Sub)
    End Sub

End Class
