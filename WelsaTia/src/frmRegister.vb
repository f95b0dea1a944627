''' <summary>
''' Takes the registration name and serial. OK asks IsRegistered and, when the serial is accepted,
''' stores both where frmMain_Load reads them; a refusal leaves the dialog open.
''' </summary>
Public Class frmRegister

    ''' <summary>
    ''' Fills the fields from the name and serial held in modRegister, so reopening the dialog shows
    ''' the last accepted pair, or empty fields while unregistered.
    ''' </summary>
    Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtName.Text = sRegisteredName
        txtSerial.Text = sRegisteredSerial
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' MaskCompleted stays False until every required position of the serial mask is filled, so
        ' a half-typed serial is refused here before IsRegistered is asked.
        If SuperTrim(txtName.Text) = "" Or txtSerial.MaskCompleted = False Then
            MsgBox("Please enter both your name and your serial number!", MsgBoxStyle.Exclamation, "FenreRel - Required field missing")
            Exit Sub
        End If
        ' True makes IsRegistered show its own refusal message; leaving here keeps the dialog open
        ' with no DialogResult set.
        If IsRegistered(txtName.Text, txtSerial.Text, True) = False Then Exit Sub

        SaveSetting("Jane Sample\FenreRel", "Settings", "Name", SuperTrim(txtName.Text))
        SaveSetting("Jane Sample\FenreRel", "Settings", "Serial", SuperTrim(txtSerial.Text))
        ' The in-memory state changes only after both settings are written, and it holds the same
        ' trimmed text.
        bRegistered = True
        sRegisteredName = SuperTrim(txtName.Text)
        sRegisteredSerial = SuperTrim(txtSerial.Text)
        frmMain.mnuRegister.Text = "&Registered to " & sRegisteredName
        ' Runs after bRegistered is set, so the main window is refreshed while the registered
        ' state is already in force.
        frmMain.ToggleSaveStatus(frmMain.bIsChanged)
        MsgBox("Thank you for registering FenreRel!", MsgBoxStyle.Information, "FenreRel - Registered")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
