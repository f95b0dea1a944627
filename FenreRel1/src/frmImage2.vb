''' <summary>
''' Shows an image as a 112-pixel zoomed thumbnail docked beside the main form, and toggles it on
''' click to a screen-centred view at the image's natural size. The string field picImageCursor
''' holds the mode, and both the Move and Click handlers branch on it. Before enlarging, the click
''' handler collapses whichever of frmImage and frmImage3 is enlarged. While the form shows the
''' thumbnail, the Move handler keeps it 10 pixels right of frmMain and 10 pixels below frmImage.
''' </summary>
Public Class frmImage2
    ''' <summary>
    ''' Mode flag compared as text: "Cursors.SizeAll" means thumbnail and "Cursors.Cross" means
    ''' enlarged; any other value acts as enlarged on click.
    ''' </summary>
    Public picImageCursor As String = "Cursors.SizeAll"
    Dim resSizeAll As New System.IO.MemoryStream(My.Resources.sizeall)
    Dim resCross As New System.IO.MemoryStream(My.Resources.cross)
    Dim curSizeAll As New System.Windows.Forms.Cursor(resSizeAll)
    Dim curCross As New System.Windows.Forms.Cursor(resCross)

    Private Sub frmImage2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        picImage.Cursor = curSizeAll
        ToolTip1.SetToolTip(picImage, "Click to zoom in")
        ' Caps the form at the primary screen's working area, so a large image scrolls
        ' (AutoScroll) instead of overflowing the screen.
        Me.MaximumSize = Screen.PrimaryScreen.WorkingArea.Size
        frmImage2_Move(sender, e)
    End Sub

    ''' <summary>
    ''' Also fires on the form's own Left/Top assignments. While enlarged it does nothing, so the
    ''' centred view can be dragged freely. Errors from the other forms are ignored.
    ''' </summary>
    Public Sub frmImage2_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            If Not picImageCursor = "Cursors.Cross" Then
                Me.Left = frmMain.Left + frmMain.Width + 10
                ' Stacks under frmImage; e.g. frmImage Top 100 and Height 160 give Top 270.
                Me.Top = frmImage.Top + frmImage.Height + 10
            End If
        Catch ex As Exception
        End Try
    End Sub


    Sub picImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.Click
        If picImageCursor = "Cursors.SizeAll" Then
            AutoScroll = True
            Try
                If picImageCursor = "Cursors.Cross" Then
                    picImage_Click(sender, e)
                End If
                ' Collapses an enlarged sibling before this form enlarges.
                If frmImage.picImageCursor = "Cursors.Cross" Then
                    frmImage.picImage_Click(sender, e)
                End If
                If frmImage3.picImageCursor = "Cursors.Cross" Then
                    frmImage3.picImage_Click(sender, e)
                End If
            Catch ex As Exception
            End Try
            picImageCursor = "Cursors.Cross"
            ToolTip1.SetToolTip(picImage, "Click to zoom out")
            picImage.Cursor = curCross
            picImage.SizeMode = PictureBoxSizeMode.AutoSize
            ' If the image is smaller than 112 on either side, it stays in a zoomed 112 square and
            ' the form does not grow.
            If picImage.Width < 112 Or picImage.Height < 112 Then
                picImage.SizeMode = PictureBoxSizeMode.Zoom
                picImage.Width = 112
                picImage.Height = 112
                picImage.Left = 12
                picImage.Top = 12
            End If
            ' Grows the form by the overflow past 112; e.g. a 400x300 image turns 140x160 into
            ' 428x348, before the MaximumSize clamp.
            Me.Width += (picImage.Width - 112)
            Me.Height += (picImage.Height - 112)
            ' Centres on the working area; e.g. a width of 1920 and a form of 428 give Left 746.
            Me.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2
            Me.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2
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
            Me.Width = 140
            Me.Height = 160
            ' Docks the form again, then runs frmMain's location handler.
            frmImage2_Move(sender, e)
            frmMain.frmMain_LocationChanged(sender, e)
        End If
    End Sub

End Class
