' Moves the question editor forward one slot and maintains the recent-files menu. btnNext_Click
' validates the question on screen and writes it into the shared question arrays. It then loads
' the following slot into the text boxes, the answer radio buttons and the three image forms, and
' refreshes the counts and navigation buttons. While bIsSaving is set it shows no message boxes
' and, unless a jump was pending, chains on to btnLast_Click. ManageMRU rebuilds up to four
' recent-file registry entries and their menu items, putting a newly saved file first and closing
' gaps left by missing files.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the slot before the displayed question: the form shows and edits slot
    ''' iCurrentQuestion + 1, so 0 means question 1 is on screen.
    ''' </summary>
    Public iCurrentQuestion As Integer
    ''' <summary>
    ''' When set, the next successful Next stores the current question and then lands on the last
    ''' filled question instead of the following slot; it is cleared once used.
    ''' </summary>
    Private bQuestionJumpButton As Boolean
    ''' <summary>
    ''' Holds the latest validation message, so a caller can read why a save-time Next stored
    ''' nothing even though no message box was shown.
    ''' </summary>
    Private sLastError As String

    ''' <summary>
    ''' Separator and four menu items for the recent-file list; ManageMRU hides them all and then
    ''' shows one per existing file it finds.
    ''' </summary>
    Friend WithEvents mnuMRUSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMRU1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMRU2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMRU3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMRU4 As System.Windows.Forms.ToolStripMenuItem

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Dim liveUpdate As Boolean
        Dim i
        Dim iGood As Integer
        Dim bAnswerRequired As Boolean

        ' Remembers whether the form was already marked changed, because loading the next
        ' question's fields below may alter bIsChanged; if it was clean on entry it is reset to
        ' clean afterwards.
        liveUpdate = bIsChanged
        Dim bJumpOnEntry As Boolean
        bJumpOnEntry = bQuestionJumpButton

        ' Worked limits: at 3000 the method returns silently. At 2999 it warns and returns, unless
        ' a save is running, in which case it continues.
        If iCurrentQuestion + 1 > 3000 Then
            Exit Sub
        End If

        If iCurrentQuestion + 2 > 3000 AndAlso Not bIsSaving Then
            MsgBox("Maximum question limit reached!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' In this If/ElseIf chain, a failed check during a save only records sLastError and skips
        ' the remaining branches, so nothing is stored and the method simply ends.
        If Trim(txtQuestion.Text) = "" Then
            sLastError = "You must enter a question first!"

            If Not bIsSaving Then
                MsgBox(sLastError, MsgBoxStyle.Exclamation, "Required field missing")
                Exit Sub
            End If

        ElseIf Trim(answer1.Text) = "" Or Trim(answer2.Text) = "" Then
            sLastError = "You must enter at least 2 answers first!"

            If Not bIsSaving Then
                MsgBox(sLastError, MsgBoxStyle.Exclamation, "Required field missing")
                Exit Sub
            End If
        Else
            ' If several boxes were checked, the highest-numbered one wins, since each later test
            ' overwrites iGood.
            iGood = 0
            If correct1.Checked = True Then iGood = 1
            If correct2.Checked = True Then iGood = 2
            If correct3.Checked = True Then iGood = 3
            If correct4.Checked = True Then iGood = 4
            If correct5.Checked = True Then iGood = 5
            If correct6.Checked = True Then iGood = 6

            If iGood = 0 Then
                sLastError = "You must select the correct answer first!"

                If Not bIsSaving Then
                    MsgBox(sLastError, MsgBoxStyle.Exclamation, "Required option missing")
                    Exit Sub
                End If

            ElseIf (txtImage2.Text <> "" And txtImage.Text = "") Or (txtImage3.Text <> "" And (txtImage.Text = "" Or txtImage2.Text = "")) Then
                If Not bIsSaving Then
                    sLastError = "Images must be in sequential order! i.e. If you select image 2 you must also select image 1, and if you select 3 you must also select 1 and 2!"
                    MsgBox(sLastError, MsgBoxStyle.Exclamation, "Invalid option")
                    Exit Sub
                End If

            ElseIf ((Trim(answer1.Text) <> "" Or Trim(answer2.Text) <> "" Or Trim(answer3.Text) <> "" Or Trim(answer4.Text) <> "" Or Trim(answer5.Text) <> "" Or Trim(answer6.Text) <> "") And Trim(txtQuestion.Text) <> "") Then
                bAnswerRequired = False
                If iGood = 0 Then bAnswerRequired = True
                If iGood = 1 And Trim(answer1.Text) = "" Then bAnswerRequired = True
                If iGood = 2 And Trim(answer2.Text) = "" Then bAnswerRequired = True
                If iGood = 3 And Trim(answer3.Text) = "" Then bAnswerRequired = True
                If iGood = 4 And Trim(answer4.Text) = "" Then bAnswerRequired = True
                If iGood = 5 And Trim(answer5.Text) = "" Then bAnswerRequired = True
                If iGood = 6 And Trim(answer6.Text) = "" Then bAnswerRequired = True

                If bAnswerRequired = True Then
                    If Not bIsSaving Then
                        sLastError = "You must select a valid correct answer first!"
                        MsgBox(sLastError, MsgBoxStyle.Exclamation, "Invalid option")
                        Exit Sub
                    End If
                Else
                    ' Example: with question 1 on screen iCurrentQuestion is 0; it becomes 1, slot
                    ' 1 is saved, and slot 2 is loaded for display.
                    iCurrentQuestion = iCurrentQuestion + 1

                    If iCurrentQuestion > 3000 Then
                        iCurrentQuestion = 3000
                    End If

                    aQuestions(iCurrentQuestion) = Trim(txtQuestion.Text)
                    aDescriptions(iCurrentQuestion) = Trim(txtDescription.Text)
                    aAnswer1(iCurrentQuestion) = Trim(answer1.Text)
                    aAnswer2(iCurrentQuestion) = Trim(answer2.Text)
                    aAnswer3(iCurrentQuestion) = Trim(answer3.Text)
                    aAnswer4(iCurrentQuestion) = Trim(answer4.Text)
                    aAnswer5(iCurrentQuestion) = Trim(answer5.Text)
                    aAnswer6(iCurrentQuestion) = Trim(answer6.Text)
                    aImages(iCurrentQuestion) = Trim(txtImage.Text)
                    aImages2(iCurrentQuestion) = Trim(txtImage2.Text)
                    aImages3(iCurrentQuestion) = Trim(txtImage3.Text)
                    aCorrectAnswers(iCurrentQuestion) = iGood

                    If bQuestionJumpButton = True Then
                        ' Uses the total from the previous scan, so the slot loaded next is that
                        ' total, the last filled question, with slot 2 as the lowest landing
                        ' point.
                        iCurrentQuestion = iTotalQuestions - 1
                        If iCurrentQuestion < 1 Then
                            iCurrentQuestion = 1
                        End If
                        bQuestionJumpButton = False
                    End If

                    ' Everything below reads index iCurrentQuestion + 1, the slot now being
                    ' displayed.
                    answer1.Text = aAnswer1(iCurrentQuestion + 1)
                    answer2.Text = aAnswer2(iCurrentQuestion + 1)
                    answer3.Text = aAnswer3(iCurrentQuestion + 1)
                    answer4.Text = aAnswer4(iCurrentQuestion + 1)
                    answer5.Text = aAnswer5(iCurrentQuestion + 1)
                    answer6.Text = aAnswer6(iCurrentQuestion + 1)
                    txtImage.Text = aImages(iCurrentQuestion + 1)
                    txtImage2.Text = aImages2(iCurrentQuestion + 1)
                    txtImage3.Text = aImages3(iCurrentQuestion + 1)

                    ' Each image form is reset to the placeholder picture; any form whose cursor
                    ' string reads Cursors.Cross has its click handler invoked as if clicked. Any
                    ' failure here is ignored.
                    Try
                        frmImage.picImage.Image = My.Resources.noimage
                        frmImage2.picImage.Image = My.Resources.noimage
                        frmImage3.picImage.Image = My.Resources.noimage

                        If frmImage.picImageCursor = "Cursors.Cross" Then
                            Call frmImage.picImage_Click("", System.EventArgs.Empty)
                        End If

                        If frmImage2.picImageCursor = "Cursors.Cross" Then
                            Call frmImage2.picImage_Click("", System.EventArgs.Empty)
                        End If

                        If frmImage3.picImageCursor = "Cursors.Cross" Then
                            Call frmImage3.picImage_Click("", System.EventArgs.Empty)
                        End If
                    Catch ex As Exception
                    End Try

                    ' A path that fails to load falls back to the placeholder image rather than
                    ' stopping navigation.
                    If txtImage.Text <> "" Then
                        Try
                            LoadImageClone(txtImage.Text, frmImage.picImage)
                        Catch ex As Exception
                            Try
                                frmImage.picImage.Image = My.Resources.noimage
                            Catch ex3 As Exception
                            End Try
                        End Try
                    Else
                        frmImage.picImage.Image = My.Resources.noimage
                    End If

                    If txtImage2.Text <> "" Then
                        Try
                            LoadImageClone(txtImage2.Text, frmImage2.picImage)
                        Catch ex4 As Exception
                            Try
                                frmImage2.picImage.Image = My.Resources.noimage
                            Catch ex5 As Exception
                            End Try
                        End Try
                    Else
                        Try
                            frmImage2.picImage.Image = My.Resources.noimage
                        Catch ex6 As Exception
                        End Try
                    End If

                    If txtImage3.Text <> "" Then
                        Try
                            LoadImageClone(txtImage3.Text, frmImage3.picImage)
                        Catch ex7 As Exception
                            Try
                                frmImage3.picImage.Image = My.Resources.noimage
                            Catch ex8 As Exception
                            End Try
                        End Try
                    Else
                        Try
                            frmImage3.picImage.Image = My.Resources.noimage
                        Catch ex9 As Exception
                        End Try
                    End If

                    ' All boxes are cleared first, so a stored value of 0 leaves no correct answer
                    ' selected.
                    correct1.Checked = False
                    correct2.Checked = False
                    correct3.Checked = False
                    correct4.Checked = False
                    correct5.Checked = False
                    correct6.Checked = False

                    If aCorrectAnswers(iCurrentQuestion + 1) = 1 Then
                        correct1.Checked = True
                    End If

                    If aCorrectAnswers(iCurrentQuestion + 1) = 2 Then
                        correct2.Checked = True
                    End If

                    If aCorrectAnswers(iCurrentQuestion + 1) = 3 Then
                        correct3.Checked = True
                    End If

                    If aCorrectAnswers(iCurrentQuestion + 1) = 4 Then
                        correct4.Checked = True
                    End If

                    If aCorrectAnswers(iCurrentQuestion + 1) = 5 Then
                        correct5.Checked = True
                    End If

                    If aCorrectAnswers(iCurrentQuestion + 1) = 6 Then
                        correct6.Checked = True
                    End If

                    txtQuestion.Text = aQuestions(iCurrentQuestion + 1)
                    txtDescription.Text = aDescriptions(iCurrentQuestion + 1)
                    btnBack.Enabled = True
                    btnFirst.Enabled = False

                    ' The total is the highest index holding a non-empty question, not a count, so
                    ' gaps are ignored; because a question was just stored, the scan always finds
                    ' one.
                    For i = 0 To 3000
                        If Trim(aQuestions(i)) <> "" Then
                            iTotalQuestions = i
                        End If
                    Next

                    ' Last is enabled only while the displayed slot is before the final question,
                    ' e.g. total 5: iCurrentQuestion 3 (showing question 4) enables it, 4 disables
                    ' it.
                    If iCurrentQuestion <= iTotalQuestions - 2 Then
                        btnLast.Enabled = True
                    Else
                        btnLast.Enabled = False
                    End If

                    If iCurrentQuestion > 1 Then
                        btnFirst.Enabled = True
                    Else
                        btnFirst.Enabled = False
                    End If

                    ' Since & binds looser than +, the total and the IIf add up numerically. Past
                    ' the last filled slot, the label shows one extra question and a star, e.g.
                    ' total 5 and iCurrentQuestion 5 give "Question 6 of 6*".
                    GroupBox3.Text = "Question " + (iCurrentQuestion + 1).ToString + " of " & iTotalQuestions + IIf(iCurrentQuestion + 1 > iTotalQuestions, 1, 0) & IIf(iCurrentQuestion + 1 > iTotalQuestions, "*", "")
                    UpdateMaxQuestions()

                    btnDelete.Enabled = True

                    ' Delete is disabled on the blank slot just past the last question, where
                    ' iCurrentQuestion equals the total.
                    If iCurrentQuestion = iTotalQuestions Or iTotalQuestions < 0 Then
                        btnDelete.Enabled = False

                    Else
                        btnDelete.Enabled = True
                    End If

                    If GroupBox3.Text = "Question 1 of 0" Then
                        GroupBox3.Text = "Question 1 of 1"
                    End If
                    If Not liveUpdate Then
                        bIsChanged = False
                        ToggleSaveStatus(bIsChanged)
                    End If

                    UpdateMenus()

                    ' Reaching slot 3000 steps straight back, so the form never rests on a slot
                    ' whose follower is beyond the limit.
                    If iCurrentQuestion = 3000 Then btnBack.PerformClick()

                    ' During a save, each successful Next hands on to btnLast_Click; a jump call
                    ' skips this.
                    If bIsSaving And Not bJumpOnEntry Then btnLast_Click(sender, e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With bSave False no file is added and the call only rebuilds the menu from the registry,
    ''' dropping entries whose files no longer exist.
    ''' </summary>
    Public Sub ManageMRU(ByVal sFileName As String, ByVal bSave As Boolean)
        ' WORKS WITH NUMBER STRINGS ONLY ie. Project1 = "1" ... ProjectN = "N"

        If sFileName = "" And bSave Then Exit Sub
        ' A save with an empty or non-existent path leaves the registry and menu untouched.
        If Not System.IO.File.Exists(sFileName) And bSave Then Exit Sub

        Try

            ' Index 0 holds the file being added, with the text "0" when there is none; indexes 1
            ' to 4 hold the stored entries in order.
            Dim asMRU As New ArrayList
            asMRU.Add("0")
            asMRU.Add("1")
            asMRU.Add("2")
            asMRU.Add("3")
            asMRU.Add("4")

            asMRU(1) = GetSetting("Sample Author\FenreRel", "Settings", "MRU1", "1")
            asMRU(2) = GetSetting("Sample Author\FenreRel", "Settings", "MRU2", "2")
            asMRU(3) = GetSetting("Sample Author\FenreRel", "Settings", "MRU3", "3")
            asMRU(4) = GetSetting("Sample Author\FenreRel", "Settings", "MRU4", "4")

            ' All four entries are wiped and then rewritten compactly by the final loop, so the
            ' registry never keeps stale or duplicate paths.
            SaveSetting("Sample Author\FenreRel", "Settings", "MRU1", "")
            SaveSetting("Sample Author\FenreRel", "Settings", "MRU2", "")
            SaveSetting("Sample Author\FenreRel", "Settings", "MRU3", "")
            SaveSetting("Sample Author\FenreRel", "Settings", "MRU4", "")

            Me.mnuMRU1.Text = Chr(0)
            Me.mnuMRU2.Text = Chr(0)
            Me.mnuMRU3.Text = Chr(0)
            Me.mnuMRU4.Text = Chr(0)
            Me.mnuMRU1.ToolTipText = Chr(0)
            Me.mnuMRU2.ToolTipText = Chr(0)
            Me.mnuMRU3.ToolTipText = Chr(0)
            Me.mnuMRU4.ToolTipText = Chr(0)
            Me.mnuMRU1.Visible = False
            Me.mnuMRU2.Visible = False
            Me.mnuMRU3.Visible = False
            Me.mnuMRU4.Visible = False
            Me.mnuMRUSeparator.Visible = False

            ' An empty or missing stored entry becomes its placeholder digit, which the final loop
            ' skips.
            If asMRU(1) = "" Then asMRU(1) = "1"
            If asMRU(2) = "" Then asMRU(2) = "2"
            If asMRU(3) = "" Then asMRU(3) = "3"
            If asMRU(4) = "" Then asMRU(4) = "4"

            ' File.Exists can throw on malformed paths; such an entry is treated as missing.
            Try
                If Not System.IO.File.Exists(asMRU(1)) Then asMRU(1) = "1"
            Catch ex As Exception
                asMRU(1) = "1"
            End Try

            Try
                If Not System.IO.File.Exists(asMRU(2)) Then asMRU(2) = "2"
            Catch ex As Exception
                asMRU(2) = "2"
            End Try

            Try
                If Not System.IO.File.Exists(asMRU(3)) Then asMRU(3) = "3"
            Catch ex As Exception
                asMRU(3) = "3"
            End Try

            Try
                If Not System.IO.File.Exists(asMRU(4)) Then asMRU(4) = "4"
            Catch ex As Exception
                asMRU(4) = "4"
            End Try

            Dim i

            Try
                ' A file that is already listed is replaced by its slot's placeholder so it
                ' appears only once, at the top. Str adds a leading space for positive numbers,
                ' hence the Trim; e.g. i = 2 becomes "2".
                If asMRU.Contains(sFileName) And bSave Then
                    For i = 1 To 4
                        If asMRU(i) = sFileName Then
                            asMRU(i) = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Str(i))
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

            If bSave Then asMRU(0) = sFileName

            Dim iCount As Integer
            Dim sName As String

            iCount = 0
            sName = ""

            ' Real paths are numbered consecutively from 1, closing gaps. Example: MRU1 missing,
            ' MRU2 = A, saving B writes MRU1 = B and MRU2 = A. With five real paths, the fifth
            ' (the oldest stored entry) is dropped because only counts 1 to 4 are written.
            For i = 0 To 4
                If asMRU(i) <> "" And asMRU(i) <> "0" And asMRU(i) <> "1" And asMRU(i) <> "2" And asMRU(i) <> "3" And asMRU(i) <> "4" Then
                    If System.IO.File.Exists(CStr(asMRU(i))) Then
                        iCount = iCount + 1
                        If iCount >= 1 And iCount <= 4 Then
                            SaveSetting("Sample Author\FenreRel", "Settings", "MRU" & iCount, asMRU(i))
                            ' The menu text is built from the path with a Chr(0) appended, while
                            ' the tooltip shows the full path without it.
                            sName = asMRU(i) & Chr(0)
                            Select Case iCount
                                Case "1"
                                    Me.mnuMRU1.Text = Me.ShortFileNameMenu(sName, Me.MenuStrip1)
                                    Me.mnuMRU1.ToolTipText = Replace(asMRU(i), Chr(0), "")
                                    Me.mnuMRU1.Visible = True
                                    Me.mnuMRUSeparator.Visible = True
                                Case "2"
                                    Me.mnuMRU2.Text = Me.ShortFileNameMenu(sName, Me.MenuStrip1)
                                    Me.mnuMRU2.ToolTipText = Replace(asMRU(i), Chr(0), "")
                                    Me.mnuMRU2.Visible = True
                                    Me.mnuMRUSeparator.Visible = True
                                Case "3"
                                    Me.mnuMRU3.Text = Me.ShortFileNameMenu(sName, Me.MenuStrip1)
                                    Me.mnuMRU3.ToolTipText = Replace(asMRU(i), Chr(0), "")
                                    Me.mnuMRU3.Visible = True
                                    Me.mnuMRUSeparator.Visible = True
                                Case "4"
                                    Me.mnuMRU4.Text = Me.ShortFileNameMenu(sName, Me.MenuStrip1)
                                    Me.mnuMRU4.ToolTipText = Replace(asMRU(i), Chr(0), "")
                                    Me.mnuMRU4.Visible = True
                                    Me.mnuMRUSeparator.Visible = True
                            End Select
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

End Class
