' Shows one image as a 112-pixel thumbnail docked beside the main form and below frmImage2, and
' clicking the picture toggles it to a larger view centred on the screen. The picImageCursor
' string holds which of the two states is active, and the other image forms read it. Entering the
' larger view first collapses any other image form that is currently enlarged. The buttons pass
' straight through to the main form's add and clear handlers for this image.
Option Strict Off
Option Explicit On

Imports System.IO
Public Class frmImage3
    ''' <summary>
    ''' The zoom state: "Cursors.SizeAll" means thumbnail and "Cursors.Cross" means enlarged. It is
    ''' public so the sibling forms can test it.
    ''' </summary>
    Public picImageCursor As String = "Cursors.SizeAll"
    Private resSizeAll As New MemoryStream(My.Resources.sizeall)
    Private resCross As New MemoryStream(My.Resources.cross)
    Private curSizeAll As New Cursor(resSizeAll)
    Private curCross As New Cursor(resCross)


    Private Sub frmImage3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolTip1.SetToolTip(picImage, "Click to zoom in")
        ToolTip1.SetToolTip(Button1, "Click to select an image file")
        ToolTip1.SetToolTip(Button2, "Click to clear current image")
        picImage.Cursor = curSizeAll

        ' Keeps the enlarged form within the primary screen's working area; a larger image is then
        ' reached with AutoScroll.
        Me.MaximumSize = Screen.PrimaryScreen.WorkingArea.Size
        frmImage3_Move(sender, e)
    End Sub


    Public Sub frmImage3_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' Docks the form only while it is a thumbnail, so the enlarged view stays centred.
            ' Example: frmMain at Left 100 with Width 500 puts this form at Left 610.
            If picImageCursor <> "Cursors.Cross" Then
                Me.Left = My.Forms.frmMain.Left + My.Forms.frmMain.Width + 10
                Me.Top = My.Forms.frmImage2.Top + My.Forms.frmImage2.Height + 10
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub picImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.Click
        If picImageCursor = "Cursors.SizeAll" Then
            ' With no image path in frmMain there is nothing to enlarge.
            If My.Forms.frmMain.txtImage3.Text = "" Then
                Exit Sub
            End If
            Me.AutoScroll = True
            'Also trigger the others
            Try

                If picImageCursor = "Cursors.Cross" Then
                    picImage_Click(sender, e)
                End If
                ' Collapses any other enlarged image form, so only one is zoomed at a time.
                If My.Forms.frmImage2.picImageCursor = "Cursors.Cross" Then
                    My.Forms.frmImage2.picImage_Click(sender, e)
                End If
                If My.Forms.frmImage.picImageCursor = "Cursors.Cross" Then
                    My.Forms.frmImage.picImage_Click(sender, e)
                End If
            Catch ex As Exception

            End Try
            picImageCursor = "Cursors.Cross"
            ToolTip1.SetToolTip(picImage, "Click to zoom out")
            picImage.Cursor = curCross
            ' AutoSize sizes the box to the image; if either side is under 112, it falls back to
            ' the zoomed 112 square.
            picImage.SizeMode = PictureBoxSizeMode.AutoSize
            If picImage.Width < 112 Or picImage.Height < 112 Then
                picImage.SizeMode = PictureBoxSizeMode.Zoom
                picImage.Width = 112
                picImage.Height = 112
                picImage.Left = 12
                picImage.Top = 12
            End If

            Button1.Top = picImage.Top + picImage.Height + 3
            Button2.Top = picImage.Top + picImage.Height + 3
            ' Grows the form by the picture's excess over 112. A 400x300 image adds 288 to the
            ' width and 188 to the height.
            Me.Width += picImage.Width - 112
            Me.Height += picImage.Height - 112
            Me.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (Me.Width / 2)
            Me.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (Me.Height / 2)
        Else
            'Resize Form
            Me.AutoScroll = False
            picImageCursor = "Cursors.SizeAll"
            ToolTip1.SetToolTip(picImage, "Click to zoom in")
            picImage.Cursor = curSizeAll
            picImage.SizeMode = PictureBoxSizeMode.Zoom
            picImage.Width = 112
            picImage.Height = 112
            picImage.Left = 12
            picImage.Top = 12
            Button1.Top = picImage.Top + picImage.Height + 3
            Button2.Top = picImage.Top + picImage.Height + 3
            ' Thumbnail size, fitting the 112 box plus the buttons.
            Me.Width = 140
            Me.Height = 184

            ' Re-docks this form, then lets frmMain reposition its satellites.
            Me.frmImage3_Move(sender, e)
            My.Forms.frmMain.frmMain_LocationChanged(sender, e)

        End If ' End resize form
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The prompt is shown, but the add call below runs regardless.
        If Not bRegistered Then
            My.Forms.frmMain.PleaseRegister(vbTab & "- Adding more than 1 image per question", True, "images")
        End If
        My.Forms.frmMain.AddImage3_Click(sender, e)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        My.Forms.frmMain.ClearImage3_Click(sender, e)
    End Sub
End Class
