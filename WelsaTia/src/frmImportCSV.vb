''' <summary>
''' Previews rows of already-parsed CSV data and lets the user pick a start row, reorder the nine
''' question fields and set import options before confirming. The caller fills alCSV, where each row
''' is an ArrayList of DictionaryEntry whose Value is a cell. Load sizes the column strip, renders
''' the preview once, skips a matching header row and starts Timer1. UpdatePreview re-renders when
''' numStartRow changes or when the timer sees a new column order. OK and Cancel only set
''' DialogResult, leaving the caller to read the options.
''' </summary>
Public Class frmImportCSV
    ''' <summary>
    ''' Must be assigned before the form loads so numStartRow.Maximum can follow the row count;
    ''' while Nothing, the preview stays empty.
    ''' </summary>
    Public alCSV As ArrayList
    ''' <summary>
    ''' Re-entrancy guard, because setting column widths inside ColumnWidthChanged raises that event
    ''' again.
    ''' </summary>
    Private bChanging As Boolean = False
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' ShowDialog returns this value to the caller once Close runs.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True once the rows are rendered, or False when there is no data or any step throws,
    ''' in which case the preview is cleared. numStartRow is 1-based.
    ''' </summary>
    Public Function UpdatePreview() As Boolean
        Try
            Try
                If alCSV Is Nothing Then
                    lvPreview.Items.Clear()
                    Return (False)
                End If
            Catch ex As Exception
            End Try
            Try
                Dim iValue As Integer = numStartRow.Value
                ' iCount is the last 1-based row shown, start + 4, so up to five rows appear. For
                ' example, start 3 with 6 rows gives 7, clamped to 6, so rows 3 to 6 (indexes 2 to
                ' 5) are shown.
                Dim iCount As Integer = iValue + 4
                If iCount > alCSV.Count Then iCount = alCSV.Count

                lvPreview.BeginUpdate()
                lvPreview.Items.Clear()
                Dim iRow As Integer
                For iRow = iValue - 1 To iCount - 1
                    Dim alRow As ArrayList = alCSV(iRow)
                    Dim sRowNo As String = CStr(iRow + 1)
                    If Len(iCount.ToString) > Len(sRowNo) Then sRowNo = "".PadLeft(Len(iCount.ToString) - Len(sRowNo), " "c) & sRowNo
                    Dim alColumns As New ArrayList
                    For Each oItem In alRow
                        Dim oEntry As DictionaryEntry = oItem
                        alColumns.Add(oEntry.Value)
                    Next
                    ' Pads short rows to exactly nine cells so that indexes 0 to 8 below always
                    ' exist.
                    If alColumns.Count < 9 Then
                        For i As Integer = alColumns.Count To 8
                            alColumns.Add("")
                        Next
                    End If
                    ' Keeps the first eight cells and comma-joins the rest into the ninth. For
                    ' example, 11 cells put cells 8, 9 and 10 into one "a,b,c" value.
                    If alColumns.Count > 9 Then
                        Dim al As New ArrayList
                        Dim sDesc As String = ""
                        For i As Integer = 0 To alColumns.Count - 1
                            If i < 8 Then
                                al.Add(alColumns(i))
                            Else
                                sDesc = sDesc & IIf(sDesc = "", "", ",") & alColumns(i)
                            End If
                        Next
                        al.Add(sDesc)
                        alColumns = al
                    End If
                    ' sItems is indexed by display position. Cell k goes to the preview column at
                    ' the DisplayIndex of the k-th field header, so if colQuestion is dragged to
                    ' position 2, cell 0 appears in the third preview column.
                    Dim sItems(8) As String
                    For iColumn As Integer = 0 To 8
                        sItems(iColumn) = ""
                    Next
                    sItems(colQuestion.DisplayIndex) = alColumns(0)
                    sItems(colAnswer1.DisplayIndex) = alColumns(1)
                    sItems(colAnswer2.DisplayIndex) = alColumns(2)
                    sItems(colAnswer3.DisplayIndex) = alColumns(3)
                    sItems(colAnswer4.DisplayIndex) = alColumns(4)
                    sItems(colAnswer5.DisplayIndex) = alColumns(5)
                    sItems(colAnswer6.DisplayIndex) = alColumns(6)
                    sItems(colCorrect.DisplayIndex) = alColumns(7)
                    sItems(colDescription.DisplayIndex) = alColumns(8)
                    For iColumn As Integer = 0 To 8
                        ' Doubles quote characters and turns line breaks into spaces so each cell
                        ' shows on one line. CRLF is replaced before lone CR and LF so that a CRLF
                        ' becomes one space, not two.
                        sItems(iColumn) = sItems(iColumn).Replace(Chr(34), Chr(34) & Chr(34)).Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                    Next
                    Dim lvItem As New ListViewItem(sItems)
                    lvPreview.Items.Add(lvItem)
                Next

                ' Sizes the columns to their content, lets the resize take effect through
                ' DoEvents, and then the widths are clamped below.
                lvPreview.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                Application.DoEvents()
                lvPreview.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
                ' Most columns are kept to 60–150 pixels, the eighth to 60–75 and the ninth to
                ' 80–150.
                If ColumnHeader1.Width > 150 Then ColumnHeader1.Width = 150
                If ColumnHeader2.Width > 150 Then ColumnHeader2.Width = 150
                If ColumnHeader3.Width > 150 Then ColumnHeader3.Width = 150
                If ColumnHeader4.Width > 150 Then ColumnHeader4.Width = 150
                If ColumnHeader5.Width > 150 Then ColumnHeader5.Width = 150
                If ColumnHeader6.Width > 150 Then ColumnHeader6.Width = 150
                If ColumnHeader7.Width > 150 Then ColumnHeader7.Width = 150
                If ColumnHeader8.Width > 75 Then ColumnHeader8.Width = 75
                If ColumnHeader9.Width > 150 Then ColumnHeader9.Width = 150

                If ColumnHeader1.Width < 60 Then ColumnHeader1.Width = 60
                If ColumnHeader2.Width < 60 Then ColumnHeader2.Width = 60
                If ColumnHeader3.Width < 60 Then ColumnHeader3.Width = 60
                If ColumnHeader4.Width < 60 Then ColumnHeader4.Width = 60
                If ColumnHeader5.Width < 60 Then ColumnHeader5.Width = 60
                If ColumnHeader6.Width < 60 Then ColumnHeader6.Width = 60
                If ColumnHeader7.Width < 60 Then ColumnHeader7.Width = 60
                If ColumnHeader8.Width < 60 Then ColumnHeader8.Width = 60
                If ColumnHeader9.Width < 80 Then ColumnHeader9.Width = 80

                Return (True)
            Catch ex As Exception
                lvPreview.Items.Clear()
                Return (False)
            End Try
        Catch ex As Exception
            lvPreview.Items.Clear()
            Return (False)
        Finally
            ' Pairs with BeginUpdate so that painting resumes even when the loop throws.
            lvPreview.EndUpdate()
        End Try
    End Function


    Private Sub frmImportCSV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Caps the start row at the last data row.
        If Not alCSV Is Nothing Then numStartRow.Maximum = alCSV.Count
        lvPreview.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        lvColumns.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
        ' Each of the nine headers gets a ninth of the client width, so a client width of 450
        ' gives 50 per column.
        lvColumns.Columns(0).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(1).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(2).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(3).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(4).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(5).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(6).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(7).Width = lvColumns.ClientSize.Width / 9
        lvColumns.Columns(8).Width = lvColumns.ClientSize.Width / 9
        ' Measures the header height by adding a dummy item, reading its top edge (which sits just
        ' below the header) and removing it again. Any failure leaves -1.
        Dim iHeaderHeight As Integer = -1
        Try
            lvColumns.Items.Add(New ListViewItem(""))
            iHeaderHeight = lvColumns.TopItem.Bounds.Top
            lvColumns.TopItem.Remove()
        Catch ex As Exception
            iHeaderHeight = -1
        End Try
        ' Trusts only a measurement from 10 to 35 pixels. It then grows or shrinks the list one
        ' pixel at a time until the client height matches the header, so only the draggable header
        ' row is visible. DoEvents lets ClientSize update at each step.
        If iHeaderHeight >= 10 And iHeaderHeight <= 35 Then
            If iHeaderHeight > lvColumns.ClientSize.Height Then
                Do
                    lvColumns.Height += 1
                    Application.DoEvents()
                Loop Until lvColumns.ClientSize.Height >= iHeaderHeight
            ElseIf iHeaderHeight < lvColumns.ClientSize.Height Then
                Do
                    lvColumns.Height -= 1
                    Application.DoEvents()
                Loop Until lvColumns.ClientSize.Height <= iHeaderHeight
            End If
        End If
        ' Shrinks the form pixel by pixel until Label1's top is no more than 10 pixels below the
        ' list's bottom edge.
        If Label1.Top > lvColumns.Top + lvColumns.Height + 10 Then
            Do
                Me.Height -= 1
                Application.DoEvents()
            Loop Until Label1.Top <= lvColumns.Top + lvColumns.Height + 10
        End If
        ' Renders once so the first shown row can be checked for header names.
        UpdatePreview()
        Try
            ' If the first shown row holds the field names (trimmed, case-insensitive, in display
            ' order) and a later row exists, the start row moves down by one. That raises
            ' ValueChanged, which re-renders the preview. Any error here is ignored.
            If lvPreview.Items.Count > 0 AndAlso (numStartRow.Value + 1) <= numStartRow.Maximum Then
                If lvPreview.TopItem.SubItems(0).Text.ToString.ToLower.Trim = "question" And _
                    lvPreview.TopItem.SubItems(1).Text.ToString.ToLower.Trim = "answer1" And _
                    lvPreview.TopItem.SubItems(2).Text.ToString.ToLower.Trim = "answer2" And _
                    lvPreview.TopItem.SubItems(3).Text.ToString.ToLower.Trim = "answer3" And _
                    lvPreview.TopItem.SubItems(4).Text.ToString.ToLower.Trim = "answer4" And _
                    lvPreview.TopItem.SubItems(5).Text.ToString.ToLower.Trim = "answer5" And _
                    lvPreview.TopItem.SubItems(6).Text.ToString.ToLower.Trim = "answer6" And _
                    lvPreview.TopItem.SubItems(7).Text.ToString.ToLower.Trim = "correct" And _
                    lvPreview.TopItem.SubItems(8).Text.ToString.ToLower.Trim = "description" Then numStartRow.Value += 1
            End If
        Catch ex As Exception
        End Try
        Dim tooltip As New ToolTip()
        tooltip.SetToolTip(OK_Button, "Accept the CSV import options and start importing")
        tooltip.SetToolTip(Cancel_Button, "Cancel the import operation and close this dialog")
        tooltip.SetToolTip(numStartRow, "Select the row to start the import at. For example if row 1 is header entries you may want to start at 2")
        tooltip.SetToolTip(lvColumns, "If the column order in your CSV file is incorrect you can drag these columns to rearrange the order")
        tooltip.SetToolTip(chkAppend, "If unchecked this option will clear your current list of questions and replace them with the imported questions")
        tooltip.SetToolTip(chkIgnoreDupes, "If unchecked all questions will be imported even if they already exist")
        tooltip.SetToolTip(chkImportIncorrect, "If checked rows with incorrect or missing data will be imported (missing columns assumed blank, additional columns assumed part of the Description column, Correct Answer column assumed ""1"")")
        ' Started last so that polling for column reorders begins only after the first render.
        Timer1.Enabled = True
    End Sub

    Private Sub numStartRow_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numStartRow.ValueChanged
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Whenever any header is resized, all nine widths are reset to equal ninths of the client
    ''' width.
    ''' </summary>
    Private Sub lvColumns_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lvColumns.ColumnWidthChanged
        If bChanging Then Exit Sub
        bChanging = True
        Try
            lvColumns.Columns(0).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(1).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(2).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(3).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(4).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(5).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(6).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(7).Width = lvColumns.ClientSize.Width / 9
            lvColumns.Columns(8).Width = lvColumns.ClientSize.Width / 9
        Catch ex As Exception
        End Try
        bChanging = False
    End Sub

    ''' <summary>
    ''' Last seen display-order signature, one digit per field. The default matches the unmoved
    ''' order, so the first tick re-renders only if the order has already changed.
    ''' </summary>
    Private sOldOrder As String = "012345678"
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Nine display indexes, each a single digit, form a string that changes whenever any
        ' header is dragged to a new position.
        Dim sNewOrder As String = String.Concat(New String() {colQuestion.DisplayIndex.ToString, colAnswer1.DisplayIndex.ToString, colAnswer2.DisplayIndex.ToString, colAnswer3.DisplayIndex.ToString, colAnswer4.DisplayIndex.ToString, colAnswer5.DisplayIndex.ToString, colAnswer6.DisplayIndex.ToString, colCorrect.DisplayIndex.ToString, colDescription.DisplayIndex.ToString})
        If sOldOrder <> sNewOrder Then
            sOldOrder = sNewOrder
            ' Re-renders so the preview cells follow the new field order.
            UpdatePreview()
        End If
    End Sub

End Class
