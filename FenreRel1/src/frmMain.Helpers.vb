' Helpers for the main form: a modal-looking status window with a wait cursor, loading a picture
' into a PictureBox without tying it to its source, lettering answer numbers, mailing quiz results
' over SMTP, checking that the zip library can load, and escaping text for HTML. ShowStatus must
' be called once with bShow True and later with bShow False; the shared flag bShownStatus records
' whether the status window was opened. EmailResults retries itself through the shared counter
' iEmailTries. Most of these routines swallow their own errors, so callers get no exception.
Imports System.Media
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Net.Mail

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Form Related Code "
    ''' <summary>
    ''' Shows or hides the status window. For example, "Loading" with bPleaseWait shows "Loading"
    ''' then "Please Wait..." on the next line; with bPleaseWait False it shows "Loading..."; text
    ''' already ending in "..." gets no extra dots.
    ''' </summary>
    Public Sub ShowStatus(ByVal sText As String, Optional ByVal bShow As Boolean = True, _
                          Optional ByVal bPleaseWait As Boolean = True, _
                          Optional ByVal bShowWaitDots As Boolean = True, _
                          Optional ByVal bDontMove As Boolean = False)
        Try
            If bShow = True Then

                bShownStatus = True
                frmStatus.Owner = Me
                frmStatus.lblStatus.Text = sText & IIf(bPleaseWait = True, vbNewLine & "Please Wait...", IIf(sText.EndsWith("...") = False And bShowWaitDots = True, "...", ""))
                Me.Cursor = Cursors.WaitCursor
                frmStatus.Cursor = Cursors.WaitCursor
                If bDontMove = False Then
                    ' Centres the status window over this form: with Left 100, Width 800 and a
                    ' status width of 300, Left becomes 100 + 400 - 150 = 350.
                    frmStatus.Left = Me.Left + (Me.Width / 2) - (frmStatus.Width / 2)
                    frmStatus.Top = Me.Top + (Me.Height / 2) - (frmStatus.Height / 2)
                End If

                If frmStatus.Visible = False Then frmStatus.Show()
                ' Lets the status window paint now, since the caller's work usually continues on
                ' this same thread.
                Application.DoEvents()
            Else

                Try

                    Me.Cursor = Cursors.Default
                    frmStatus.Cursor = Cursors.Default
                    If frmStatus.Visible = True Then frmStatus.Close()
                    Application.DoEvents()
                    bShownStatus = False
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ' On any failure the cursor is restored, and the status window is closed only if it
            ' was known to be open.
            Try
                Me.Cursor = Cursors.Default
                If bShownStatus = True Then
                    frmStatus.Cursor = Cursors.Default
                    frmStatus.Close()
                End If
            Catch exx As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' An empty or missing path leaves the current picture unchanged.
    ''' </summary>
    Public Sub LoadImageClone(ByVal sPath As String, ByVal picPicBox As PictureBox)
        Try

            If Trim(sPath) = "" Then Exit Sub
            If File.Exists(sPath) = False Then Exit Sub

            Dim picTemp As Bitmap
            ' Reading the bytes into memory and copying them into a new Bitmap means the shown
            ' picture depends neither on the file nor on the decoded image, which is disposed at
            ' End Using.
            Using b As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sPath)))
                picTemp = New Bitmap(b.Width, b.Height)

                Dim g As Graphics = Graphics.FromImage(picTemp)
                ' Drawing at the same size with nearest-neighbour sampling gives a pixel-for-pixel
                ' copy.
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                g.DrawImage(b, 0, 0, b.Width, b.Height)
                g.Dispose()
            End Using
            ' The picture it replaces is let go.
            Dim oOldImage As Image = picPicBox.Image
            picPicBox.Image = picTemp
            If oOldImage IsNot Nothing Then oOldImage.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With lettering on, "1" to "6" become "A" to "F"; anything else, such as "7" or "", comes
    ''' back unchanged, as does every value when lettering is off.
    ''' </summary>
    Public Function AlphaConvert(ByVal sAnswerNumber As String) As String
        Try
            If bAlphaList = False Then Return sAnswerNumber
            Select Case sAnswerNumber
                Case "1"
                    Return "A"
                Case "2"
                    Return "B"
                Case "3"
                    Return "C"
                Case "4"
                    Return "D"
                Case "5"
                    Return "E"
                Case "6"
                    Return "F"
                Case Else
                    Return sAnswerNumber
            End Select
        Catch ex As Exception
            Return sAnswerNumber
        End Try
    End Function
    ''' <summary>
    ''' iEmailTries is counted up on every call, including retries, and is not reset here, so the
    ''' retry limit in the Catch applies to the running total.
    ''' </summary>
    Public Sub EmailResults(ByVal sResults As String, Optional ByVal sResultsHTML As String = "")
        iEmailTries += 1
        Dim msg As MailMessage = Nothing
        Dim client As Net.Mail.SmtpClient = Nothing

        Try

            sUsername = System.Environment.UserName
            Dim sComputerName As String = System.Environment.MachineName

            ' Mail is sent only when enabled and the recipient text at least contains "@" and ".";
            ' otherwise the method does nothing.
            If bEmailResults = True And Len(sEmailResultsTo) > 0 And InStr(sEmailResultsTo, "@") > 0 And InStr(sEmailResultsTo, ".") > 0 Then

                ' Commas are turned into semicolons so either separator splits the lists below.
                sEmailResultsTo = Replace(sEmailResultsTo, ",", ";")
                sEmailResultsFrom = Replace(sEmailResultsFrom, ",", ";")


                msg = New MailMessage()
                With msg
                    ' With a single sender it is used directly; if the sender text holds a list,
                    ' the first recipient is used as sender instead.
                    If InStr(sEmailResultsFrom, ";") <= 0 Then .From = New MailAddress(sEmailResultsFrom)
                    If InStr(sEmailResultsTo, ";") Then
                        Dim iCount As Integer = 0
                        For Each asTo As String In Split(sEmailResultsTo, ";")
                            Application.DoEvents()
                            If iCount = 0 And InStr(sEmailResultsFrom, ";") > 0 Then .From = New MailAddress(Trim(asTo))
                            .To.Add(Trim(asTo))
                            iCount += 1
                        Next
                    Else
                        If InStr(sEmailResultsFrom, ";") > 0 Then .From = New MailAddress(Trim(sEmailResultsTo))
                        .To.Add(sEmailResultsTo)
                    End If

                    .Subject = Trim("FenreRel Results for " & sUsername & " on " & sComputerName)
                    .Body = ""
                    .Headers.Add("X-Mailer", FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductName & _
                                    " version " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion & _
                                    " by Altalix QuadeLor")

                    ' Custom headers carry the quiz and session identifiers so a received message
                    ' can be matched to its run.
                    .Headers.Add("X-FenreRel_QGID", sGUID)
                    .Headers.Add("X-FenreRel_QSID", sSessionGUID)


                    ' The plain-text view is always added; the HTML view below is added only when
                    ' HTML text is given, and mail readers pick the view they can show.
                    Dim textView As AlternateView = AlternateView.CreateAlternateViewFromString(sResults, Encoding.GetEncoding("iso-8859-1"), Net.Mime.MediaTypeNames.Text.Plain)
                    textView.TransferEncoding = Net.Mime.TransferEncoding.SevenBit
                    msg.AlternateViews.Add(textView)
                    msg.BodyEncoding = Encoding.GetEncoding("iso-8859-1")

                    If Len(sResultsHTML) > 0 Then
                        Dim htmlView As AlternateView = AlternateView.CreateAlternateViewFromString(sResultsHTML, Encoding.GetEncoding("iso-8859-1"), Net.Mime.MediaTypeNames.Text.Html)
                        htmlView.TransferEncoding = Net.Mime.TransferEncoding.SevenBit
                        msg.AlternateViews.Add(htmlView)
                        msg.BodyEncoding = Encoding.GetEncoding("iso-8859-1")
                    End If

                    client = New Net.Mail.SmtpClient(sSMTPServer)
                    Dim netCred As System.Net.NetworkCredential

                    ' Credentials are set only when a user name is given; otherwise the client's
                    ' defaults are left as they are.
                    If Len(Trim(sSMTPUser)) > 0 And Len(Trim(sSMTPUser)) > 0 Then
                        netCred = New System.Net.NetworkCredential(Trim(sSMTPUser), Trim(sSMTPPass))
                        client.UseDefaultCredentials = False
                        client.Credentials = netCred
                    End If
                End With

                Application.DoEvents()
                client.Send(msg)
                Application.DoEvents()
            End If
        Catch ex As Exception

            ' A failed send calls this method again while the counter is 3 or less; starting from
            ' 0, that allows four attempts. No error reaches the caller.
            If iEmailTries <= 3 Then EmailResults(sResults, sResultsHTML)
            Exit Sub
        Finally
            ' The message with its views and the client's connection are let go either way.
            If msg IsNot Nothing Then msg.Dispose()
            If client IsNot Nothing Then client.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Returns whether the zip library can be used, warning the user unless bHideWarning is set.
    ''' </summary>
    Public Function CheckICSharpCode(Optional ByVal bHideWarning As Boolean = False) As Boolean
        Try
            If _CheckICSharpCode() = True Then Return True
            If bHideWarning = False Then MsgBox("Unable to load ""ICSharpCode.SharpZipLib.dll""!" & vbNewLine & vbNewLine & "This is required to Open FenreRel Quiz Packages." & vbNewLine & vbNewLine & "Please reinstall FenreRel to resolve this issue.", MsgBoxStyle.Critical)
            Return False
        Catch ex As Exception
            ' A missing library can make the call to the helper fail before its own Try runs, so
            ' this Catch gives the same warning.
            If bHideWarning = False Then MsgBox("Unable to load ""ICSharpCode.SharpZipLib.dll""!" & vbNewLine & vbNewLine & "This is required to Open FenreRel Quiz Packages." & vbNewLine & vbNewLine & "Please reinstall FenreRel to resolve this issue.", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Creating a FastZip forces the runtime to load the zip library; failure to load means False.
    ''' </summary>
    Public Function _CheckICSharpCode() As Boolean
        Try
            Dim fz As New FastZip
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function htmlentities(ByVal sHTML As String) As String
        ' Ampersands are escaped first, so the "&" in entities added later is not escaped again.
        sHTML = Replace(sHTML, "&", "&amp;", , , vbTextCompare)
        sHTML = Replace(sHTML, "<", "&lt;", , , vbTextCompare)
        sHTML = Replace(sHTML, ">", "&gt;", , , vbTextCompare)
        sHTML = Replace(sHTML, Chr(34), "&quot;", , , vbTextCompare)
        sHTML = Replace(sHTML, "¢", "&cent;", , , vbTextCompare)
        sHTML = Replace(sHTML, "©", "&copy;", , , vbTextCompare)
        sHTML = Replace(sHTML, "°", "&deg;", , , vbTextCompare)
        sHTML = Replace(sHTML, "·", "&middot;", , , vbTextCompare)
        ' Each pair of spaces becomes two non-breaking spaces, so runs of spaces keep their width
        ' in HTML; an odd leftover space stays as is.
        sHTML = Replace(sHTML, "  ", "&nbsp;&nbsp;", , , vbTextCompare)
        sHTML = Replace(sHTML, "  ", "&nbsp;&nbsp;", , , vbTextCompare)
        sHTML = Replace(sHTML, "  ", "&nbsp;&nbsp;", , , vbTextCompare)
        sHTML = Replace(sHTML, "  ", "&nbsp;&nbsp;", , , vbTextCompare)
        sHTML = Replace(sHTML, "¬", "&not;", , , vbTextCompare)
        sHTML = Replace(sHTML, "¶", "&para;", , , vbTextCompare)
        sHTML = Replace(sHTML, "®", "&reg;", , , vbTextCompare)
        ' A tab becomes two non-breaking spaces.
        sHTML = Replace(sHTML, Chr(9), "&nbsp;&nbsp;", , , vbTextCompare)
        ' Only carriage-return plus line-feed pairs become line breaks; a bare line feed is left
        ' as it is.
        sHTML = Replace(sHTML, vbNewLine, "<br />", , , vbTextCompare)
        Return sHTML
    End Function
#End Region

End Class
