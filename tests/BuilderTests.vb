Imports WelsaTia.My.MyProject

''' <summary>
''' The builder's jobs, worked through its own window as a user works them.
''' </summary>
Public Class BuilderTests

    ''' <summary>
    ''' The image windows are placed 10 px right of the main window and share its top; frmImage2
    ''' sits 10 px under frmImage. For example, Left 100 and Width 500 put frmImage at 610.
    ''' </summary>
    <Fact>
    Public Sub StartShowsTheWindowWithItsImageWindowsDockedAtItsRight()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = Builder()
                   Assert.True(Forms.frmImage.Visible And Forms.frmImage2.Visible And Forms.frmImage3.Visible)
                   Assert.Equal(frm.Left + frm.Width + 10, Forms.frmImage.Left)
                   Assert.Equal(frm.Top, Forms.frmImage.Top)
                   Assert.Equal(Forms.frmImage.Top + Forms.frmImage.Height + 10, Forms.frmImage2.Top)
                   Assert.Equal("FenreRel Builder - [Untitled] - *Unregistered*", frm.Text)
                   Assert.Equal("Type the quiz title here", frm.ToolTip1.GetToolTip(frm.txtTitle))
                   ' Moving the main window takes the image windows along.
                   frm.Left += 40
                   ' After the 40 px move, frmImage3 has the same left edge as the other image
                   ' windows, so the whole column followed.
                   Assert.Equal(frm.Left + frm.Width + 10, Forms.frmImage3.Left)
                   ' The start sets up a new quiz: no prompt about answers 4 to 6, and a Quiz ID.
                   TypeQuestion(frm, "Q1", 1, "a", "b", "c")
                   frm.btnNext.PerformClick()
                   ' Three answers on a fresh quiz pass Next without any message, including the
                   ' notice about answers 4 to 6.
                   Assert.Empty(Ui.Shown)
                   Dim sFile As String = WritePackage(frm, Path.Combine(TempFolder(), "new.ezqt"))
                   NewBuilder().LoadQuestions(sFile, True)
                   ' Loading with True replaces the Quiz ID and reports the old one. The 32
                   ' upper-case hex digits before CR show that the new quiz already had an ID when
                   ' it was saved.
                   Assert.Matches("Old Quiz ID: [0-9A-F]{32}\r", Ui.Shown.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub QuestionsAreStoredAndNavigatedWithNextBackFirstLastDeleteAndClear()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuestion(frm, "Q1", 1, "a", "b")
                   frm.btnNext.PerformClick()
                   ' The asterisk marks a question number that is not yet stored; the count
                   ' includes it.
                   Assert.Equal("Question 2 of 2*", frm.GroupBox3.Text)
                   TypeQuestion(frm, "Q2", 2, "a", "b")
                   frm.btnNext.PerformClick()
                   TypeQuestion(frm, "Q3", 2, "a", "b", "c")
                   frm.btnBack.PerformClick()
                   Assert.Equal("Q2", frm.txtQuestion.Text)
                   ' The count reads 3 after Back, so Back stored the typed Q3 before moving.
                   Assert.Equal("Question 2 of 3", frm.GroupBox3.Text)
                   Assert.True(frm.mnuPrevious.Enabled)
                   frm.btnFirst.PerformClick()
                   Assert.Equal("Q1", frm.txtQuestion.Text)
                   Assert.True(frm.correct1.Checked)
                   ' On the first question Back is disabled.
                   Assert.False(frm.btnBack.Enabled)
                   frm.btnLast.PerformClick()
                   Assert.Equal("Q3", frm.txtQuestion.Text)
                   Assert.Equal("c", frm.answer3.Text)
                   frm.btnBack.PerformClick()
                   ' Yes answers the delete confirmation. Q2 is removed and the display falls back
                   ' to Q1, as the next asserts show.
                   Ui.Answers.Enqueue(MsgBoxResult.Yes)
                   frm.btnDelete.PerformClick()
                   Assert.Equal("Q1", frm.txtQuestion.Text)
                   Assert.Equal("Question 1 of 2", frm.GroupBox3.Text)
                   frm.btnNext.PerformClick()
                   ' Next from Q1 reaching Q3 confirms that Q2 is gone.
                   Assert.Equal("Q3", frm.txtQuestion.Text)
                   Ui.Answers.Enqueue(MsgBoxResult.Yes)
                   ' Clear asks too; after Yes the question, the answers and the correct choice
                   ' are blank.
                   frm.btnClear.PerformClick()
                   Assert.Equal("", frm.txtQuestion.Text & frm.answer1.Text & frm.answer3.Text)
                   Assert.False(frm.correct2.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheWindowPositionIsSavedAndRestoredAtTheNextStart()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   frm.Location = New Drawing.Point(123, 77)
                   ' SavePositioning stores the location, and the next builder opens at that
                   ' point.
                   frm.SavePositioning()
                   Dim oNext As WelsaTia.frmMain = NewBuilder()
                   Assert.Equal(New Drawing.Point(123, 77), oNext.Location)
               End Sub)
    End Sub

    <Fact>
    Public Sub NextRefusesAQuestionThatIsNotComplete()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   ' The cases rely on the order the checks run in: question text, at least two
                   ' answers, a correct choice, image order, and a correct choice that has an
                   ' answer.
                   Dim aCases As New List(Of Tuple(Of Action, String)) From {
                       Tuple.Create(New Action(Sub() TypeQuestion(frm, "", 1, "a", "b")), "You must enter a question first!"),
                       Tuple.Create(New Action(Sub() TypeQuestion(frm, "Q", 1, "a")), "You must enter at least 2 answers first!"),
                       Tuple.Create(New Action(Sub() TypeQuestion(frm, "Q", 0, "a", "b")), "You must select the correct answer first!"),
                       Tuple.Create(New Action(Sub()
                                                   TypeQuestion(frm, "Q", 1, "a", "b")
                                                   frm.txtImage2.Text = "two.png"
                                               End Sub), "Images must be in sequential order! i.e. If you select image 2 you must also select image 1, and if you select 3 you must also select 1 and 2!"),
                       Tuple.Create(New Action(Sub()
                                                   ' Image 2 from the previous case is cleared first;
                                                   ' otherwise the image-order message would come
                                                   ' before the one this case expects.
                                                   frm.txtImage2.Text = ""
                                                   ' Answer 3 is marked correct while only two answers
                                                   ' exist.
                                                   TypeQuestion(frm, "Q", 3, "a", "b")
                                               End Sub), "You must select a valid correct answer first!")}
                   ' The correct radios are reset before each case, so one case's choice cannot
                   ' leak into the next.
                   For Each oCase In aCases
                       frm.correct1.Checked = False
                       frm.correct2.Checked = False
                       frm.correct3.Checked = False
                       oCase.Item1.Invoke()
                       frm.btnNext.PerformClick()
                       Assert.Equal(oCase.Item2, Ui.Shown.Last())
                       ' The count stays at 1 of 1 in each case, so a refused Next stores nothing.
                       Assert.Equal("Question 1 of 1", frm.GroupBox3.Text)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub ImagesAreAddedInOrderZoomedClearedAndHidden()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = Builder()
                   Dim sFolder As String = TempFolder()
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   ' Adding image 2 with no image 1 is refused with a message.
                   Forms.frmImage2.Button1.PerformClick()
                   Assert.Equal("You cannot add image 2 without first adding image 1!", Ui.Shown.Last())

                   Dim sImage As String = MakeImage(Path.Combine(sFolder, "one.png"), 300, 200)
                   ' The file dialog opened by image 1's add button takes this path.
                   Ui.Answers.Enqueue(sImage)
                   Forms.frmImage.Button1.PerformClick()
                   Assert.Equal(sImage, frm.txtImage.Text)
                   Assert.Equal(sImage, frm.txtImageFile.Text)
                   Assert.Equal(300, Forms.frmImage.picImage.Image.Width)
                   ' The folder of the chosen image is remembered as LastPathImages.
                   Assert.Equal(sFolder, GetSetting("Jane Sample\FenreRel", "Settings", "LastPathImages", ""))

                   ' The first click zooms: Cross cursor and the picture at its full 300 px width.
                   Click(Forms.frmImage.picImage)
                   Assert.Equal("Cursors.Cross", Forms.frmImage.picImageCursor)
                   Assert.Equal(300, Forms.frmImage.picImage.Width)
                   ' The second click restores the window to 140 by 184 with a SizeAll cursor,
                   ' docked beside the main window again.
                   Click(Forms.frmImage.picImage)
                   Assert.Equal("Cursors.SizeAll", Forms.frmImage.picImageCursor)
                   Assert.Equal(New Drawing.Size(140, 184), Forms.frmImage.Size)
                   Assert.Equal(frm.Left + frm.Width + 10, Forms.frmImage.Left)

                   ' Hiding affects all three image windows and is saved as HideImages; the second
                   ' click shows them again.
                   frm.mnuToggleImages.PerformClick()
                   Assert.False(Forms.frmImage.Visible Or Forms.frmImage2.Visible Or Forms.frmImage3.Visible)
                   Assert.Equal("Show Images", frm.mnuToggleImages.Text)
                   Assert.Equal("True", GetSetting("Jane Sample\FenreRel", "Settings", "HideImages", ""))
                   frm.mnuToggleImages.PerformClick()
                   Assert.True(Forms.frmImage.Visible)

                   ' Yes confirms clearing image 1, which empties txtImage.
                   Ui.Answers.Enqueue(MsgBoxResult.Yes)
                   Forms.frmImage.Button2.PerformClick()
                   Assert.Equal("", frm.txtImage.Text)

                   ' Images of one name from two folders each keep their own picture in the package.
                   Dim oQuiz As WelsaTia.frmMain = NewBuilder()
                   ' This image has the same file name as the first but lives in another folder
                   ' and is 100 by 80, against 300 by 200.
                   Dim sOther As String = MakeImage(Path.Combine(Directory.CreateDirectory(Path.Combine(sFolder, "other")).FullName, "one.png"), 100, 80)
                   For Each sPicture As String In {sImage, sOther}
                       ' Each question's text is its picture path, so the two questions differ.
                       TypeQuestion(oQuiz, sPicture, 1, "a", "b")
                       oQuiz.txtImage.Text = sPicture
                       oQuiz.btnNext.PerformClick()
                   Next
                   Dim oOpened As WelsaTia.frmMain = NewBuilder()
                   oOpened.LoadQuestions(WritePackage(oQuiz, Path.Combine(sFolder, "images.ezqt")))
                   ' Question 1 shows the 300 px picture and question 2 the 100 px one, so the
                   ' package kept both files apart despite their shared name.
                   Assert.Equal(300, Forms.frmImage.picImage.Image.Width)
                   oOpened.btnNext.PerformClick()
                   Assert.Equal(100, Forms.frmImage.picImage.Image.Width)
               End Sub)
    End Sub

    <Fact>
    Public Sub QuizSettingsAreWrittenToThePackageAndReadBack()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   frm.txtQuizDescription.Text = "About capitals"
                   frm.numScore.Value = 60
                   frm.numTimeout.Value = 5
                   frm.cbBack.Checked = True
                   frm.chkAlphaList.Checked = True
                   ' A No is queued for the question that checking Randomize raises; Complete
                   ' Attempts below raises one too.
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   frm.chkRandomize.Checked = True
                   frm.numMaxQuestions.Value = 2
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   frm.chkCompleteAttempts.Checked = True
                   frm.numCompleteAttempts.Value = 3
                   Dim sFile As String = WritePackage(frm, Path.Combine(TempFolder(), "settings.ezqt"))

                   Dim oOther As WelsaTia.frmMain = NewBuilder()
                   oOther.LoadQuestions(sFile)
                   Assert.Equal("About capitals", oOther.txtQuizDescription.Text)
                   Assert.Equal(60D, oOther.numScore.Value)
                   Assert.Equal(5D, oOther.numTimeout.Value)
                   ' All four boxes must come back checked.
                   Assert.True(oOther.cbBack.Checked And oOther.chkAlphaList.Checked And oOther.chkRandomize.Checked And oOther.chkCompleteAttempts.Checked)
                   ' With the alphabetic list on, the first answer label reads A.) instead of a
                   ' number.
                   Assert.Equal("A.)", oOther.Label2.Text)
                   Assert.Equal(2D, oOther.numMaxQuestions.Value)
                   Assert.Equal(3D, oOther.numCompleteAttempts.Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheEmailSectionOpensAndSendsATestEmail()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   ' A No is queued for the question that enabling email raises.
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   frm.cbEmail.Checked = True
                   ' Opening the email section adds 130 px to both GroupBox1 and the window: 194
                   ' to 324 and 702 to 832. Closing it at the end takes both back.
                   Assert.Equal(324, frm.GroupBox1.Height)
                   Assert.Equal(832, frm.Height)
                   Assert.Equal("(Hide)", frm.lnkToggleEmail.Text)
                   ' Test stays disabled until both an address and a server are filled in.
                   Assert.False(frm.btnTest.Enabled)

                   ' SmtpSink listens on port 25 on this machine and captures what the builder
                   ' sends.
                   Dim oSmtp As New SmtpSink(25)
                   frm.txtEmail.Text = "teacher@example.com, head@example.com"
                   frm.txtSMTP.Text = "127.0.0.1"
                   Assert.True(frm.btnTest.Enabled)
                   frm.btnTest.PerformClick()
                   Assert.Equal("Test Sent! Please check your email to confirm.", Ui.Shown.Last())
                   Dim sMessage As String = oSmtp.WaitForMessage()
                   Assert.Contains("This is a test e-mail sent from FenreRel Builder.", sMessage)
                   ' From is the first address in the list, and To carries the whole
                   ' comma-separated list.
                   Assert.Contains("From: teacher@example.com" & vbCrLf & "To: teacher@example.com, head@example.com", sMessage)

                   frm.cbEmail.Checked = False
                   Assert.Equal(194, frm.GroupBox1.Height)
                   Assert.Equal(702, frm.Height)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsksForTheFileAndSaveNowWritesToItWithoutAsking()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   Dim sFile As String = Path.Combine(TempFolder(), "saved.ezqt")
                   ' Ok answers the message shown before the save dialog, and the path then
                   ' answers the dialog.
                   Ui.Answers.Enqueue(MsgBoxResult.Ok)
                   Ui.Answers.Enqueue(sFile)
                   frm.mnuSave.PerformClick()
                   Assert.Contains("The FenreRel Quiz Package file has been saved!", Ui.Shown.Last())
                   Assert.Equal("FenreRel Builder - [saved.ezqt] - *Unregistered*", frm.Text)
                   ' The saved file becomes the first recent file, with its full path as the
                   ' tooltip.
                   Assert.Equal(sFile, frm.mnuMRU1.ToolTipText)
                   ' Save Now is disabled while nothing has changed since the save.
                   Assert.False(frm.mnuSaveNow.Enabled)

                   frm.txtTitle.Text = "Capitals of Europe"
                   ' Any edit adds an asterisk after the file name in the title.
                   Assert.Equal("FenreRel Builder - [saved.ezqt*] - *Unregistered*", frm.Text)
                   ' Save Now writes to the known file without a dialog; no answer is queued for
                   ' it.
                   frm.mnuSaveNow.PerformClick()
                   Assert.Equal("FenreRel Builder - [saved.ezqt] - *Unregistered*", frm.Text)
                   Dim oPlayer As New FenreRel1.frmMain()
                   Assert.True(oPlayer.LoadQuestions(sFile))
                   ' The player's own loader reads the saved package; it shows the title padded
                   ' with one space on each side.
                   Assert.Equal(" Capitals of Europe ", oPlayer.lblTitle2.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenLoadsAPackageFromTheDialogAndTheRecentFilesAfterAskingAboutChanges()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   Dim sFile As String = WritePackage(frm, Path.Combine(TempFolder(), "open.ezqt"))
                   Dim oOther As WelsaTia.frmMain = NewBuilder()
                   ' Ok answers the message before the open dialog, and the path answers the
                   ' dialog itself.
                   Ui.Answers.Enqueue(MsgBoxResult.Ok)
                   Ui.Answers.Enqueue(sFile)
                   oOther.mnuOpen.PerformClick()
                   Assert.Equal("Capital of France?", oOther.txtQuestion.Text)
                   Assert.Equal("Question 1 of 3", oOther.GroupBox3.Text)
                   Assert.Equal("FenreRel Builder - [open.ezqt] - *Unregistered*", oOther.Text)
                   Assert.Equal(sFile, oOther.mnuMRU1.ToolTipText)

                   oOther.txtTitle.Text = "Changed"
                   ' Cancel at the unsaved-changes question aborts the reopen and keeps the edited
                   ' title.
                   Ui.Answers.Enqueue(MsgBoxResult.Cancel)
                   oOther.mnuMRU1.PerformClick()
                   Assert.Equal("Changed", oOther.txtTitle.Text)
                   ' No discards the edit and reloads the file, which brings the saved title back.
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   oOther.mnuMRU1.PerformClick()
                   Assert.Equal("Capitals", oOther.txtTitle.Text)

                   oOther.LoadQuestions(sFile, True)
                   Assert.Contains("A new Quiz ID has been generated for the selected quiz package!", Ui.Shown.Last())
                   ' A new ID counts as an unsaved change, so the asterisk returns.
                   Assert.Equal("FenreRel Builder - [open.ezqt*] - *Unregistered*", oOther.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub NewClearsTheQuizOnceUnsavedChangesAreDealtWith()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   ' No answers the save-changes question, and New then goes ahead without saving.
                   Ui.Answers.Enqueue(MsgBoxResult.No)
                   frm.mnuNew.PerformClick()
                   Assert.Equal("", frm.txtTitle.Text & frm.txtQuestion.Text)
                   Assert.Equal("Question 1 of 1", frm.GroupBox3.Text)
                   Assert.Equal("FenreRel Builder - [Untitled] - *Unregistered*", frm.Text)
                   ' New is disabled again once the quiz is empty.
                   Assert.False(frm.mnuNew.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub UnregisteredCopiesAreRefusedCsvImportExportAFourthSaveAndAreToldOfAnswersFourToSix()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   frm.answer4.Text = "d"
                   ' Typing into answer 4 brings up the list of unregistered limits, with each
                   ' limit on a tab-indented line. The field is cleared again before the quiz is
                   ' typed.
                   Assert.Contains(vbTab & "- Answers 4 through 6", Ui.Shown.Last())
                   frm.answer4.Text = ""
                   TypeQuiz(frm)
                   frm.mnuImport.PerformClick()
                   Assert.StartsWith("This feature is deactivated until you register FenreRel.", Ui.Shown.Last())
                   frm.mnuExport.PerformClick()
                   Assert.StartsWith("This feature is deactivated until you register FenreRel.", Ui.Shown.Last())

                   Dim sFolder As String = TempFolder()
                   ' Each save queues Ok for the message and a path for the dialog; all three
                   ' saves succeed.
                   For i As Integer = 1 To 3
                       Ui.Answers.Enqueue(MsgBoxResult.Ok)
                       Ui.Answers.Enqueue(Path.Combine(sFolder, i & ".ezqt"))
                       frm.mnuSave.PerformClick()
                   Next
                   ' No answers are queued for the fourth save: the limit message stops it before
                   ' any dialog, and the folder keeps only three files.
                   frm.mnuSave.PerformClick()
                   Assert.Contains(vbTab & "- Saving more than 3 quiz packages per session", Ui.Shown.Last())
                   Assert.Equal(3, Directory.GetFiles(sFolder).Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub CsvRowsKeepTheirQuotesCommasAndLineBreaksThroughExportAndImportAndImportAppendsOrReplaces()
        Ui.Run(Sub()
                   Dim alRow As New ArrayList From {New DictionaryEntry("question", "Say ""hi"", then go"), New DictionaryEntry("correct", 2),
                                                    New DictionaryEntry("description", "two" & vbCrLf & "lines")}
                   Dim sFile As String = Path.Combine(TempFolder(), "questions.csv")
                   ' Writes one row whose text has doubled quotes, a comma and a CRLF, all of
                   ' which must survive in the quoted fields.
                   Assert.True(WelsaTia.modCSV.WriteCSV(sFile, New ArrayList From {alRow}, True, True, False))
                   Dim alRead As ArrayList = WelsaTia.modCSV.ReadCSV(sFile, False, False, False, False)
                   ' Two rows come back, and the data is the row at index 1.
                   Assert.Equal(2, alRead.Count)
                   Dim aValues = CType(alRead(1), ArrayList).Cast(Of DictionaryEntry).Select(Function(d) CStr(d.Value)).ToArray()
                   Assert.Equal({"Say ""hi"", then go", "2", "two" & vbCrLf & "lines"}, aValues)
                   ' Unquoted fields before a quoted one, an empty quoted field, commas at the edge of
                   ' a quoted field and blank columns past the ninth.
                   File.WriteAllText(sFile, "a,b,""c,d""" & vbCrLf & "x,"""",y" & vbCrLf & """a,"",b" & vbCrLf & "Capital of Peru?,Lima,Cusco,,,,,1,,,")
                   alRead = WelsaTia.modCSV.ReadCSV(sFile, False, False, False, False)
                   Assert.Equal({"a|b|c,d", "x||y", "a,|b", "Capital of Peru?|Lima|Cusco|||||1|||"}, alRead.Cast(Of ArrayList).Select(Function(r) String.Join("|", r.Cast(Of DictionaryEntry).Select(Function(d) CStr(d.Value)))).ToArray())

                   Dim oMapping As New WelsaTia.frmImportCSV With {.alCSV = alRead}
                   Dim sPreview As String = ""
                   ' The queued action runs on the dialog once it is shown: it records the
                   ' preview, which lists the first column of each row, and then cancels.
                   Ui.Answers.Enqueue(New Action(Of Form)(Sub(f)
                                                              sPreview = String.Join("|", oMapping.lvPreview.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                                              f.DialogResult = DialogResult.Cancel
                                                          End Sub))
                   Assert.Equal(DialogResult.Cancel, oMapping.ShowDialog())
                   Assert.Equal("a|x|a,|Capital of Peru?", sPreview)

                   ' Import is for registered copies: this part begins behind that check.
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   File.WriteAllText(sFile, "Capital of Peru?,Lima,Cusco,,,,,1," & vbCrLf & "Capital of Chile?,Quito,Santiago,,,,,2," & vbCrLf)
                   ' The import menu refuses unregistered copies, so the flag is set directly;
                   ' Finally resets it, so that later tests still run unregistered.
                   WelsaTia.modRegister.bRegistered = True
                   Try
                       ' Appending first adds the two rows to the three typed questions, giving 5.
                       ' Replacing then leaves only the 2 imported rows.
                       For Each bAppend As Boolean In {True, False}
                           Ui.Answers.Enqueue(sFile)
                           Ui.Answers.Enqueue(New Action(Of Form)(Sub(f)
                                                                      CType(f, WelsaTia.frmImportCSV).chkAppend.Checked = bAppend
                                                                      CType(f, WelsaTia.frmImportCSV).OK_Button.PerformClick()
                                                                  End Sub))
                           frm.mnuImport.PerformClick()
                           Assert.Equal(If(bAppend, "Question 1 of 5", "Question 1 of 2"), frm.GroupBox3.Text)
                       Next
                   Finally
                       WelsaTia.modRegister.bRegistered = False
                   End Try
                   Assert.Equal("Capital of Peru?", frm.txtQuestion.Text)
                   ' Importing with replace swaps the questions but leaves the quiz title as it
                   ' was.
                   Assert.Equal("Capitals", frm.txtTitle.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub RegisterRefusesEmptyFieldsAndAMadeUpSerialAndTheBuilderStaysUnregistered()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   Ui.Answers.Enqueue(New Action(Of Form)(Sub(f)
                                                              Dim oRegister As WelsaTia.frmRegister = CType(f, WelsaTia.frmRegister)
                                                              ' OK with both fields empty gives the missing-field
                                                              ' message.
                                                              oRegister.OK_Button.PerformClick()
                                                              oRegister.txtName.Text = "Jane Doe"
                                                              ' This serial has the right shape, so it gets past
                                                              ' the format check and is refused only at
                                                              ' verification.
                                                              oRegister.txtSerial.Text = "ABCD-EFGH-IJKL-MNOP-QR"
                                                              oRegister.OK_Button.PerformClick()
                                                              ' After both refusals the dialog is still open.
                                                              Assert.True(oRegister.Visible)
                                                              oRegister.Cancel_Button.PerformClick()
                                                          End Sub))
                   frm.mnuRegister.PerformClick()
                   ' Exactly these two messages appear, in this order.
                   Assert.Equal({"Please enter both your name and your serial number!", "The registration name and serial number could not be verified!"}, Ui.Shown.ToArray())
                   Assert.False(WelsaTia.modRegister.bRegistered)
                   Assert.Equal("&Register...", frm.mnuRegister.Text)
                   ' A refused registration writes no serial to the settings.
                   Assert.Equal("", GetSetting("Jane Sample\FenreRel", "Settings", "Serial", ""))
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductAndHelpUpdatesAndResultsManagerGiveTheirWebAddress()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   Dim sAbout As String = ""
                   ' The queued action reads the product label from the About dialog and then
                   ' closes it.
                   Ui.Answers.Enqueue(New Action(Of Form)(Sub(f)
                                                              sAbout = CType(f, WelsaTia.frmAbout).lblProduct.Text
                                                              f.Close()
                                                          End Sub))
                   frm.mnuAbout.PerformClick()
                   Assert.Equal("FenreRel Builder" & vbNewLine & "Version 1.0.3", sAbout)

                   ' Mono 6.8 here hands a web address to no browser: the program then gives the address
                   ' to visit by hand.
                   frm.mnuHelp.PerformClick()
                   ' When no browser can be launched, each menu shows a message that names the
                   ' address to visit by hand.
                   Assert.StartsWith("Unable to launch your browser to http://www.quizbuilder.example/help", Ui.Shown.Last())
                   frm.mnuUpdate.PerformClick()
                   Assert.StartsWith("Unable to launch your browser to the updater page at http://www.quizbuilder.example/", Ui.Shown.Last())
                   frm.mnuResultsManager.PerformClick()
                   Assert.StartsWith("Unable to launch your browser to http://www.quizresults.example/manager", Ui.Shown.Last())
               End Sub)
    End Sub

End Class
