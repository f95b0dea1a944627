' Declares the controls and per-session state of a quiz-taking form. Parallel arrays hold each
' question's text, description, six choice texts, three image entries, correct answer and the
' user's answer, all sharing one question index. Scalar fields track the current position,
' question count, time limit, pass mark, e-mail settings, package metadata and results text.
' Dispose releases the designer component container before the base form. The constructor builds
' the controls, and the field initializers have already run by then.
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally guarantees MyBase.Dispose runs even if disposing the component container
        ' throws, so the form's own window resources are still released.
        Try
            ' Components are released only on an explicit Dispose call (disposing True), not
            ' during finalization. The Nothing check covers a form whose designer created no
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTestName As Label
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents answer1 As RadioButton
    Friend WithEvents answer2 As RadioButton
    Friend WithEvents answer3 As RadioButton
    Friend WithEvents answer4 As RadioButton
    Friend WithEvents answer5 As RadioButton
    Friend WithEvents answer6 As RadioButton
    Friend WithEvents btnBegin As Button
    Friend WithEvents tmrTimeLimit As Timer
    Friend WithEvents lblTitle2 As Label
    Friend WithEvents lblTimeLimit As Label
    Friend WithEvents txtAnswer1 As TextBox
    Friend WithEvents txtAnswer2 As TextBox
    Friend WithEvents txtAnswer3 As TextBox
    Friend WithEvents txtAnswer4 As TextBox
    Friend WithEvents txtAnswer5 As TextBox
    Friend WithEvents txtAnswer6 As TextBox
    Friend WithEvents open1 As OpenFileDialog
    Friend WithEvents btnFakeBack As Button
    Friend WithEvents txtResults As RichTextBox
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents StatusStrip1 As Panel
    Friend WithEvents btnExit2 As Button
    Friend WithEvents btnSaveResults As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Save1 As SaveFileDialog
    Friend WithEvents btnPrint As Button
    Friend WithEvents PrintDocument1 As PrintDocument
    Friend WithEvents lblQuestion As TextBox
    Friend WithEvents line1 As Label
    Friend WithEvents line2 As Label
    Friend WithEvents line3 As Label
    Friend WithEvents line4 As Label
    Friend WithEvents line5 As Label
    Friend WithEvents line6 As Label
    Friend WithEvents line7 As Label
    Friend WithEvents statusBar1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnExit3 As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents btnAbout As Button
    Friend WithEvents btnAbout2 As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents lblQuestionCount As Label
    Friend WithEvents lblQuizDescription As Label
    Friend WithEvents btnCopy As System.Windows.Forms.Button

    ''' <summary>
    ''' Each array is declared with upper bound 3001, so it has 3002 slots (indices 0 to 3001). All
    ''' question arrays use the same bound, so for question n the data sit at aQuestions(n),
    ''' aAnswer1(n) to aAnswer6(n), aCorrectAnswers(n) and aAnswers(n).
    ''' </summary>
    Dim aAnswers(3001) As Integer
    Dim aCorrectAnswers(3001) As Integer
    Dim aQuestions(3001) As String
    Dim aDescriptions(3001) As String
    Dim aAnswer1(3001) As String
    Dim aAnswer2(3001) As String
    Dim aAnswer3(3001) As String
    Dim aAnswer4(3001) As String
    Dim aAnswer5(3001) As String
    Dim aAnswer6(3001) As String
    Dim aImages(3001) As String
    Dim aImages2(3001) As String
    Dim aImages3(3001) As String

    ''' <summary>
    ''' Uses the same bound as the question arrays, so any question index fits in it.
    ''' </summary>
    Dim aOrderList(3001) As Integer 'for random questions

    Dim bRandomizedQuiz As Boolean = False

    Dim iCurrentQuestion As Integer = 0
    ''' <summary>
    ''' Starts at -1, a value outside both the array index range and the six choice positions. It
    ''' therefore cannot be taken for a real answer before one is set.
    ''' </summary>
    Dim iCorrectAnswer As Integer = -1
    Dim iTotalQuestions As Integer = 0
    Dim iTimeLimit As Integer = 0
    Dim iTimeLimitMS As Integer = 0
    Dim iPassMark As Integer = 0

    Dim sTempFileName As String = ""
    Dim sQuestionFileName As String = ""

    Dim bDidActivate As Boolean = False

    Dim sTemporaryPath As String = ""

    Dim sEmailResultsTo As String = ""
    Dim sEmailResultsFrom As String = ""
    Dim bEmailResults As Boolean = False
    Dim iEmailTries As Integer = 0

    Dim sSMTPServer As String = ""
    Dim sSMTPUser As String = ""
    Dim sSMTPPass As String = ""

    Dim sUsername As String = "Unknown User"
    Dim sBeginTime As String = ""
    Dim sFinishTime As String = ""

    Dim bIsLoaded As Boolean = False

    Dim sTempFileResults As String = ""

    Dim sResults As String = ""
    Dim sResultsHTML As String = ""

    ''' <summary>
    ''' One flag per choice, matching answer1 to answer6 and txtAnswer1 to txtAnswer6 by number.
    ''' </summary>
    Dim answer1Highlighted As Boolean = False
    Dim answer2Highlighted As Boolean = False
    Dim answer3Highlighted As Boolean = False
    Dim answer4Highlighted As Boolean = False
    Dim answer5Highlighted As Boolean = False
    Dim answer6Highlighted As Boolean = False

    Dim sGUID As String = Replace(UCase(System.Guid.NewGuid().ToString()), "-", "") & "_" & Replace(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion, ".", "")

    Dim sSourceFileName As String = ""

    Dim sPackageCurrentVersion As String = "1.0.3" 'increment this when the package structure changes
    Dim sResultsCurrentVersion As String = "1.0.1" 'increment this when the package structure is changed

    Dim bAlphaList As Boolean = False
    Dim bGenerateResultsXML As Boolean = False

    Dim sOriginalFileName As String = ""
    Dim sDateCreated As String = ""
    Dim sPackageAuthor As String = ""
    Dim sQuizPackageVersion As String = ""

    Dim sAuthUser As String = ""
    Dim sAuthKey As String = ""

    Dim bShownStatus As Boolean = False

    ''' <summary>
    ''' A second, independent GUID in the same 32-character form but without a version suffix, so it
    ''' never matches sGUID's prefix.
    ''' </summary>
    Dim sSessionGUID As String = Replace(UCase(System.Guid.NewGuid().ToString()), "-", "")

    Dim bUnregistered As Boolean = False
    Dim bTrulyUnregistered As Boolean = False

    Dim sLimitations As String = ""
    Dim sAuthor As String = ""

    Dim bForceTrialBuilder As Boolean = False

    Dim bSavedSCEQPath As Boolean = False
    Dim bCleanedSCEQPath As Boolean = False
    Dim sSaveSCEQPath As String = ""

    ''' <summary>
    ''' VB runs the field initializers above after the implicit base constructor and before this
    ''' body. Both GUIDs and all arrays therefore exist before any control or event code runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
