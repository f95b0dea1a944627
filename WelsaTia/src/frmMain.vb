Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Drawing.Drawing2D
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.Win32
Imports Chilkat

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkToggleEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents mnuResultsManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkRandomize As System.Windows.Forms.CheckBox
    Friend WithEvents lblRandomMax2 As System.Windows.Forms.Label
    Friend WithEvents numMaxQuestions As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRandomMax1 As System.Windows.Forms.Label
    Friend WithEvents chkCompleteAttempts As System.Windows.Forms.CheckBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents numCompleteAttempts As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImportExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents save2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents open3 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuBuildEXE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents save3 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuSaveNow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToggleImages As System.Windows.Forms.ToolStripMenuItem

    Dim bIsNew As Boolean 'declares new variable as true|false - if the quiz is new or not
    Dim sLastOpenedFile As String 'declares new variable for convert of file location (string) to sLastOpenedFile (variable)

    Public bIsChanged As Boolean 'declares new variable as true|false - if the file was changed or not
    Public sChilkatUnlock As String

#Region "Generic Functions"
    Public Function ToggleSaveStatus(ByVal bIsFileChanged As Boolean) As Boolean
        'This Function toggles Caption, Save status, enables/disables New
        'and SaveAs, and returns true if successful, false if unsuccessful

        Try
            'enable/disable clear button
            If txtQuestion.Text = "" And answer1.Text = "" And answer2.Text = "" And answer3.Text = "" And answer4.Text = "" And answer5.Text = "" And answer6.Text = "" And txtDescription.Text = "" And txtImage.Text = "" And txtImage2.Text = "" And txtImage3.Text = "" And correct1.Checked = False And correct2.Checked = False And correct3.Checked = False And correct4.Checked = False And correct5.Checked = False And correct6.Checked = False Then
                ' Clear stays disabled only while every text box is empty and no correct answer is
                ' chosen.
                btnClear.Enabled = False
                mnuClear.Enabled = False
            Else
                btnClear.Enabled = True
                mnuClear.Enabled = True
            End If
        Catch ex As Exception

        End Try

        Try
            'change caption
            If sLastOpenedFile <> "" Then
                ' Example: an unsaved, changed, unregistered quiz shows "FenreRel Builder -
                ' [Untitled*] - *Unregistered*".
                Me.Text = "FenreRel Builder - [" & Path.GetFileName(sLastOpenedFile) & IIf(bIsFileChanged = True, "*]", "]") & IIf(bRegistered = True, "", " - *Unregistered*")
            Else
                Me.Text = "FenreRel Builder - [Untitled" & IIf(bIsFileChanged = True, "*]", "]") & IIf(bRegistered = True, "", " - *Unregistered*")
            End If

            'Disable New if bIsNew is true
            If bIsChanged = True Then
                bIsNew = False
            End If

            If bIsNew = True Then
                mnuNew.Enabled = False
            Else
                mnuNew.Enabled = True
            End If

            'Disable Save if bIsFileChanged is false
            If bIsFileChanged = True Then
                ' Save Now is enabled only while the argument says there are unsaved changes.
                mnuSaveNow.Enabled = True
            Else
                mnuSaveNow.Enabled = False
            End If

            'Return True
            Return True
        Catch ex As Exception
            ' The caption falls back to the bare title, but New and Save Now are still updated
            ' below, so the menus stay in step even when building the caption fails.
            Me.Text = "FenreRel Builder" & IIf(bRegistered = True, "", " - *Unregistered*")
            'Disable New if bIsNew is true
            If bIsChanged = True Then
                bIsNew = False
            End If

            If bIsNew = True Then
                mnuNew.Enabled = False
            Else
                mnuNew.Enabled = True
            End If

            'Disable Save if bIsFileChanged is false
            If bIsFileChanged = True Then
                mnuSaveNow.Enabled = True
            Else
                mnuSaveNow.Enabled = False
            End If

            ' False means the menus were updated but the caption could not be built as usual.
            Return False
        End Try
    End Function

    Public Function CheckICSharpCode(Optional ByVal bHideWarning As Boolean = False) As Boolean
        'checks that ICSharpCode.SharpZipLib.dll can be loaded
        '(runs _CheckICSharpCode and then handles ByVal bHideWarning = true|false)
        Try
            ' A failed check and a load error show the same message, and only when bHideWarning is
            ' False.
            If _CheckICSharpCode() = True Then
                Return True
            Else
                If bHideWarning = False Then
                    MsgBox("Unable to load ""ICSharpCode.SharpZipLib.dll""!" & vbCrLf & vbCrLf & "This is required to Open/Save FenreRel Quiz Packages" & vbCrLf & "and to create Self-Contained Executable Quiz files." & vbCrLf & vbCrLf & "Please reinstall FenreRel to resolve this issue.", MsgBoxStyle.Critical)
                End If
                Return False
            End If
        Catch ex As Exception
            If bHideWarning = False Then
                MsgBox("Unable to load ""ICSharpCode.SharpZipLib.dll""!" & vbCrLf & vbCrLf & "This is required to Open/Save FenreRel Quiz Packages" & vbCrLf & "and to create Self-Contained Executable Quiz files." & vbCrLf & vbCrLf & "Please reinstall FenreRel to resolve this issue.", MsgBoxStyle.Critical)
            End If
            Return False
        End Try
    End Function

    Public Function _CheckICSharpCode() As Boolean
        'checks that ICSharpCode.SharpZipLib.dll can be loaded
        'returns true (success) or false (fail) to bHideWarning
        Try
            ' Creating a FastZip forces SharpZipLib to load. If the assembly is missing, the error
            ' may surface when this method is called rather than inside it, which is why
            ' CheckICSharpCode has its own Try as well.
            Dim FastZip As New FastZip
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function CheckChilkat() As Boolean
        'checks that Chilkat.dll can be loaded
        Try
            If _CheckChilkat() = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function _CheckChilkat() As Boolean
        'checks that Chilkat.dll can be loaded 
        'returns true or false
        Try
            Dim zipChilkat As Zip
            zipChilkat = New Zip
            ' This counts as success when the object is created, unlocked and disposed without
            ' throwing.
            zipChilkat.UnlockComponent(sChilkatUnlock)
            zipChilkat.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The input is encoded as UTF-8 first, so the same text always gives the same Base64 string.
    ''' An MD5 digest is 16 bytes, which always gives 24 Base64 characters.
    ''' </summary>
    Public Function GenerateHash(ByVal SourceText As String) As String
        Dim Ue As New UTF8Encoding()
        Dim ByteSourceText() As Byte = Ue.GetBytes(SourceText)
        Dim Md5 As New MD5CryptoServiceProvider()
        Dim ByteHash() As Byte = Md5.ComputeHash(ByteSourceText)
        Return Convert.ToBase64String(ByteHash)
    End Function

    Public Function ShortFileName(ByVal sPath As String, ByVal tb As TextBox) As String
        'Takes the path (file) given (sPath) and if it's longer
        'than the given text box (tb), shortens it.
        Try
            Dim rec As New System.Drawing.Size(tb.Width, 0)
            ' ModifyString lets the measurement rewrite the string in place with an ellipsis in
            ' the middle of the path when it is wider than the text box, so it works on a copy and
            ' the caller's string stays as it is. The part before the first null is returned, so a
            ' short path comes back unchanged.
            sPath = String.Copy(sPath)
            TextRenderer.MeasureText(sPath, tb.Font, rec, TextFormatFlags.ModifyString Or TextFormatFlags.PathEllipsis Or TextFormatFlags.SingleLine)
            Return Split(sPath, vbNullChar)(0)
        Catch ex As Exception
            Return sPath
        End Try
    End Function

    Public Function ShortFileNameMenu(ByVal sPath As String, ByVal tb As MenuStrip) As String
        'Takes the path (file) given (sPath) and if it's longer
        'than the given menu's width, shortens it.
        Dim sOrig As String = sPath
        Try
            Dim rec As New System.Drawing.Size(200, 0)
            ' The width is fixed at 200 pixels whatever the menu's own width is, and only the
            ' menu's font is used. A height of 0 together with SingleLine keeps the text on one
            ' line.
            TextRenderer.MeasureText(sPath, tb.Font, rec, TextFormatFlags.WordEllipsis Or TextFormatFlags.ModifyString Or TextFormatFlags.PathEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.WordEllipsis Or TextFormatFlags.NoPadding)

            Try
                ' The rewritten string can carry a null character followed by leftover text. Only
                ' the part before the first null is returned, so that leftover never reaches the
                ' menu.
                If InStr(sPath, vbNullChar) > 0 Then
                    Return Mid(sPath, 1, InStr(sPath, vbNullChar) - 1)
                Else
                    Return sPath
                End If
            Catch ex2 As Exception
                ' If cutting the string fails, the untouched path is returned rather than a partly
                ' rewritten one.
                Return sOrig
            End Try

        Catch ex As Exception
            Return sOrig
        End Try
    End Function

#End Region

End Class
