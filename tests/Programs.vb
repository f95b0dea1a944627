Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The two programs as the tests start them, and the files they work on.
''' </summary>
Public Module Programs

    ''' <summary>The builder's own main window (the one its image windows work with), shown once.</summary>
    Public Function Builder() As WelsaTia.frmMain
        Dim frm As WelsaTia.frmMain = WelsaTia.My.MyProject.Forms.frmMain
        If Not frm.Visible Then
            frm.Show()
            Ui.Pump()
        End If
        Return frm
    End Function

    ''' <summary>A builder main window of its own, as a new session of the builder starts it.</summary>
    Public Function NewBuilder() As WelsaTia.frmMain
        Dim frm As New WelsaTia.frmMain()
        frm.Show()
        Ui.Pump()
        Return frm
    End Function

    ''' <summary>
    ''' A player main window loading sFile as its file dialog is answered with it: a new one, or
    ''' with bOwn the player's own (the one its image windows work with).
    ''' </summary>
    Public Function NewPlayer(ByVal sFile As String, Optional ByVal bOwn As Boolean = False) As FenreRel1.frmMain
        Dim frm As FenreRel1.frmMain = If(bOwn, FenreRel1.My.MyProject.Forms.frmMain, New FenreRel1.frmMain())
        Ui.Answers.Enqueue(sFile)
        frm.Show()
        Ui.Pump()
        Return frm
    End Function

    ''' <summary>A new empty folder for the files of one test.</summary>
    Public Function TempFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "fenrerel-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    Public Function MakeImage(ByVal sFile As String, ByVal iWidth As Integer, ByVal iHeight As Integer) As String
        Using oBitmap As New Bitmap(iWidth, iHeight)
            oBitmap.Save(sFile, Imaging.ImageFormat.Png)
        End Using
        Return sFile
    End Function

    ''' <summary>Types one question into the builder: its text, its answers and the correct one.</summary>
    Public Sub TypeQuestion(ByVal frm As WelsaTia.frmMain, ByVal sQuestion As String, ByVal iCorrect As Integer, ByVal ParamArray aAnswers() As String)
        Dim aBoxes() As TextBox = {frm.answer1, frm.answer2, frm.answer3, frm.answer4, frm.answer5, frm.answer6}
        Dim aCorrect() As RadioButton = {frm.correct1, frm.correct2, frm.correct3, frm.correct4, frm.correct5, frm.correct6}
        frm.txtQuestion.Text = sQuestion
        For i As Integer = 0 To 5
            aBoxes(i).Text = If(i < aAnswers.Length, aAnswers(i), "")
        Next
        If iCorrect > 0 Then aCorrect(iCorrect - 1).Checked = True
    End Sub

    ''' <summary>A package of the questions typed into the builder, written by its GenerateTest.</summary>
    Public Function WritePackage(ByVal frm As WelsaTia.frmMain, ByVal sFile As String) As String
        Assert.True(frm.GenerateTest(sFile))
        Return sFile
    End Function

    ''' <summary>The three-question quiz of most tests, typed and stored with Next.</summary>
    Public Sub TypeQuiz(ByVal frm As WelsaTia.frmMain)
        frm.txtTitle.Text = "Capitals"
        TypeQuestion(frm, "Capital of France?", 2, "Lyon", "Paris", "Nice")
        frm.btnNext.PerformClick()
        TypeQuestion(frm, "Capital of Italy?", 1, "Rome", "Milan")
        frm.btnNext.PerformClick()
        TypeQuestion(frm, "Capital of Spain?", 3, "Seville", "Porto", "Madrid")
        frm.btnNext.PerformClick()
    End Sub

    ''' <summary>Calls a control's Click as a mouse click on it does.</summary>
    Public Sub Click(ByVal oControl As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' A small SMTP server on this machine (the programs send to port 25) that takes one message and
    ''' keeps its text.
    ''' </summary>
    Public Class SmtpSink
        Private ReadOnly oListener As TcpListener
        Public Message As String = ""
        Private ReadOnly oThread As Threading.Thread

        Public Sub New(ByVal iPort As Integer)
            oListener = New TcpListener(IPAddress.Loopback, iPort)
            oListener.Start()
            oThread = New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            oThread.Start()
        End Sub

        Public Function WaitForMessage() As String
            oThread.Join(10000)
            Return Message
        End Function

        Private Sub Serve()
            Using oClient As TcpClient = oListener.AcceptTcpClient(), oStream As NetworkStream = oClient.GetStream()
                Dim oReader As New StreamReader(oStream), oWriter As New StreamWriter(oStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                oWriter.WriteLine("220 localhost")
                Do
                    Dim sLine As String = oReader.ReadLine()
                    If sLine Is Nothing Then Exit Do
                    If sLine.ToUpper().StartsWith("DATA") Then
                        oWriter.WriteLine("354 go on")
                        Dim sData As String = oReader.ReadLine()
                        Do Until sData = "."
                            Message &= sData & vbCrLf
                            sData = oReader.ReadLine()
                        Loop
                        oWriter.WriteLine("250 ok")
                    ElseIf sLine.ToUpper().StartsWith("QUIT") Then
                        oWriter.WriteLine("221 bye")
                        Exit Do
                    ElseIf sLine.ToUpper().StartsWith("EHLO") Then
                        oWriter.WriteLine("250 localhost")
                    Else
                        oWriter.WriteLine("250 ok")
                    End If
                Loop
            End Using
            oListener.Stop()
        End Sub
    End Class
End Module
