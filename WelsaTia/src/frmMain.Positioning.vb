' Keeps the main quiz-editing window in step with its data and with its placement on screen.
' LoadQuestion copies one question's entries from the parallel arrays into the editor controls and
' the three image windows, then refreshes the counter caption and the navigation buttons. On
' closing, the form offers to save unsaved changes, removes temporary files, and calls
' SavePositioning, which packs the restored bounds, screen index and window state into one
' 48-digit hex setting. LoadPositioning reads that setting back, checks it against the current
' screens and applies it. On failure it falls back through ResetPositioning to the bounds it
' captured on entry.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the editor from the arrays at index iQuestion, which must be a valid index for each of
    ''' them. The caption and button states come instead from iCurrentQuestion and iTotalQuestions,
    ''' so callers must set those before calling.
    ''' </summary>
    Public Sub LoadQuestion(ByVal iQuestion As Integer)
        txtQuestion.Text = aQuestions(iQuestion)
        txtDescription.Text = aDescriptions(iQuestion)
        answer1.Text = aAnswer1(iQuestion)
        answer2.Text = aAnswer2(iQuestion)
        answer3.Text = aAnswer3(iQuestion)
        answer4.Text = aAnswer4(iQuestion)
        answer5.Text = aAnswer5(iQuestion)
        answer6.Text = aAnswer6(iQuestion)
        txtImage.Text = aImages(iQuestion)
        txtImage2.Text = aImages2(iQuestion)
        txtImage3.Text = aImages3(iQuestion)
        ' All six boxes are cleared first so that at most one ends up checked; a stored answer
        ' outside 1 to 6 leaves none checked.
        correct1.Checked = False
        correct2.Checked = False
        correct3.Checked = False
        correct4.Checked = False
        correct5.Checked = False
        correct6.Checked = False
        If aCorrectAnswers(iQuestion) = 1 Then correct1.Checked = True
        If aCorrectAnswers(iQuestion) = 2 Then correct2.Checked = True
        If aCorrectAnswers(iQuestion) = 3 Then correct3.Checked = True
        If aCorrectAnswers(iQuestion) = 4 Then correct4.Checked = True
        If aCorrectAnswers(iQuestion) = 5 Then correct5.Checked = True
        If aCorrectAnswers(iQuestion) = 6 Then correct6.Checked = True

        Try
            ' Each viewer is reset to the placeholder image before loading, so a failed load below
            ' never leaves the previous question's picture showing. This block shares one Try, so
            ' an error here skips the cursor checks that follow.
            My.Forms.frmImage.picImage.Image = My.Resources.noimage
            My.Forms.frmImage2.picImage.Image = My.Resources.noimage
            My.Forms.frmImage3.picImage.Image = My.Resources.noimage


            ' When a viewer's cursor field reads "Cursors.Cross", its click handler is run once
            ' with empty arguments, before the new image is loaded.
            If My.Forms.frmImage.picImageCursor = "Cursors.Cross" Then
                My.Forms.frmImage.picImage_Click("", System.EventArgs.Empty)
            End If
            If My.Forms.frmImage2.picImageCursor = "Cursors.Cross" Then
                My.Forms.frmImage2.picImage_Click("", System.EventArgs.Empty)
            End If
            If My.Forms.frmImage3.picImageCursor = "Cursors.Cross" Then
                My.Forms.frmImage3.picImage_Click("", System.EventArgs.Empty)
            End If
        Catch ex As Exception

        End Try

        ' Each image loads in its own Try, so a bad path for one viewer falls back to the
        ' placeholder without stopping the other two.
        Try

            LoadImageClone(txtImage.Text, My.Forms.frmImage.picImage)
        Catch ex As Exception
            My.Forms.frmImage.picImage.Image = My.Resources.noimage
        End Try

        Try

            LoadImageClone(txtImage2.Text, My.Forms.frmImage2.picImage)
        Catch ex As Exception
            My.Forms.frmImage2.picImage.Image = My.Resources.noimage
        End Try

        Try

            LoadImageClone(txtImage3.Text, My.Forms.frmImage3.picImage)
        Catch ex As Exception
            My.Forms.frmImage3.picImage.Image = My.Resources.noimage
        End Try

        ' The shown number treats 0 as 1, and the total grows by one when that number passes
        ' iTotalQuestions, so a question beyond the stored count still counts itself. For example,
        ' iCurrentQuestion 5 with iTotalQuestions 4 reads "Question 5 of 5", while 3 with 4 reads
        ' "Question 3 of 4".
        GroupBox3.Text = "Question " & IIf(iCurrentQuestion = 0, 1, iCurrentQuestion) & " of " & IIf(IIf(iCurrentQuestion = 0, 1, iCurrentQuestion) > iTotalQuestions, iTotalQuestions + 1, iTotalQuestions)

        UpdateMaxQuestions()

        ' Keeps an empty quiz from showing a total of zero.
        If GroupBox3.Text = "Question 1 of 0" Then
            GroupBox3.Text = "Question 1 of 1"
        End If

        ' btnLast is enabled while iCurrentQuestion is below iTotalQuestions, and btnFirst only
        ' past question 1. With 4 questions, question 4 gives 4 <= 3, which is false, so btnLast
        ' is disabled.
        If iCurrentQuestion <= iTotalQuestions - 1 Then
            btnLast.Enabled = True
        Else
            btnLast.Enabled = False
        End If
        If iCurrentQuestion > 1 Then
            btnFirst.Enabled = True
        Else
            btnFirst.Enabled = False
        End If

        UpdateMenus()

    End Sub

    ''' <summary>
    ''' End stops the whole process once the main window has closed, so other open forms do not keep
    ''' it running.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed
        End
    End Sub

    ''' <summary>
    ''' Close handling runs in a set order: the save prompt may cancel the close, and only a close
    ''' that goes ahead reaches the cleanup and the position save below.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing
        If bIsChanged = True Then
            Dim btnResult As MsgBoxResult = MsgBoxResult.Cancel
            ' When bCSCEQ is True the prompt is skipped and the result counts as No, so changes
            ' are dropped without asking.
            If bCSCEQ = False Then
                Try
                    ' The style flags add up to 512 + 1 + 2 + 16 + 32 = 563, which is
                    ' DefaultButton3 + YesNoCancel (3) + Exclamation (48). The result is Yes, No
                    ' and Cancel buttons with Cancel as the default. The Catch repeats the prompt
                    ' without the file name in case building it throws.
                    btnResult = MsgBox("The " & IIf(sLastOpenedFile = "", "Untitled", Chr(34) & Path.GetFileName(sLastOpenedFile) & Chr(34)) & " Quiz Package file has changed." & vbNewLine & vbNewLine & "Do you want to save the changes?", CType(MsgBoxStyle.DefaultButton3 + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical + MsgBoxStyle.Question, MsgBoxStyle))
                Catch ex As Exception
                    btnResult = MsgBox("The Quiz Package file has changed." & vbNewLine & vbNewLine & "Do you want to save the changes?", CType(MsgBoxStyle.DefaultButton3 + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical + MsgBoxStyle.Question, MsgBoxStyle))
                End Try
            Else
                btnResult = MsgBoxResult.No
            End If
            If btnResult = MsgBoxResult.Yes Then
                ' SaveQuiz gets True when a file name is known and False for an untitled quiz. A
                ' False result from the save cancels the close, so the window and its changes
                ' stay.
                If SaveQuiz(sLastOpenedFile <> "") = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    e.Cancel = False
                End If
            ElseIf btnResult = MsgBoxResult.No Then
                e.Cancel = False
            ElseIf btnResult = MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ShowStatus("Cleaning up", True, True, True)

        ' Each viewer gets the placeholder image in its own Try, so one failure does not skip the
        ' others.
        Try
            My.Forms.frmImage.picImage.Image = My.Resources.noimage

        Catch ex As Exception

        End Try

        Try
            My.Forms.frmImage2.picImage.Image = My.Resources.noimage
        Catch ex As Exception

        End Try

        Try
            My.Forms.frmImage3.picImage.Image = My.Resources.noimage
        Catch ex As Exception

        End Try

        ' Blank or whitespace-only names are skipped, and a failed delete is ignored so closing
        ' continues.
        If Trim(sTempFileName) <> "" Then
            Try
                File.Delete(sTempFileName)
            Catch ex As Exception

            End Try
        End If

        If Trim(sTemporaryPath) <> "" Then
            Try
                ' The folder is deleted recursively only when its lowercased parent path begins
                ' with the lowercased system temp path. A folder failing that test is left in
                ' place.
                If Mid(LCase(Path.GetDirectoryName(sTemporaryPath)), 1, Len(Path.GetTempPath)) = LCase(Path.GetTempPath) Then
                    Directory.Delete(sTemporaryPath, True)
                End If
            Catch ex As Exception

            End Try
        End If

        ' SavePositioning may switch a maximized or minimized window back to Normal to read its
        ' bounds, so it runs at the very end of closing.
        SavePositioning()

        ShowStatus("", False, True, True)

    End Sub

    ''' <summary>
    ''' Returns True for the Windows 9x family, for Win32s, and for NT versions before 5.1; NT 5.1
    ''' and later return False. For an unlisted platform, or if reading the version throws, the
    ''' function ends without a True result and returns False.
    ''' </summary>
    Public Function IsBelowXP() As Boolean

        Try
            Dim sOS As OperatingSystem = Environment.OSVersion

            Select Case sOS.Platform
                Case PlatformID.Win32Windows, PlatformID.Win32S
                    Return True
                Case PlatformID.Win32NT
                    Select Case sOS.Version.Major

                        Case Is < 5
                            ' Stuff earlier than Windows 2000
                            Return True
                        Case 5
                            Select Case sOS.Version.Minor
                                Case 0
                                    ' Windows 2000
                                    Return True
                                Case Else
                                    Return False
                            End Select
                        Case Else
                            Return False
                    End Select

                Case Else

            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''* * *All the below code is related to saving / loading settings (user data  * * * ***
    Public Function LoadZPW() As Boolean

        ' Thirty entries are appended, then fourteen are removed by index, leaving sixteen. The
        ' survivors, in order, are those first added at positions 2, 3, 6, 7, 8, 10, 11, 12, 13,
        ' 14, 17, 18, 19, 21, 24 and 27. The indices assume aZPW was empty on entry; earlier items
        ' would be struck instead.
        aZPW.Add("ZPW_PART_00")
        aZPW.Add("ZPW_PART_01")
        aZPW.Add("")
        aZPW.Add("ZPW_PART_03")
        aZPW.Add("ZPW_PART_04")
        aZPW.Add("ZPW_PART_05")
        aZPW.Add("ZPW_PART_06")
        aZPW.Add("")
        aZPW.Add("ZPW_PART_08")
        aZPW.Add("ZPW_PART_09")
        aZPW.Add("ZPW_PART_10")
        aZPW.Add("ZPW_PART_11")
        aZPW.Add("ZPW_PART_12")
        aZPW.Add("")
        aZPW.Add("ZPW_PART_14")
        aZPW.Add("ZPW_PART_15")
        aZPW.Add("ZPW_PART_16")
        aZPW.Add("ZPW_PART_17")
        aZPW.Add("ZPW_PART_18")
        aZPW.Add("ZPW_PART_19")
        aZPW.Add("ZPW_PART_20")
        aZPW.Add("")
        aZPW.Add("ZPW_PART_22")
        aZPW.Add("ZPW_PART_23")
        aZPW.Add("ZPW_PART_24")
        aZPW.Add("ZPW_PART_25")
        aZPW.Add("ZPW_PART_26")
        aZPW.Add("ZPW_PART_27")
        aZPW.Add("ZPW_PART_28")
        aZPW.Add("ZPW_PART_29")

        ' Removal runs from the highest index down. Removing index 0 first would shift every later
        ' entry by one, and each higher index would then hit the wrong item.
        aZPW.RemoveAt(29)
        aZPW.RemoveAt(28)
        aZPW.RemoveAt(26)
        aZPW.RemoveAt(25)
        aZPW.RemoveAt(23)
        aZPW.RemoveAt(22)
        aZPW.RemoveAt(20)
        aZPW.RemoveAt(16)
        aZPW.RemoveAt(15)
        aZPW.RemoveAt(9)
        aZPW.RemoveAt(5)
        aZPW.RemoveAt(4)
        aZPW.RemoveAt(1)
        aZPW.RemoveAt(0)

        Return True
    End Function

    ''' <summary>
    ''' Saves the normal-state bounds, screen index and state only when they would leave the window
    ''' reachable. Any error returns False and leaves the stored setting as it was.
    ''' </summary>
    Public Function SavePositioning() As Boolean
        Try
            Dim sLeft As String = Me.Left.ToString
            Dim [sTop] As String = Me.Top.ToString
            Dim sWidth As String = Me.Width.ToString
            Dim sHeight As String = Me.Height.ToString
            Dim sScreen As String = "0"
            Dim sWindowState As String = "0"
            Dim bIsMinimized As Boolean = (WindowState = FormWindowState.Minimized)
            Dim bIsMaximized As Boolean = (WindowState = FormWindowState.Maximized)

            ' A minimized or maximized form is switched to Normal so Left, Top, Width and Height
            ' give the restored bounds. The original state survives only in bIsMinimized and
            ' bIsMaximized, and the form stays Normal afterwards.
            If WindowState = System.Windows.Forms.FormWindowState.Minimized Or WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                WindowState = System.Windows.Forms.FormWindowState.Normal
                sLeft = Me.Left.ToString
                [sTop] = Me.Top.ToString
                sWidth = Me.Width.ToString
                sHeight = Me.Height.ToString
            End If

            Dim lTotalWidth As Long = 0
            Dim lScreenHeight As Long = 0

            ' After the loop, lTotalWidth is the total width of all working areas and lScreenHeight is
            ' the height of the last screen. sScreen keeps the last screen whose test passed.
            For iScreen As Integer = 0 To Screen.AllScreens.Length - 1
                If (Me.Left + IIf(WindowState = 2, Math.Abs(Val([sTop])), 0) >= lTotalWidth And Me.Right - IIf(WindowState = 2, Math.Abs(Val([sTop])), 0) <= lTotalWidth + Screen.AllScreens(iScreen).WorkingArea.Width) Or Me.Top >= lScreenHeight And Me.Bottom <= lScreenHeight + Screen.AllScreens(iScreen).WorkingArea.Height Then
                    sScreen = iScreen.ToString
                End If
                lTotalWidth += Screen.AllScreens(iScreen).WorkingArea.Width
                lScreenHeight = Screen.AllScreens(iScreen).WorkingArea.Height
            Next iScreen

            Dim bUseActual As Boolean = True

            ' A position is rejected when the window lies wholly off the left or top edge, or
            ' starts past the summed width or the last screen's height. For example, Left -900
            ' with Width 800 gives 800 <= 900, so nothing is saved and the previous setting stays.
            If WindowState = 0 Then
                If CDbl(sLeft) < 0 Then
                    If CDbl(sWidth) <= Math.Abs(Val(sLeft)) Then
                        bUseActual = False
                    End If
                End If

                If CDbl([sTop]) < 0 Then
                    If CDbl(sHeight) <= Math.Abs(Val([sTop])) Then
                        bUseActual = False
                    End If
                End If

                If CDbl(sLeft) > lTotalWidth Then
                    bUseActual = False
                End If


                If CDbl([sTop]) > lScreenHeight Then
                    bUseActual = False
                End If
            End If
            If bIsMinimized = True Then : sWindowState = "1" : End If

            If bIsMaximized = True Then : sWindowState = "2" : End If

            If bUseActual = True Then

                ' Width and height are raised to MinimumSize, so a later restore never applies a
                ' size the form would refuse.
                If CDbl(sWidth) < MinimumSize.Width Then
                    sWidth = CStr(MinimumSize.Width)
                End If

                If CDbl(sHeight) < MinimumSize.Height Then
                    sHeight = CStr(MinimumSize.Height)
                End If

                Dim sPosition As String
                ' Each value becomes eight hex digits; Hex of a negative Integer gives its 32-bit
                ' two's-complement form, so Left -8 is stored as FFFFFFF8 and Left 100 as
                ' 00000064. Six fields in the order left, top, width, height, screen and state
                ' give the 48 characters LoadPositioning expects.
                sPosition = Hex(CInt(sLeft)).PadLeft(8, "0") & Hex(CInt([sTop])).PadLeft(8, "0") & Hex(sWidth).PadLeft(8, "0") & Hex(sHeight).PadLeft(8, "0") & Hex(sScreen).PadLeft(8, "0") & Hex(sWindowState).PadLeft(8, "0")
                ' SaveSetting writes to the current user's Visual Basic program-settings area of
                ' the registry, under the same application, section and key that LoadPositioning
                ' reads.
                SaveSetting("Altalix QuadeLor\FenreRel", "Settings", "Positioning", sPosition)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Puts the form back to the given bounds. It drops to Normal first so size and location apply
    ''' to the normal bounds, then reapplies the original state. CenterScreen affects only a form
    ''' not yet shown, and with no declared return type the function returns a boxed Boolean.
    ''' </summary>
    Public Function ResetPositioning(ByVal lOrigX As Long, ByVal lOrigY As Long, ByVal lOrigW As Long, ByVal lOrigH As Long, ByVal oOrigWS As FormWindowState)
        Try
            If WindowState <> System.Windows.Forms.FormWindowState.Normal Then
                WindowState = System.Windows.Forms.FormWindowState.Normal
            End If

            Me.Width = CInt(lOrigW)
            Me.Height = CInt(lOrigH)
            Me.Left = CInt(lOrigX)
            Me.Top = CInt(lOrigY)

            If WindowState <> oOrigWS Then
                WindowState = oOrigWS
            End If

            StartPosition = FormStartPosition.CenterScreen
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    Public Function LoadPositioning() As Boolean

        ' The bounds are captured before anything changes, so every failure path can put them back
        ' through ResetPositioning.
        Dim lOrigX As Long = Me.Left
        Dim lOrigY As Long = Me.Top
        Dim lOrigW As Long = Me.Width
        Dim lOrigH As Long = Me.Height
        Dim oOrigWS As FormWindowState = WindowState

        Try

            Dim sGetSetting As String = GetSetting("Altalix QuadeLor\FenreRel", "Settings", "Positioning")

            ' GetSetting gives an empty string when no value exists, which fails the length test.
            ' Anything other than exactly 48 hex digits restores the original bounds and returns
            ' False.
            If Len(sGetSetting) = 48 And IsHex(sGetSetting) = True Then  '8x6 = 48
                Dim sGetSettingArr(5) As String

                sGetSettingArr(0) = sGetSetting.Substring(0, 8)
                sGetSettingArr(1) = sGetSetting.Substring(8, 8)
                sGetSettingArr(2) = sGetSetting.Substring(16, 8)
                sGetSettingArr(3) = sGetSetting.Substring(24, 8)
                sGetSettingArr(4) = sGetSetting.Substring(32, 8)
                sGetSettingArr(5) = sGetSetting.Substring(40, 8)

                If sGetSettingArr.Length = 6 Then

                    Dim _sLeft, _sTop, _sHeight, _sWidth, _sScreen, _sWindowState As String
                    ' Convert.ToInt32 with base 16 reads eight digits as a signed 32-bit value,
                    ' mirroring Hex in SavePositioning: FFFFFFF8 becomes -8.
                    _sLeft = CStr(System.Convert.ToInt32(LCase(sGetSettingArr(0)), 16))
                    _sTop = CStr(System.Convert.ToInt32(LCase(sGetSettingArr(1)), 16))
                    _sWidth = CStr(System.Convert.ToInt32(LCase(sGetSettingArr(2)), 16))
                    _sHeight = CStr(System.Convert.ToInt32(LCase(sGetSettingArr(3)), 16))
                    _sScreen = CStr(System.Convert.ToInt32(LCase(sGetSettingArr(4)), 16))
                    _sWindowState = CStr(System.Convert.ToInt32(LCase(sGetSettingArr(5)), 16))

                    If IsNumeric(_sLeft) = False Or IsNumeric(_sTop) = False Or IsNumeric(_sWidth) = False Or IsNumeric(_sHeight) = False Or IsNumeric(_sScreen) = False Or IsNumeric(_sWindowState) = False Then
                        StartPosition = FormStartPosition.CenterScreen
                        Return False
                    End If

                    ' After the loop below, lTotalWidth is the sum of all working-area widths and
                    ' aScreenHeights holds each screen's working-area height by index.
                    Dim lTotalWidth As Long = 0
                    Dim aScreenHeights(Screen.AllScreens.Length - 1) As Long

                    For iScreen As Integer = 0 To UBound(aScreenHeights)
                        aScreenHeights(iScreen) = 0
                    Next

                    For iScreen As Integer = 0 To Screen.AllScreens.Length - 1
                        If (Me.Left + IIf(WindowState = 2, Math.Abs(Val(_sTop)), 0) >= lTotalWidth And Me.Right - IIf(WindowState = 2, Math.Abs(Val(_sTop)), 0) <= lTotalWidth + Screen.AllScreens(iScreen).WorkingArea.Width) Or Me.Top >= aScreenHeights(iScreen) And Me.Bottom <= aScreenHeights(iScreen) + Screen.AllScreens(iScreen).WorkingArea.Height Then

                        End If
                        lTotalWidth += Screen.AllScreens(iScreen).WorkingArea.Width
                        aScreenHeights(iScreen) = Screen.AllScreens(iScreen).WorkingArea.Height
                    Next iScreen

                    Dim bUseActual As Boolean = True

                    ' These are the same rejection tests as in SavePositioning, checked only while
                    ' the form is Normal. Here the top limit uses the saved screen's own height
                    ' rather than the last screen's.
                    If WindowState = 0 Then
                        If CDbl(_sLeft) < 0 Then
                            If CDbl(_sWidth) <= Math.Abs(Val(_sLeft)) Then
                                bUseActual = False
                            End If
                        End If
                        If CDbl(_sTop) < 0 Then
                            If CDbl(_sHeight) <= Math.Abs(Val(_sTop)) Then
                                bUseActual = False
                            End If
                        End If

                        If CDbl(_sLeft) > lTotalWidth Then
                            bUseActual = False
                        End If

                        ' If the saved screen index no longer exists, indexing aScreenHeights or
                        ' AllScreens throws, and the Catch restores the original bounds.
                        If CDbl(_sTop) > aScreenHeights(CInt(_sScreen)) Then
                            bUseActual = False
                        End If
                    End If

                    ' These steps sit in their own Try, so a failure partway through moving the
                    ' window restores the bounds captured on entry.
                    Try
                        If bUseActual = True Then
                            ' Nothing is applied when the saved screen reports a zero working-area
                            ' width, yet the function still returns True.
                            If Screen.AllScreens(CInt(_sScreen)).WorkingArea.Width <> 0 Then
                                If CDbl(_sWidth) < MinimumSize.Width Then
                                    _sWidth = CStr(MinimumSize.Width)
                                End If

                                If CDbl(_sHeight) < MinimumSize.Height Then
                                    _sHeight = CStr(MinimumSize.Height)
                                End If
                                ' Size is set before location, so the pull-back tests below use
                                ' the final width and height.
                                Me.Width = CInt(_sWidth)
                                Me.Height = CInt(_sHeight)

                                Me.Left = CInt(_sLeft)
                                Me.Top = CInt(_sTop)

                                ' This pulls the window back into reach. If its right edge is less
                                ' than 50 px past the screen's left working edge, Left becomes 0.
                                ' If Left is within 50 px of the total width, the right edge is
                                ' aligned to it. For example, with lTotalWidth 1920 and Left 1900,
                                ' Left becomes 1920 - Width.
                                If Me.Left + Me.Width < Screen.AllScreens(CInt(_sScreen)).WorkingArea.Left + 50 Then
                                    Me.Left = 0
                                End If
                                If Me.Top + Me.Height < Screen.AllScreens(CInt(_sScreen)).WorkingArea.Top + 50 Then
                                    Me.Top = 0
                                End If
                                If Me.Left > lTotalWidth - 50 Then
                                    Me.Left = lTotalWidth - Me.Width
                                End If
                                ' For the bottom edge, take a screen height of 1040, Top 1020 and
                                ' Height 600. 1020 exceeds 990, so Top becomes 1040 - 600 = 440.
                                If Me.Top > aScreenHeights(CInt(_sScreen)) - 50 Then
                                    Me.Top = aScreenHeights(CInt(_sScreen)) - Me.Height
                                End If

                                ' A saved state of 1 (minimized) leaves the window Normal; only 2
                                ' maximizes it.
                                If CDbl(_sWindowState) = 1 Then
                                ElseIf CDbl(_sWindowState) = 2 Then
                                    WindowState = FormWindowState.Maximized
                                End If


                            End If
                        Else
                            ' A rejected position keeps the current bounds and asks for centring
                            ' instead.
                            StartPosition = FormStartPosition.CenterScreen
                        End If

                        Return True
                    Catch ex As Exception
                        ResetPositioning(lOrigX, lOrigY, lOrigW, lOrigH, oOrigWS)
                        Return False
                    End Try
                Else
                    Return False
                End If
            Else
                ResetPositioning(lOrigX, lOrigY, lOrigW, lOrigH, oOrigWS)
                Return False
            End If
        Catch ex As Exception
            ResetPositioning(lOrigX, lOrigY, lOrigW, lOrigH, oOrigWS)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True only for a non-empty string made solely of hex digits in either case. An empty
    ''' string fails the + quantifier, and a Nothing argument makes IsMatch throw, which the Catch
    ''' turns into False.
    ''' </summary>
    Public Function IsHex(ByVal str As String) As Boolean
        Try
            Return System.Text.RegularExpressions.Regex.IsMatch(str, "^[a-fA-F0-9]+$")

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''* * *All the above code is related to saving / loading settings (user data  * * * ***
End Class
