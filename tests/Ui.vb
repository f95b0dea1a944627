Imports System.Threading
Imports System.Runtime.ExceptionServices

''' <summary>
''' Runs each test body on one thread that owns every form, as the programs run on theirs, and
''' answers the modal boxes the body opens, as a user would. Each takes the next answer the test
''' queued: a MsgBoxResult for a message box, a String typed into an input or file box and accepted
''' (Nothing cancels), or an Action that works the dialog itself. With no answer queued a message
''' box gets its default button and any other dialog is cancelled. Message texts go to Shown.
''' </summary>
Public Module Ui
    Public ReadOnly Answers As New Queue(Of Object)
    Public ReadOnly Shown As New List(Of String)
    Private oHost As Control
    Private ReadOnly oTicks As New Dictionary(Of Form, Integer)
    Private ReadOnly oPending As New Dictionary(Of Form, Object)

    Public Sub Run(ByVal body As Action)
        If oHost Is Nothing Then
            Dim oReady As New ManualResetEvent(False)
            Dim oThread As New Thread(Sub()
                                          oHost = New Control()
                                          oHost.CreateControl()
                                          Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 100}
                                          AddHandler oTimer.Tick, AddressOf AnswerDialogs
                                          oTimer.Start()
                                          oReady.Set()
                                          Application.Run()
                                      End Sub)
            oThread.SetApartmentState(ApartmentState.STA)
            oThread.IsBackground = True
            oThread.Start()
            oReady.WaitOne()
        End If
        Dim oError As Exception = Nothing
        oHost.Invoke(New MethodInvoker(Sub()
                                           Answers.Clear()
                                           Shown.Clear()
                                           Try
                                               body()
                                           Catch ex As Exception
                                               oError = ex
                                           End Try
                                           ' The windows go without closing, which would ask about
                                           ' unsaved work and end the process.
                                           For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                               oForm.Dispose()
                                           Next
                                       End Sub))
        If oError IsNot Nothing Then ExceptionDispatchInfo.Capture(oError).Throw()
    End Sub

    ''' <summary>Lets the forms handle what is waiting, for about iMilliseconds.</summary>
    Public Sub Pump(Optional ByVal iMilliseconds As Integer = 300)
        Dim dEnd As Date = Now.AddMilliseconds(iMilliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(20)
        Loop While Now < dEnd
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not oForm.Modal OrElse Not oForm.Visible OrElse oForm.IsDisposed Then Continue For
            Dim oText As Reflection.FieldInfo = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' A dialog is answered once it is up (a message box after three ticks, others once shown
            ' or after two seconds), and again each second while it stays up.
            If Not oTicks.ContainsKey(oForm) Then
                oTicks(oForm) = 0
                If oText Is Nothing Then AddHandler oForm.Shown, Sub() oTicks(oForm) = 20
                AddHandler oForm.VisibleChanged, Sub()
                                                     oTicks.Remove(oForm)
                                                     oPending.Remove(oForm)
                                                 End Sub
            End If
            oTicks(oForm) += 1
            Dim iWait As Integer = If(oText Is Nothing, 20, 3)
            If oTicks(oForm) < iWait OrElse (oTicks(oForm) - iWait) Mod 10 <> 0 Then Continue For
            If Not oPending.ContainsKey(oForm) Then
                oPending(oForm) = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
                If oText IsNot Nothing Then Shown.Add(CStr(oText.GetValue(oForm)))
            End If
            Dim oAnswer As Object = oPending(oForm)
            If oText IsNot Nothing Then
                If TypeOf oAnswer Is MsgBoxResult Then
                    oForm.DialogResult = CType(oAnswer, DialogResult)
                Else
                    Dim aButtons() As Button = CType(oForm.GetType().GetField("buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm), Button()).Where(Function(b) b IsNot Nothing).ToArray()
                    Dim iDefault As Integer = CInt(oForm.GetType().GetField("msgbox_default", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm)) \ 256
                    aButtons(Math.Min(iDefault, aButtons.Length - 1)).PerformClick()
                End If
            ElseIf TypeOf oAnswer Is Action(Of Form) Then
                ' Posted once, so that the boxes the action opens are answered too.
                oPending(oForm) = "posted"
                oHost.BeginInvoke(oAnswer, oForm)
            ElseIf TypeOf oAnswer Is String Then
                If CStr(oAnswer) = "posted" Then Continue For
                Dim oBox As Control = Find(oForm, Function(c) TypeOf c Is TextBox OrElse (c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown))
                oBox.Text = CStr(oAnswer)
                CType(Find(oForm, Function(c) TypeOf c Is Button AndAlso (CType(c, Button).DialogResult = DialogResult.OK OrElse c.Text.Replace("&", "") = "Open" OrElse c.Text.Replace("&", "") = "Save")), Button).PerformClick()
            Else
                oForm.DialogResult = DialogResult.Cancel
            End If
        Next
        For Each oForm As Form In oTicks.Keys.Where(Function(f) f.IsDisposed OrElse Not f.Visible).ToList()
            oTicks.Remove(oForm)
            oPending.Remove(oForm)
        Next
    End Sub

    Public Function Find(ByVal oParent As Control, ByVal fMatch As Func(Of Control, Boolean)) As Control
        For Each oChild As Control In oParent.Controls
            If fMatch(oChild) Then Return oChild
            Dim oFound As Control = Find(oChild, fMatch)
            If oFound IsNot Nothing Then Return oFound
        Next
        Return Nothing
    End Function
End Module
