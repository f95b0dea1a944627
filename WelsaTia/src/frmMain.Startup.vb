' Sets up the quiz builder's main window when it loads: it places the window and its three image
' windows on screen, restores saved registration details and dialog folders, and can open a quiz
' package named on the command line. The Load handler works in a fixed order: library check and
' stored data first, then layout, then registration, then the empty quiz, and only then the
' command-line package. With the /csceq switch the windows stay hidden, the package goes straight
' to the Build EXE menu item and the form closes before the rest of the handler runs. Values are
' kept with SaveSetting and GetSetting in the application's "Settings" section. The handler ends
' by marking the quiz as unchanged.
Imports System.IO
Imports Chilkat
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Command-line argument string with the /csceq switch and any double quotes removed, tested as
    ''' a file path.
    ''' </summary>
    Private sQuestionFileName As String
    ''' <summary>
    ''' Incremented here each time a command-line package passes the CheckICSharpCode(True) check.
    ''' </summary>
    Private iRegOpenCount As Integer

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuRegister As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Most setting reads and writes below sit in Try blocks that ignore their errors, so a bad
    ''' stored value or a missing folder leaves the defaults in place instead of stopping the load.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        Call CheckICSharpCode(False)
        Call LoadZPW()
        bRegistered = False
        Try
            ' The program's own folder is stored as LastPath on every start.
            SaveSetting("Jane Sample\FenreRel", "Settings", "LastPath", AppDomain.CurrentDomain.BaseDirectory)
        Catch ex As Exception
        End Try

        'center main form on screen
        Me.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2) - ((frmImage.Width + 10) / 2))
        Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2) - (65))
        ' Left is shifted by half of frmImage's width plus its 10-pixel gap so the pair is centred
        ' together, e.g. working width 1280, form 600, frmImage 400 gives 640 − 300 − 205 = 135.
        ' If either coordinate comes out negative, both are reset to 0.
        If (Me.Top < 0) Or (Me.Left < 0) Then
            Me.Top = 0
            Me.Left = 0
        End If

        'fix controls on form
        If IsBelowXP() Then MenuStrip1.BackColor = Me.BackColor
        If IsBelowXP() Then MenuStrip1.ForeColor = Me.ForeColor

        ' Group boxes are stacked under the menu strip with 6-pixel gaps.
        Me.GroupBox1.Top = MenuStrip1.Top + MenuStrip1.Height + 6
        Me.GroupBox3.Top = GroupBox1.Top + GroupBox1.Height + 6

        ' Each txtImageFile box takes the exact place and size of its txtImage box, and the
        ' txtImage boxes are then hidden.
        With txtImageFile
            .Location = txtImage.Location
            .Size = txtImage.Size
        End With
        With txtImageFile2
            .Location = txtImage2.Location
            .Size = txtImage2.Size
        End With
        With txtImageFile3
            .Location = txtImage3.Location
            .Size = txtImage3.Size
        End With
        txtImage.Visible = False
        txtImage2.Visible = False
        txtImage3.Visible = False

        'place images/zoom forms on screen
        Dim bMovedImages As Boolean = False
' The three image windows are placed in a column to the right of the main form, 10 pixels apart.
' Setting Owner keeps them tied to the main form.
OnceAgain:
        With frmImage
            .WindowState = FormWindowState.Normal
            .Left = Me.Left + Me.Width + 10
            .Top = Me.Top
            .Show()
            .Owner = Me
        End With
        With frmImage2
            .WindowState = FormWindowState.Normal
            .Left = Me.Left + Me.Width + 10
            .Top = frmImage.Top + frmImage.Height + 10
            .Show()
            .Owner = Me
        End With
        With frmImage3
            .WindowState = FormWindowState.Normal
            .Left = Me.Left + Me.Width + 10
            .Top = frmImage2.Top + frmImage2.Height + 10
            .Show()
            .Owner = Me
        End With
        ' If the first image window runs past the right edge of the working area, the main form
        ' moves to Left 0 and placement is redone. bMovedImages allows this only once, so a screen
        ' that is still too narrow leaves the windows where they fall.
        If ((frmImage.Left + frmImage.Width) > Screen.PrimaryScreen.WorkingArea.Width) And (bMovedImages = False) Then
            Me.Left = 0
            bMovedImages = True
            GoTo OnceAgain
        End If

        LoadPositioning()

        'reset registration info
        Try
            ' Registration is checked only when both a stored name and a stored serial exist;
            ' otherwise bRegistered stays False from above.
            Dim sReadName As String = GetSetting("Jane Sample\FenreRel", "Settings", "Name", "")
            Dim sReadSerial As String = GetSetting("Jane Sample\FenreRel", "Settings", "Serial", "")
            If (sReadName <> "") And (sReadSerial <> "") Then
                bRegistered = IsRegistered(sReadName, sReadSerial, False)
                If bRegistered Then mnuRegister.Text = "&Registered to " & SuperTrim(sReadName)
                If bRegistered Then sRegisteredName = SuperTrim(sReadName)
                If bRegistered Then sRegisteredSerial = SuperTrim(sReadSerial)
                Try
                    ' The '>' mask upper-cases input and the dashes are literals, so a serial
                    ' stored without them is rewritten in dashed, upper-case form. For example,
                    ' "abcd1234efgh5678ij" becomes "ABCD-1234-EFGH-5678-IJ".
                    Dim pBox As New MaskedTextBox(">AAAA-AAAA-AAAA-AAAA-AA")
                    pBox.Text = sRegisteredSerial
                    If pBox.Text <> sRegisteredSerial Then sRegisteredSerial = pBox.Text
                    pBox.Dispose()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ' Any failure while reading or checking the registration counts as unregistered.
            bRegistered = False
        End Try

        ' The empty quiz is set up as New does, before any command-line package is loaded.
        ResetAll()

        UpdateMenus()
        Call ManageMRU("", False)

        'test for command to quick load file...
        sQuestionFileName = Trim(Command())
        Dim bIsCSCEQ As Boolean = False
        ' The switch is removed in four spellings: with spaces on both sides, with a leading
        ' space, bare, and with a trailing space. For example, "C:\q.fqp" /csceq loses " /csceq"
        ' at the second step.
        If InStr(sQuestionFileName, "/csceq", CompareMethod.Text) > 0 Then
            bIsCSCEQ = True
            sQuestionFileName = Trim(sQuestionFileName.Replace(" " & "/csceq" & " ", ""))
            If InStr(sQuestionFileName, "/csceq", CompareMethod.Text) > 0 Then
                sQuestionFileName = Trim(sQuestionFileName.Replace(" " & "/csceq", ""))
                If InStr(sQuestionFileName, "/csceq", CompareMethod.Text) > 0 Then
                    sQuestionFileName = Trim(sQuestionFileName.Replace("/csceq", ""))
                    If InStr(sQuestionFileName, "/csceq", CompareMethod.Text) > 0 Then sQuestionFileName = Trim(sQuestionFileName.Replace("/csceq" & " ", ""))
                End If
            End If
        End If
        ' Double quotes are removed so a quoted path containing spaces can be passed to
        ' File.Exists.
        sQuestionFileName = Replace(Trim(sQuestionFileName), Chr(34), "")
        If File.Exists(sQuestionFileName) Then
            ' The switch takes effect only when the named file exists; otherwise loading carries
            ' on as a normal start.
            If bIsCSCEQ = True Then bCSCEQ = True
            If bCSCEQ Then
                frmImage.Hide()
                frmImage2.Hide()
                frmImage3.Hide()
            End If
            'load in file path as new default save path
            Try
                ' LCase makes the ".tmp" test case-insensitive, and a match anywhere in the path
                ' stops that folder from being remembered as the projects folder.
                If InStr(LCase(sQuestionFileName), ".tmp") = 0 Then
                    save1.InitialDirectory = Path.GetDirectoryName(sQuestionFileName)
                    SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathProjects", save1.InitialDirectory)
                End If
            Catch ex As Exception
            End Try

            If CheckICSharpCode(True) Then
                'try to load file
                Try
                    ' In normal mode the form is shown before the package loads; in /csceq mode it
                    ' stays hidden.
                    If bCSCEQ = False Then Me.Show()
                    LoadQuestions(sQuestionFileName, False)
                    ShowStatus("", False, True, True)
                    If bCSCEQ Then
                        ' A build runs only if LoadQuestions left sLastOpenedFile non-empty.
                        ' Either way the form closes and Exit Sub skips the tooltips and folder
                        ' setup below.
                        If Not sLastOpenedFile = "" Then
                            mnuBuildEXE.PerformClick()
                            Me.Close()
                            Exit Sub
                        Else
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    'won't load
                    ShowStatus("", False, True, True)
                    ' In normal mode the handler continues after this message; in /csceq mode the
                    ' form closes.
                    MsgBox("Unable to open the FenreRel Quiz Package!" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "FenreRel Builder - Unable to Open Quiz Package!")
                    If bCSCEQ Then
                        Me.Close()
                        Exit Sub
                    End If
                End Try
                ' This is counted whenever the check above passed, even if LoadQuestions threw and
                ' only its message was shown.
                iRegOpenCount += 1
            End If
        End If

        'create ToolTips
        ToolTip1.SetToolTip(txtTitle, "Type the quiz title here")
        ' Tooltips are attached to every editing control of the main form.
        ToolTip1.SetToolTip(txtQuizDescription, "Type a brief description of the quiz that will be displayed before the user begins the quiz")
        ToolTip1.SetToolTip(chkPW, "Check to enable password protection to prevent users from editing this Quiz Package")
        ToolTip1.SetToolTip(chkPWUse, "Check to enable password protection to prevent users from taking this Quiz Package")
        ToolTip1.SetToolTip(txtPW, "Type the Password Protect From Edit password here")
        ToolTip1.SetToolTip(txtPWUse, "Type the Password Protect From Use password here")
        ToolTip1.SetToolTip(cbBack, "Check to disable the Back button from the user")
        ToolTip1.SetToolTip(cbEmail, "Check to enable the automatic emailing of results")
        ToolTip1.SetToolTip(numScore, "Select the minimum required passing score (0 to disable)")
        ToolTip1.SetToolTip(numTimeout, "Select the maximum time limit required to finish the quiz (0 to disable)")
        ToolTip1.SetToolTip(chkAlphaList, "Check this to enable alphabetical list view for the questions (A-F instead of 1-6)")
        ToolTip1.SetToolTip(chkCompleteAttempts, "Check this to limit the amount of times a user can complete this quiz")
        ToolTip1.SetToolTip(numCompleteAttempts, "Select the maximum number of times the user can complete this quiz")
        ToolTip1.SetToolTip(chkRandomize, "Check this to enable FenreRel to display the questions to the user in a random order")
        ToolTip1.SetToolTip(numMaxQuestions, "Select the maximum number of questions to display to the user")
        ToolTip1.SetToolTip(txtEmail, "Type the email address to send to for automatic emailing of results (separate multiple addresses with ; , or a space)")
        ToolTip1.SetToolTip(txtSMTP, "Type the SMTP server host address for automatic emailing of results")
        ToolTip1.SetToolTip(txtUser, "Type the SMTP username for the SMTP host for automatic emailing of results")
        ToolTip1.SetToolTip(txtPass, "Type the SMTP password for the SMTP host for automatic emailing of results")
        ToolTip1.SetToolTip(chkUpload, "Check to enable the automatic uploading of results to results.example")
        ToolTip1.SetToolTip(txtQuestion, "Type question for this quiz here")
        ToolTip1.SetToolTip(answer1, "Type the 1st answer to this question here")
        ToolTip1.SetToolTip(answer2, "Type the 2nd answer to this question here")
        ToolTip1.SetToolTip(answer3, "Type the 3rd answer to this question here")
        ToolTip1.SetToolTip(answer4, "Type the 4th answer to this question here")
        ToolTip1.SetToolTip(answer5, "Type the 5th answer to this question here")
        ToolTip1.SetToolTip(answer6, "Type the 6th answer to this question here")
        ToolTip1.SetToolTip(correct1, "Select this to make answer 1 the correct answer for this question")
        ToolTip1.SetToolTip(correct2, "Select this to make answer 2 the correct answer for this question")
        ToolTip1.SetToolTip(correct3, "Select this to make answer 3 the correct answer for this question")
        ToolTip1.SetToolTip(correct4, "Select this to make answer 4 the correct answer for this question")
        ToolTip1.SetToolTip(correct5, "Select this to make answer 5 the correct answer for this question")
        ToolTip1.SetToolTip(correct6, "Select this to make answer 6 the correct answer for this question")
        ToolTip1.SetToolTip(txtDescription, "Type a description of the correct answer that will be provided to the user if they answer incorrectly")
        ToolTip1.SetToolTip(btnDelete, "Click to delete this question from the quiz and reposition any following questions")
        ToolTip1.SetToolTip(btnClear, "Click to erase the contents of the selected question but leave any following questions in their current position")
        ToolTip1.SetToolTip(btnFirst, "Click to go to the first question")
        ToolTip1.SetToolTip(btnBack, "Click to go to the previous question")
        ToolTip1.SetToolTip(btnNext, "Click to go to the next question or to create a new question")
        ToolTip1.SetToolTip(btnLast, "Click to go to the last question")

        'load smart paths into dialogs (2003)
        Try
            ' A stored folder is used only when it is non-empty and still exists. Because this
            ' runs after the command-line block, save1 is set again here, but to the projects
            ' folder that block has just saved.
            Dim sLastPathImages As String = GetSetting("Jane Sample\FenreRel", "Settings", "LastPathImages", "")
            Dim sLastPathProjects As String = GetSetting("Jane Sample\FenreRel", "Settings", "LastPathProjects", "")
            Dim sLastPathImportExport As String = GetSetting("Jane Sample\FenreRel", "Settings", "LastPathImportExport", "")
            Dim sLastPathBuild As String = GetSetting("Jane Sample\FenreRel", "Settings", "LastPathBuild", "")

            If Not sLastPathImages = "" Then
                If Directory.Exists(sLastPathImages) Then open1.InitialDirectory = sLastPathImages
            End If
            If Not sLastPathProjects = "" Then
                If Directory.Exists(sLastPathProjects) Then
                    open2.InitialDirectory = sLastPathProjects
                    save1.InitialDirectory = sLastPathProjects
                End If
            End If
            If Not sLastPathBuild = "" Then
                If Directory.Exists(sLastPathBuild) Then save3.InitialDirectory = sLastPathBuild
            End If
            If Not sLastPathImportExport = "" Then
                ' The import/export folder serves both the save2 and open3 dialogs.
                If Directory.Exists(sLastPathImportExport) Then save2.InitialDirectory = sLastPathImportExport
                If Directory.Exists(sLastPathImportExport) Then open3.InitialDirectory = sLastPathImportExport
            End If
        Catch ex As Exception
        End Try

        'show/hide image display
        If GetSetting("Jane Sample\FenreRel", "Settings", "HideImages", "False") = "True" Then
            ' The menu item is clicked only while its text reads "Hide Images", so its own handler
            ' hides the images once and a second toggle cannot happen.
            If mnuToggleImages.Text = "Hide Images" Then mnuToggleImages.PerformClick()
        End If

        ' The changed flag is cleared last, after any package load, so the form starts out
        ' unchanged whatever the earlier steps set.
        bIsChanged = False
        Call ToggleSaveStatus(bIsChanged)

    End Sub

End Class
