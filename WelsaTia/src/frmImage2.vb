''' <summary>
''' Second-picture counterpart of frmImage, docked beside frmMain directly under frmImage. Clicking
''' the picture toggles it between a 112-pixel thumbnail and a full-size view centred on screen.
''' picImageCursor holds the mode as a string, and the Move handler skips re-docking while it is
''' "Cursors.Cross". Before zooming, any zoomed frmImage or frmImage3 is collapsed by calling its
''' click handler. The two buttons pass clicks to frmMain's second-image add and clear handlers.
''' </summary>
Public Class frmImage2

    ''' <summary>
    ''' frmImage and frmImage3 read this flag when they zoom, so they can collapse this form first.
    ''' </summary>
    Public picImageCursor As String = "Cursors.SizeAll"
    Dim resSizeAll As New System.IO.MemoryStream(My.Resources.sizeall)
    Dim resCross As New System.IO.MemoryStream(My.Resources.cross)

    Dim curSizeAll As New System.Windows.Forms.Cursor(resSizeAll)
    Dim curCross As New System.Windows.Forms.Cursor(resCross)

    Private Sub frmImage2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ToolTip1.SetToolTip(picImage, "Click to zoom in")
        ToolTip1.SetToolTip(Button1, "Click to select an image file")
        ToolTip1.SetToolTip(Button2, "Click to clear current image")
        picImage.Cursor = curSizeAll
        ' Limits the form to the working area, so a zoomed picture scrolls instead of spilling off
        ' screen.
        MaximumSize = Screen.PrimaryScreen.WorkingArea.Size
        ' Docks the form as soon as it loads.
        frmImage2_Move(sender, e)
    End Sub

    Sub frmImage2_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' While zoomed, the form stays centred; the Try silently ignores errors from reading
            ' the other forms' bounds.
            If picImageCursor <> "Cursors.Cross" Then
                Left = frmMain.Left + frmMain.Width + 10
                ' Stacks the form below frmImage with a 10-pixel gap, so its position depends on
                ' frmImage's current size and location.
                Top = frmImage.Top + frmImage.Height + 10
            End If
        Catch ex As Exception
        End Try
    End Sub

    Sub picImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImage.Click

        If picImageCursor = "Cursors.SizeAll" Then
            ' Zooming requires a second picture path in frmMain.
            If frmMain.txtImage2.Text = "" Then Exit Sub

            AutoScroll = True

            Try
                ' reset the other image
                If picImageCursor = "Cursors.Cross" Then picImage_Click(sender, e)
                ' Calling a zoomed form's click handler takes its Else branch, which shrinks it
                ' back to a docked thumbnail.
                If frmImage.picImageCursor = "Cursors.Cross" Then frmImage.picImage_Click(sender, e)
                If frmImage3.picImageCursor = "Cursors.Cross" Then frmImage3.picImage_Click(sender, e)
            Catch ex As Exception
            End Try

            picImageCursor = "Cursors.Cross"
            ToolTip1.SetToolTip(picImage, "Click to zoom out")
            picImage.Cursor = curCross
            ' AutoSize resizes the box to the picture's own dimensions.
            picImage.SizeMode = PictureBoxSizeMode.AutoSize
            ' If either side is under 112, the thumbnail layout is kept. For example, a 300x80
            ' picture stays 112x112, and the form size is unchanged.
            If picImage.Width < 112 Or picImage.Height < 112 Then
                picImage.SizeMode = PictureBoxSizeMode.Zoom
                picImage.Width = 112
                picImage.Height = 112
                picImage.Left = 12
                picImage.Top = 12
            End If
            Button1.Top = picImage.Top + picImage.Height + 3
            Button2.Top = picImage.Top + picImage.Height + 3
            ' Adds the box's growth beyond 112 to the form. A 600x450 picture on the collapsed
            ' 140x184 form gives 628x522; MaximumSize clips this if it is larger than the working
            ' area.
            Width = Width + (picImage.Width - 112)
            Height = Height + (picImage.Height - 112)
            ' Centres the form using the primary screen's working area rather than its full
            ' bounds.
            Left = CInt(Screen.PrimaryScreen.WorkingArea.Width / 2 - Width / 2)
            Top = CInt(Screen.PrimaryScreen.WorkingArea.Height / 2 - Height / 2)
        Else
            AutoScroll = False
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
            ' Collapsed size that fits the 112-pixel box plus the buttons below it.
            Width = 140
            Height = 184

            ' Re-docks the form under frmImage now that the mode is SizeAll again, then lets
            ' frmMain run its location handler.
            frmImage2_Move(sender, e)
            frmMain.frmMain_LocationChanged(sender, e)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Unregistered copies get the registration prompt for a second image;
        ' frmMain.AddImage2_Click is called afterwards either way.
        If bRegistered = False Then
            frmMain.PleaseRegister(vbTab & "- Adding more than 1 image per question", True, "images")
        End If
        frmMain.AddImage2_Click(sender, e)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Clearing the second image is handled by frmMain.ClearImage2_Click.
        frmMain.ClearImage2_Click(sender, e)
    End Sub
End Class
