Imports WelsaTia.My.MyProject

''' <summary>
''' The builder's jobs, worked through its own window as a user works them.
''' </summary>
Public Class BuilderTests

    <Fact>
    Public Sub StartShowsTheWindowWithItsImageWindowsDockedAtItsRight()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = Builder()
                   Assert.True(Forms.frmImage.Visible And Forms.frmImage2.Visible And Forms.frmImage3.Visible)
                   Assert.Equal(frm.Left + frm.Width + 10, Forms.frmImage.Left)
                   Assert.Equal(frm.Top, Forms.frmImage.Top)
                   Assert.Equal(Forms.frmImage.Top + Forms.frmImage.Height + 10, Forms.frmImage2.Top)
                   Assert.Equal("FenreRel Builder - [Untitled] - *Unregistered*", frm.Text)
                   Assert.Equal("Type the quiz title here", frm.ToolTip1.GetToolTip(frm.txtTitle))
                   ' Moving the main window takes the image windows along.
                   frm.Left += 40
                   Assert.Equal(frm.Left + frm.Width + 10, Forms.frmImage3.Left)
               End Sub)
    End Sub

    <Fact>
    Public Sub QuestionsAreStoredAndNavigatedWithNextBackFirstLastDeleteAndClear()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuestion(frm, "Q1", 1, "a", "b")
                   frm.btnNext.PerformClick()
                   Assert.Equal("Question 2 of 2*", frm.GroupBox3.Text)
                   TypeQuestion(frm, "Q2", 2, "a", "b")
                   frm.btnNext.PerformClick()
                   TypeQuestion(frm, "Q3", 2, "a", "b", "c")
                   frm.btnBack.PerformClick()
                   Assert.Equal("Q2", frm.txtQuestion.Text)
                   Assert.Equal("Question 2 of 3", frm.GroupBox3.Text)
                   Assert.True(frm.mnuPrevious.Enabled)
                   frm.btnFirst.PerformClick()
                   Assert.Equal("Q1", frm.txtQuestion.Text)
                   Assert.True(frm.correct1.Checked)
                   Assert.False(frm.btnBack.Enabled)
                   frm.btnLast.PerformClick()
                   Assert.Equal("Q3", frm.txtQuestion.Text)
                   Assert.Equal("c", frm.answer3.Text)
                   frm.btnBack.PerformClick()
                   Ui.Answers.Enqueue(MsgBoxResult.Yes)
                   frm.btnDelete.PerformClick()
                   Assert.Equal("Q1", frm.txtQuestion.Text)
                   Assert.Equal("Question 1 of 2", frm.GroupBox3.Text)
                   frm.btnNext.PerformClick()
                   Assert.Equal("Q3", frm.txtQuestion.Text)
                   Ui.Answers.Enqueue(MsgBoxResult.Yes)
                   frm.btnClear.PerformClick()
                   Assert.Equal("", frm.txtQuestion.Text & frm.answer1.Text & frm.answer3.Text)
                   Assert.False(frm.correct2.Checked)
               End Sub)
    End Sub

End Class
