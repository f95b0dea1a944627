' Handles the quiz-option controls on the main form, the prompts that ask unregistered users to
' register, and exporting the quiz questions to CSV. Each option handler sets bIsChanged and calls
' ToggleSaveStatus, so any edit marks the quiz unsaved. Handlers for features that need
' registration call PleaseRegister only when the user checks the box, not while questions are
' loading. PleaseRegister keeps keys in aPleaseRegisterPrompts so a keyed prompt appears once. The
' export sets bIsSaving while it runs the Next button handler, then turns the per-question arrays
' into rows for WriteCSV.
Imports System.Security.Cryptography
Imports System.Math
Imports System.Text.RegularExpressions
Imports System.Web
Imports Chilkat
Imports System.ComponentModel
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mirrors chkAlphaList.Checked and is set only in that checkbox's handler below.
    ''' </summary>
    Private bAlphaList As Boolean
    ''' <summary>
    ''' Holds each sOnlyShowOnce key that PleaseRegister has already shown a prompt for. Nothing in
    ''' this file removes entries, so each keyed prompt appears at most once while the form exists.
    ''' </summary>
    Private aPleaseRegisterPrompts As New ArrayList
    ''' <summary>
    ''' While True, PleaseRegister shows nothing. This file only reads it.
    ''' </summary>
    Private bResetting As Boolean

    ''' <summary>
    ''' Switches the six answer labels between the letters that AlphaConvert gives and the numerals
    ''' "1.)" to "6.)". Labels shift 2 pixels left for letters and 2 back right for numerals, so
    ''' alternate toggles cancel out. The box is disabled during the update and enabled again at the
    ''' end.
    ''' </summary>
    Private Sub chkAlphaList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkAlphaList.CheckedChanged

        chkAlphaList.Enabled = False
        If chkAlphaList.Checked = True Then
            bAlphaList = True
            Label2.Text = AlphaConvert("1") & ".)"
            Label3.Text = AlphaConvert("2") & ".)"
            Label4.Text = AlphaConvert("3") & ".)"
            Label5.Text = AlphaConvert("4") & ".)"
            Label6.Text = AlphaConvert("5") & ".)"
            Label7.Text = AlphaConvert("6") & ".)"
            Label2.Left = Label2.Left - 2
            Label3.Left = Label3.Left - 2
            Label4.Left = Label4.Left - 2
            Label5.Left = Label5.Left - 2
            Label6.Left = Label6.Left - 2
            Label7.Left = Label7.Left - 2
        Else
            bAlphaList = False
            Label2.Text = "1.)"
            Label3.Text = "2.)"
            Label4.Text = "3.)"
            Label5.Text = "4.)"
            Label6.Text = "5.)"
            Label7.Text = "6.)"
            Label2.Left = Label2.Left + 2
            Label3.Left = Label3.Left + 2
            Label4.Left = Label4.Left + 2
            Label5.Left = Label5.Left + 2
            Label6.Left = Label6.Left + 2
            Label7.Left = Label7.Left + 2
        End If
        ' Changing the list style counts as an edit to the quiz.
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        chkAlphaList.Enabled = True
    End Sub

    Private Sub txtQuizDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtQuizDescription.TextChanged

        ' Every change to the description text, down to each keystroke, marks the quiz unsaved.
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
    End Sub

    ''' <summary>
    ''' The link text holds the expanded or collapsed state. Expanding adds 130 pixels to GroupBox1
    ''' (194 to 324) and the same 130 to the form (702 to 832), so the rest of the layout keeps its
    ''' size. Clicks are ignored while the form is hidden.
    ''' </summary>
    Private Sub lnkToggleEmail_LinkClicked(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkToggleEmail.LinkClicked

        If Me.Visible = True Then
            If lnkToggleEmail.Text = "(Show...)" Then
                GroupBox1.Height = 324
                ' Keeps GroupBox3 exactly 6 pixels below the resized GroupBox1.
                GroupBox3.Top = GroupBox1.Top + GroupBox1.Height + 6
                Me.Height = 832
                lnkToggleEmail.Text = "(Hide)"
                txtEmail.Select()
            Else
                GroupBox1.Height = 194
                GroupBox3.Top = GroupBox1.Top + GroupBox1.Height + 6
                Me.Height = 702
                lnkToggleEmail.Text = "(Show...)"
            End If
        End If
    End Sub

    Private Sub mnuResultsManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuResultsManager.Click

        Try
            Dim p As New System.Diagnostics.Process
            ' A serial longer than two characters is sent as the s query value; otherwise the
            ' literal "unregistered" is sent.
            p.StartInfo.FileName = _
                "http://www.quizresults.example/manager/index.php?a=bcl" & IIf(Len(modRegister.sRegisteredSerial) > 2, "&s=" & modRegister.sRegisteredSerial, "&s=unregistered")
            ' Shell execution lets the URL open in the default browser instead of being run as a
            ' program.
            p.StartInfo.UseShellExecute = True
            p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            p.Start()
            ' Close frees this Process object only; the browser keeps running.
            p.Close()
        Catch ex As Exception
            MsgBox("Unable to launch your browser to http://www.quizresults.example/manager" & vbNewLine & vbNewLine & _
                   "Please visit http://www.quizresults.example/manager manually to view the FenreRel Results Manager site.", _
                   MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    Private Sub numMaxQuestions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles numMaxQuestions.ValueChanged

        ' UpdateMaxQuestions runs before the colouring below, which depends only on whether the
        ' value is zero.
        UpdateMaxQuestions()
        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        ' Zero draws the box in the Control colour and disables both labels; any other value
        ' brings back the Window colour.
        If numMaxQuestions.Value = 0 Then
            numMaxQuestions.BackColor = System.Drawing.SystemColors.Control
            lblRandomMax1.Enabled = False
            lblRandomMax2.Enabled = False
        Else
            numMaxQuestions.BackColor = System.Drawing.SystemColors.Window
            lblRandomMax1.Enabled = True
            lblRandomMax2.Enabled = True
        End If

    End Sub

    Private Sub chkRandomize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkRandomize.CheckedChanged

        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        ' Prompts only for an interactive check by an unregistered user. The "chkRandomized" key
        ' limits this to one prompt, and the box stays checked whatever the answer.
        If bRegistered = False And chkRandomize.Checked = True And bLoadingQuestions = False Then
            PleaseRegister(vbTab & "- Randomized Question Order / Question Amount", True, "chkRandomized")
        End If
        If chkRandomize.Checked = True Then
            numMaxQuestions.Enabled = True
            ' Enabling the box does not raise ValueChanged, so the zero/non-zero colouring is
            ' repeated here.
            If numMaxQuestions.Value = 0 Then
                numMaxQuestions.BackColor = System.Drawing.SystemColors.Control
                lblRandomMax1.Enabled = False
                lblRandomMax2.Enabled = False
            Else
                numMaxQuestions.BackColor = System.Drawing.SystemColors.Window
                lblRandomMax1.Enabled = True
                lblRandomMax2.Enabled = True
            End If
        Else
            ' Unchecking disables the count and both labels whatever the count is.
            numMaxQuestions.Enabled = False
            lblRandomMax1.Enabled = False
            lblRandomMax2.Enabled = False
        End If

    End Sub

    Private Sub chkCompleteAttempts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkCompleteAttempts.CheckedChanged

        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        If bRegistered = False And chkCompleteAttempts.Checked = True And bLoadingQuestions = False Then
            PleaseRegister(vbTab & "- Completion Attempt Limit", True, "chkCompleteAttempts")
        End If
        If chkCompleteAttempts.Checked = True Then
            ' A zero count becomes 1 when the limit is switched on. That raises
            ' numCompleteAttempts_ValueChanged, which brings back the Window colour.
            If numCompleteAttempts.Value = 0 Then
                numCompleteAttempts.Value = 1
            End If
            numCompleteAttempts.Enabled = True
        Else
            numCompleteAttempts.Enabled = False
        End If

    End Sub

    Private Sub numCompleteAttempts_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numCompleteAttempts.ValueChanged

        bIsChanged = True
        ToggleSaveStatus(bIsChanged)
        ' Zero shows the Control colour; any other count shows the Window colour.
        If numCompleteAttempts.Value = 0 Then
            numCompleteAttempts.BackColor = System.Drawing.SystemColors.Control
        Else
            numCompleteAttempts.BackColor = System.Drawing.SystemColors.Window
        End If

    End Sub

    ''' <summary>
    ''' Builds a string of intLen capital letters. The seed is the current millisecond (0 to 999),
    ''' so calls within the same millisecond return the same string.
    ''' </summary>
    Private Function RandomStringGenerator(ByVal intLen As Integer) As String
        Try
            Dim intLoopCount As Integer
            Dim r As System.Random
            r = New System.Random(System.DateTime.Now.Millisecond())
            Dim szReturn As String
            szReturn = ""
            ' The loop runs from 1 to intLen inclusive, so it yields intLen letters. For example,
            ' intLen = 8 gives 8 characters.
            For intLoopCount = 1 To intLen
                ' NextDouble lies in [0,1), so 26 times it plus 65 truncates to 65 to 90, which is
                ' A to Z. For example 0.5 gives 13 + 65 = 78, which is "N".
                szReturn &= Chr(Int((26 * r.NextDouble()) + 65))
            Next intLoopCount
            Return szReturn
        Catch ex As Exception
            ' On error this returns intLen copies of "X"; for example 3 gives "XXX".
            Return "".PadLeft(intLen, "X"c)
        End Try
    End Function

    Private Sub txtTitle_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.DoubleClick
        If Debugger.IsAttached = False Then Exit Sub

    End Sub

    ''' <summary>
    ''' Shows the register message only when the user is unregistered and no load, save or reset is
    ''' running. A non-empty key is recorded before the box appears, so answering No still hides
    ''' later prompts with that key. An empty key prompts every time.
    ''' </summary>
    Public Function PleaseRegister( _
                        Optional ByVal sTheseFeatures As String = "", _
                        Optional ByVal bShowPrompt As Boolean = True, _
                        Optional ByVal sOnlyShowOnce As String = "" _
                        ) As Boolean

        If bRegistered = False And bLoadingQuestions = False And bIsSaving = False And bResetting = False Then
            If sOnlyShowOnce <> "" Then
                If aPleaseRegisterPrompts.Count > 0 Then
                    If aPleaseRegisterPrompts.Contains(sOnlyShowOnce) Then
                        Exit Function
                    End If
                End If
                aPleaseRegisterPrompts.Add(sOnlyShowOnce)
            End If
            ' Hides the status window first so it does not cover the message box.
            If bShownStatus = True Or frmStatus.Visible = True Then
                ShowStatus("", False, True, True)
            End If

            ' Text with features uses the plural wording, then the feature list. With bShowPrompt
            ' True the box asks Yes/No with No as default; with False it shows one Exclamation
            ' button, so the Yes branch cannot run.
            If MsgBox(IIf(sTheseFeatures <> "", "The following feature(s) are", "This feature is") & _
                      " deactivated until you register FenreRel." & _
                      IIf(sTheseFeatures <> "", vbNewLine & vbNewLine & sTheseFeatures, "") & _
                      IIf(bShowPrompt = True, vbNewLine & vbNewLine & "Would you like to register now?", ""), _
                      IIf(bShowPrompt = True, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, MsgBoxStyle.Exclamation), _
                      "FenreRel - Please Register!") = MsgBoxResult.Yes Then
                ' A Yes answer reuses the Register menu's own click handler.
                mnuRegister.PerformClick()
            End If
        End If

    End Function

    '''''' END OF REGISTRATION STUFF ''''''

    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click

        ' Unregistered users get the general prompt with no key, so it appears on every export
        ' attempt.
        If bRegistered = False Then
            PleaseRegister(, True)
            Exit Sub
        End If

        ' The Next button handler runs with bIsSaving True, so any PleaseRegister call inside it
        ' stays silent. iTotalQuestions is read only after that handler has run.
        bIsSaving = True
        Me.btnNext_Click(sender, e)
        bIsSaving = False

        If iTotalQuestions = 0 Then
            MsgBox("There are no questions to export! Please create a question first.", _
                    MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            ' Starting folder, in order: the folder of the last opened file if that file still
            ' exists, then "My Quizzes" under Documents, then Documents. Errors here are ignored.
            If sLastOpenedFile <> "" And save2.InitialDirectory = "" Then
                If File.Exists(sLastOpenedFile) = True Then
                    save2.InitialDirectory = Path.GetDirectoryName(sLastOpenedFile)
                End If
            End If
            If save2.InitialDirectory = "" Then
                Dim sMyQuizzesPath
                sMyQuizzesPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\"
                If Mid(sMyQuizzesPath, Len(sMyQuizzesPath), 1) <> "\" Then
                    sMyQuizzesPath = sMyQuizzesPath & "\"
                End If
                If Directory.Exists(sMyQuizzesPath & "My Quizzes") = True Then
                    save2.InitialDirectory = sMyQuizzesPath & "My Quizzes"
                Else
                    save2.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                End If
            End If
        Catch ex As Exception
        End Try
        save2.OverwritePrompt = True

        save2.Filter = "CSV (Comma delimited) (*.csv)|*.csv|All Files (*.*)|*.*"

        ' Clears the designer's default name so the dialog does not suggest it.
        If save2.FileName = "SaveFileDialog2" Then
            save2.FileName = ""
        End If

        save2.Title = "Export Questions to CSV As"
        If sLastOpenedFile <> "" Then
            ' Suggests the last opened file's base name with .csv; for example quiz1.abc becomes
            ' quiz1.csv.
            save2.FileName = System.IO.Path.GetFileNameWithoutExtension(sLastOpenedFile) & ".csv"
        End If

        If save2.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                ' Remembers the export folder as the import dialog's start folder and stores it in
                ' the application's registry settings. Failures are ignored.
                open3.InitialDirectory = Path.GetDirectoryName(save2.FileName)
                SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathImportExport", open3.InitialDirectory)
            Catch ex As Exception

            End Try

            ShowStatus("Exporting Questions to CSV file", True, True, True)
            Dim alElements As ArrayList, alRows As ArrayList
            alRows = New ArrayList
            ' The question arrays are read from index 1 to iTotalQuestions. Each row is nine
            ' key/value entries in a fixed order: question, answer1 to answer6, correct,
            ' description.
            For intLoopCount As Integer = 1 To iTotalQuestions
                alElements = New ArrayList
                Dim deThisEntry As DictionaryEntry
                deThisEntry.Key = "question"
                deThisEntry.Value = aQuestions(intLoopCount)
                ' DictionaryEntry is a structure, so each Add boxes a copy. Reusing deThisEntry
                ' therefore leaves earlier entries unchanged.
                alElements.Add(deThisEntry)
                deThisEntry.Key = "answer1"
                deThisEntry.Value = aAnswer1(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "answer2"
                deThisEntry.Value = aAnswer2(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "answer3"
                deThisEntry.Value = aAnswer3(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "answer4"
                deThisEntry.Value = aAnswer4(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "answer5"
                deThisEntry.Value = aAnswer5(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "answer6"
                deThisEntry.Value = aAnswer6(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "correct"
                deThisEntry.Value = aCorrectAnswers(intLoopCount)
                alElements.Add(deThisEntry)
                deThisEntry.Key = "description"
                deThisEntry.Value = aDescriptions(intLoopCount)
                alElements.Add(deThisEntry)
                alRows.Add(alElements)
            Next intLoopCount
            If alRows.Count = 0 Then
                ShowStatus("", False, True, True)
                MsgBox("There are no questions to export! Please create a question first.", _
                        MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Try
                If File.Exists(save2.FileName) = True Then
                    Try
                        ' The dialog has already asked about overwriting. If deleting the old file
                        ' fails, that is ignored and WriteCSV still runs.
                        File.Delete(save2.FileName)
                    Catch ex As Exception

                    End Try
                End If
                ' WriteCSV's Boolean result picks the success or failure message. The status
                ' window is hidden before either box appears.
                If WriteCSV(save2.FileName, alRows, True, True, False) = True Then
                    ShowStatus("", False, True, True)
                    MsgBox("""" & save2.FileName & """" & vbNewLine & vbNewLine & _
                        "Export to CSV completed successfully!", MsgBoxStyle.Information)
                Else
                    ShowStatus("", False, True, True)
                    MsgBox("""" & save2.FileName & """" & vbNewLine & vbNewLine & _
                        "Failed to Export to CSV!", MsgBoxStyle.Exclamation)
                End If
            Catch ex As Exception
                ' An exception while writing is reported the same way as a failure, with its
                ' message added.
                ShowStatus("", False, True, True)
                MsgBox("""" & save2.FileName & """" & vbNewLine & vbNewLine & _
                    "Failed to Export to CSV!" & vbNewLine & vbNewLine & _
                    "Details: " & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If

    End Sub

End Class
