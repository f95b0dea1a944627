''' <summary>
''' Shows a question's first picture as a 112-pixel thumbnail docked beside frmMain, and clicking it
''' toggles a full-size view centred on screen. The string picImageCursor records the mode:
''' "Cursors.SizeAll" means docked thumbnail and "Cursors.Cross" means zoomed. The Move handler only
''' re-docks the form while it is not zoomed. Zooming in first collapses frmImage2 or frmImage3 if
''' either is zoomed, so only one enlarged picture shows at a time. The buttons pass clicks to
''' frmMain's add and clear handlers.
''' </summary>
Public Class frmImage

    ''' <summary>
    ''' Mode flag that is compared as a string throughout; frmImage2 and frmImage3 read it to decide
    ''' whether to collapse this form before they zoom.
    ''' </summary>
    Public picImageCursor As String = "Cursors.SizeAll"
    Dim resSizeAll As New System.IO.MemoryStream(My.Resources.sizeall)
    Dim resCross As New System.IO.MemoryStream(My.Resources.cross)

    Dim curSizeAll As New System.Windows.Forms.Cursor(resSizeAll)
    Dim curCross As New System.Windows.Forms.Cursor(resCross)

    Private Sub frmImage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        picImage.Cursor = curSizeAll
        ToolTip1.SetToolTip(picImage, "Click to zoom in")
        ToolTip1.SetToolTip(Button1, "Click to select an image file")
        ToolTip1.SetToolTip(Button2, "Click to clear current image")
        ' Caps the form at the primary screen's working area, so a large zoomed picture scrolls
        ' through AutoScroll instead of growing off screen.
        MaximumSize = Screen.PrimaryScreen.WorkingArea.Size
        ' Docks the form beside frmMain as soon as it first shows.
        frmImage_Move(sender, e)
    End Sub

    Sub frmImage_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' A zoomed form stays centred and is not pulled back; the Try swallows any failure
            ' while reading frmMain's bounds.
            If picImageCursor <> "Cursors.Cross" Then
                ' Docks the form 10 pixels to the right of frmMain, with the top edges aligned.
                Left = frmMain.Left + frmMain.Width + 10
                Top = frmMain.Top
            End If
        Catch ex As Exception
        End Try
    End Sub

    Sub picImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImage.Click
        If picImageCursor = "Cursors.SizeAll" Then
            ' No picture file is named in frmMain, so there is nothing to zoom.
            If frmMain.txtImage.Text = "" Then Exit Sub

            AutoScroll = True

            Try
                ' reset the other image
                If picImageCursor = "Cursors.Cross" Then picImage_Click(sender, e)
                If frmImage2.picImageCursor = "Cursors.Cross" Then frmImage2.picImage_Click(sender, e)
                If frmImage3.picImageCursor = "Cursors.Cross" Then frmImage3.picImage_Click(sender, e)
            Catch ex As Exception
            End Try

            picImageCursor = "Cursors.Cross"
            ToolTip1.SetToolTip(picImage, "Click to zoom out")
            picImage.Cursor = curCross
            ' AutoSize sets the box to the picture's natural pixel size.
            picImage.SizeMode = PictureBoxSizeMode.AutoSize
            ' A picture smaller than 112 in either dimension keeps the 112x112 Zoom thumbnail, so
            ' the form does not shrink.
            If picImage.Width < 112 Or picImage.Height < 112 Then
                picImage.SizeMode = PictureBoxSizeMode.Zoom
                picImage.Width = 112
                picImage.Height = 112
                picImage.Left = 12
                picImage.Top = 12
            End If
            Button1.Top = picImage.Top + picImage.Height + 3
            Button2.Top = picImage.Top + picImage.Height + 3
            ' Grows the form by however much the box exceeds 112. From the collapsed width of 140,
            ' a picture 400 pixels wide gives 140 + 288 = 428.
            Width = Width + (picImage.Width - 112)
            Height = Height + (picImage.Height - 112)
            ' Centres the form on the working area. For example, a working width of 1920 and a
            ' form width of 428 give Left = 960 - 214 = 746.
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
            ' The buttons sit 3 pixels below the thumbnail, at 12 + 112 + 3 = 127.
            Button1.Top = picImage.Top + picImage.Height + 3
            Button2.Top = picImage.Top + picImage.Height + 3
            Width = 140
            Height = 184

            ' Now that the mode is SizeAll again, the Move handler re-docks the form, and then
            ' frmMain's location handler runs.
            frmImage_Move(sender, e)
            frmMain.frmMain_LocationChanged(sender, e)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        frmMain.AddImage_Click(sender, e)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        frmMain.ClearImage_Click(sender, e)
    End Sub
End Class
