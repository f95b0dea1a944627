<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportCSV
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.numStartRow = New System.Windows.Forms.NumericUpDown
        Me.chkIgnoreDupes = New System.Windows.Forms.CheckBox
        Me.lvColumns = New System.Windows.Forms.ListView
        Me.colQuestion = New System.Windows.Forms.ColumnHeader
        Me.colAnswer1 = New System.Windows.Forms.ColumnHeader
        Me.colAnswer2 = New System.Windows.Forms.ColumnHeader
        Me.colAnswer3 = New System.Windows.Forms.ColumnHeader
        Me.colAnswer4 = New System.Windows.Forms.ColumnHeader
        Me.colAnswer5 = New System.Windows.Forms.ColumnHeader
        Me.colAnswer6 = New System.Windows.Forms.ColumnHeader
        Me.colCorrect = New System.Windows.Forms.ColumnHeader
        Me.colDescription = New System.Windows.Forms.ColumnHeader
        Me.Label3 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label
        Me.lvPreview = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.chkAppend = New System.Windows.Forms.CheckBox
        Me.chkImportIncorrect = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.numStartRow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(493, 253)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Row Preview:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Start import at row:"
        '
        'numStartRow
        '
        Me.numStartRow.Location = New System.Drawing.Point(120, 12)
        Me.numStartRow.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numStartRow.Name = "numStartRow"
        Me.numStartRow.Size = New System.Drawing.Size(46, 21)
        Me.numStartRow.TabIndex = 4
        Me.numStartRow.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkIgnoreDupes
        '
        Me.chkIgnoreDupes.AutoSize = True
        Me.chkIgnoreDupes.Checked = True
        Me.chkIgnoreDupes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIgnoreDupes.Location = New System.Drawing.Point(185, 13)
        Me.chkIgnoreDupes.Name = "chkIgnoreDupes"
        Me.chkIgnoreDupes.Size = New System.Drawing.Size(153, 17)
        Me.chkIgnoreDupes.TabIndex = 5
        Me.chkIgnoreDupes.Text = "Ignore duplicate questions"
        Me.chkIgnoreDupes.UseVisualStyleBackColor = True
        '
        'lvColumns
        '
        Me.lvColumns.AllowColumnReorder = True
        Me.lvColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colQuestion, Me.colAnswer1, Me.colAnswer2, Me.colAnswer3, Me.colAnswer4, Me.colAnswer5, Me.colAnswer6, Me.colCorrect, Me.colDescription})
        Me.lvColumns.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvColumns.Location = New System.Drawing.Point(12, 64)
        Me.lvColumns.Name = "lvColumns"
        Me.lvColumns.Scrollable = False
        Me.lvColumns.Size = New System.Drawing.Size(627, 34)
        Me.lvColumns.TabIndex = 6
        Me.lvColumns.UseCompatibleStateImageBehavior = False
        Me.lvColumns.View = System.Windows.Forms.View.Details
        '
        'colQuestion
        '
        Me.colQuestion.Text = "Question"
        '
        'colAnswer1
        '
        Me.colAnswer1.Text = "Answer1"
        '
        'colAnswer2
        '
        Me.colAnswer2.Text = "Answer2"
        '
        'colAnswer3
        '
        Me.colAnswer3.Text = "Answer3"
        '
        'colAnswer4
        '
        Me.colAnswer4.Text = "Answer4"
        '
        'colAnswer5
        '
        Me.colAnswer5.Text = "Answer5"
        '
        'colAnswer6
        '
        Me.colAnswer6.Text = "Answer6"
        '
        'colCorrect
        '
        Me.colCorrect.Text = "Correct"
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 83
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Column Order:"
        '
        'Timer1
        '
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(95, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(544, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "If needed please rearrange the columns below until the Row Preview data below is i" & _
            "n the correct order"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lvPreview
        '
        Me.lvPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvPreview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.lvPreview.FullRowSelect = True
        Me.lvPreview.LabelWrap = False
        Me.lvPreview.Location = New System.Drawing.Point(12, 131)
        Me.lvPreview.MultiSelect = False
        Me.lvPreview.Name = "lvPreview"
        Me.lvPreview.Size = New System.Drawing.Size(627, 114)
        Me.lvPreview.TabIndex = 10
        Me.lvPreview.UseCompatibleStateImageBehavior = False
        Me.lvPreview.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Question"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Answer1"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Answer2"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Answer3"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Answer4"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Answer5"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Answer6"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Correct"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Description"
        '
        'chkAppend
        '
        Me.chkAppend.AutoSize = True
        Me.chkAppend.Checked = True
        Me.chkAppend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppend.Location = New System.Drawing.Point(344, 13)
        Me.chkAppend.Name = "chkAppend"
        Me.chkAppend.Size = New System.Drawing.Size(295, 17)
        Me.chkAppend.TabIndex = 11
        Me.chkAppend.Text = "Append (check to keep existing questions during import)"
        Me.chkAppend.UseVisualStyleBackColor = True
        '
        'chkImportIncorrect
        '
        Me.chkImportIncorrect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkImportIncorrect.AutoSize = True
        Me.chkImportIncorrect.Location = New System.Drawing.Point(12, 251)
        Me.chkImportIncorrect.Name = "chkImportIncorrect"
        Me.chkImportIncorrect.Size = New System.Drawing.Size(296, 17)
        Me.chkImportIncorrect.TabIndex = 12
        Me.chkImportIncorrect.Text = "Attempt to import rows with incorrect or missing columns"
        Me.chkImportIncorrect.UseVisualStyleBackColor = True
        '
        'frmImportCSV
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(651, 294)
        Me.Controls.Add(Me.chkImportIncorrect)
        Me.Controls.Add(Me.chkAppend)
        Me.Controls.Add(Me.lvPreview)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lvColumns)
        Me.Controls.Add(Me.chkIgnoreDupes)
        Me.Controls.Add(Me.numStartRow)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportCSV"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import CSV Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.numStartRow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numStartRow As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkIgnoreDupes As System.Windows.Forms.CheckBox
    Friend WithEvents lvColumns As System.Windows.Forms.ListView
    Friend WithEvents colQuestion As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAnswer1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAnswer2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAnswer3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAnswer4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAnswer5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAnswer6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCorrect As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lvPreview As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkAppend As System.Windows.Forms.CheckBox
    Friend WithEvents chkImportIncorrect As System.Windows.Forms.CheckBox

End Class
