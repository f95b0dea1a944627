' Imports questions from a CSV file into the open quiz's question arrays, triggered by the Import
' menu item. The handler picks a starting folder, lets the user choose a file, and reads a
' temporary copy through ReadCSV into rows of DictionaryEntry fields. It then shows frmImportCSV
' so the user can set the start row, the column order and the options. Each row is filtered and
' validated, then written to the 1-based question arrays at iTotalQuestions + 1. The handler
' finishes by refreshing the navigation buttons and reporting counts.
Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports Chilkat

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Import Questions from CSV"
    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        ' Unregistered copies stop here after PleaseRegister, so no dialog is shown.
        If bRegistered = False Then
            PleaseRegister("", True, "")
            Exit Sub
        End If
        Try
            'get the top level folder for the user's data files
            Try
                ' The folder is only chosen while InitialDirectory is empty, so a folder set by an
                ' earlier import in this session is kept. The order is the last opened file's
                ' folder, then "My Quizzes" under Documents, then Documents itself.
                If sLastOpenedFile <> "" And open3.InitialDirectory = "" Then
                    If File.Exists(sLastOpenedFile) = True Then
                        open3.InitialDirectory = Path.GetDirectoryName(sLastOpenedFile)
                    End If
                End If
                If open3.InitialDirectory = "" Then
                    Dim MyDocs
                    MyDocs = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\"
                    If Mid$(MyDocs, Len(MyDocs), 1) <> "\" Then
                        MyDocs = MyDocs & "\"
                    End If
                    If Directory.Exists(MyDocs & "My Quizzes") Then
                        open3.InitialDirectory = MyDocs & "My Quizzes"
                    Else
                        open3.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    End If

                End If
            Catch excptn As Exception
            End Try
            open3.Filter = "CSV (Comma delimited) (*.csv)|*.csv|All Files (*.*)|*.*"
            ' Clears the designer's default file name so the dialog opens with an empty name box.
            If open3.FileName = "OpenFileDialog3" Then open3.FileName = ""
            open3.Title = "Import Questions from CSV"
            If open3.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' The chosen file's folder becomes save2's starting folder and is stored in
                    ' the registry as LastPathImportExport; a failure here does not stop the
                    ' import.
                    save2.InitialDirectory = Path.GetDirectoryName(open3.FileName)
                    SaveSetting("Jane Sample\FenreRel", "Settings", "LastPathImportExport", save2.InitialDirectory)
                Catch excptn As Exception

                End Try

                ShowStatus("Loading data from CSV file", True, True, True)

                ' ReadCSV reads a temporary copy of the file. If the copy throws or does not
                ' exist, the original path is read instead, and bNoTempFile keeps the user's file
                ' from being deleted afterward.
                Dim tmpExportFileName As String = System.IO.Path.GetTempFileName
                Dim bNoTempFile As Boolean = False
                Try

                    File.Copy(open3.FileName, tmpExportFileName, True)
                    If File.Exists(tmpExportFileName) = False Then
                        tmpExportFileName = open3.FileName
                        bNoTempFile = True
                    End If
                Catch excptn As Exception
                    tmpExportFileName = open3.FileName
                    bNoTempFile = True
                End Try

                Dim alCSV As ArrayList

                alCSV = ReadCSV(tmpExportFileName, False, False, False, False)
                Try
                    If bNoTempFile = False Then
                        File.Delete(tmpExportFileName)
                    End If
                Catch excptn As Exception

                End Try
                ' An empty parse result ends the import before the options dialog is shown, and
                ' the quiz is left untouched.
                If alCSV.Count = 0 Then
                    ShowStatus("", False, True, True)
                    MsgBox("There was nothing to import!", vbExclamation)
                    Exit Sub
                End If
                'get import instructions
                Dim bWantsUpdate As Boolean = True
                ' These defaults are replaced by the dialog's values; they show the expected
                ' layout of question, six answers, correct number and description in fields 0 to
                ' 8.
                Dim iStartRow As Integer = 1
                Dim iColQuestion As Integer = 0
                Dim iColAnswer1 As Integer = 1
                Dim iColAnswer2 As Integer = 2
                Dim iColAnswer3 As Integer = 3
                Dim iColAnswer4 As Integer = 4
                Dim iColAnswer5 As Integer = 5
                Dim iColAnswer6 As Integer = 6
                Dim iColCorrect As Integer = 7
                Dim iColDescription As Integer = 8
                Dim bImportIncorrect As Boolean = False
                Dim bAppend As Boolean = True
                Dim objFrm As frmImportCSV = New frmImportCSV
                With objFrm
                    ' The dialog gets a clone of the row list, so the list itself is not replaced
                    ' by the dialog.
                    .alCSV = CType(alCSV.Clone, ArrayList)
                    ' With no questions loaded there is nothing to append to, so the Append option
                    ' is locked.
                    If iTotalQuestions = 0 Then
                        .chkAppend.Enabled = False
                    End If
                    ShowStatus("", False, True, True)
                    ' Cancelling the dialog ends the import with the quiz unchanged.
                    If .ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                        .Dispose()
                        Exit Sub
                    End If

                    iStartRow = CType(.numStartRow.Value, Integer)
                    bWantsUpdate = .chkIgnoreDupes.Checked
                    ' Each mapping is the grid column's display position. If the Question column
                    ' is dragged to the third position, its DisplayIndex is 2 and questions are
                    ' read from the third CSV field.
                    iColQuestion = .colQuestion.DisplayIndex
                    iColAnswer1 = .colAnswer1.DisplayIndex
                    iColAnswer2 = .colAnswer2.DisplayIndex
                    iColAnswer3 = .colAnswer3.DisplayIndex
                    iColAnswer4 = .colAnswer4.DisplayIndex
                    iColAnswer5 = .colAnswer5.DisplayIndex
                    iColAnswer6 = .colAnswer6.DisplayIndex
                    iColCorrect = .colCorrect.DisplayIndex
                    iColDescription = .colDescription.DisplayIndex
                    bImportIncorrect = .chkImportIncorrect.Checked
                    bAppend = .chkAppend.Checked
                    .Dispose()
                End With

                ' With Append unticked the imported questions replace the current ones, and the
                ' quiz settings stay as they are.
                If bAppend = False Then
                    ClearQuestions()
                    iTotalQuestions = 0
                End If

                'import the questions
                ShowStatus("Importing Questions from CSV file", True, True, True)
                Dim iCountImported As Integer = 0
                Dim iCountNotImported As Integer = 0
                Dim iCountDupesNotImported As Integer = 0
                ' iCurrentRow counts every parsed row, so a start row of 2 skips exactly one
                ' header line.
                Dim iCurrentRow As Integer = 0
                Dim alRow As ArrayList
                Dim i As Object, tmpStr As String, bIsValid As Boolean
                Dim de As DictionaryEntry
                For Each alRow In alCSV
                    iCurrentRow += 1
                    If iCurrentRow >= iStartRow Then
                        ' A row must have exactly 9 fields. Without "import incorrect" any other
                        ' count is skipped and counted as not imported.
                        If alRow.Count <> 9 Then
                            If bImportIncorrect = False Then
                                iCountNotImported += 1
                                Continue For
                            Else
                                If alRow.Count < 9 Then
                                    ' Short rows are padded with empty fields up to 9, so every
                                    ' column index from 0 to 8 can be read.
                                    For i = alRow.Count To 8
                                        alRow.Add(New DictionaryEntry(i + 1, ""))
                                    Next
                                Else
                                    tmpStr = ""
                                    ' Long rows keep fields 0 to 7 and merge everything from field
                                    ' 8 on into one comma-joined last field. For example, 11
                                    ' fields ending in "a","b","c" become 9 fields ending in
                                    ' "a,b,c".
                                    For i = 8 To alRow.Count - 1
                                        de = CType(alRow.Item(i), DictionaryEntry)
                                        tmpStr = tmpStr & IIf(tmpStr <> "", ",", "") & de.Value
                                    Next
                                    For i = alRow.Count - 1 To 8 Step -1
                                        alRow.RemoveAt(i)
                                    Next
                                    alRow.Add(New DictionaryEntry(8, tmpStr))
                                End If
                            End If
                        End If

                        ' Reaching 3000 questions ends the loop at once. Rows already imported
                        ' stay in the arrays, but the form refresh and the results summary below
                        ' are skipped.
                        If iTotalQuestions + 1 > 3000 Then
                            ShowStatus("", False, True, True)
                            MsgBox("Maximum question limit reached!", vbExclamation)
                            Exit Sub
                        End If
                        de = CType(alRow.Item(iColQuestion), DictionaryEntry)
                        ' A row with a blank question is never imported, even with "import
                        ' incorrect" on.
                        If Trim(CType(de.Value, String)) = "" Then
                            iCountNotImported += 1
                            Continue For
                        End If

                        If bWantsUpdate = True Then
                            'do this test only if instructed to
                            Dim tmpArray As Array = CType(aQuestions.Clone, Array)
                            Array.Sort(tmpArray)
                            If Array.BinarySearch(tmpArray, Trim(CType(de.Value, String))) >= 0 Then
                                iCountDupesNotImported += 1
                                Continue For
                            End If
                        End If
                        bIsValid = True

                        de = CType(alRow.Item(iColCorrect), DictionaryEntry)
                        Try
                            'validate correct field
                            If Trim(CType(de.Value, String)) = "" Then
                                bIsValid = False
                            ElseIf IsNumeric(Trim(CType(de.Value, String))) = False Then
                                bIsValid = False
                            End If
                            If (bIsValid = True) AndAlso (Val(Trim(CType(de.Value, String))) < 1 Or Val(Trim(CType(de.Value, String))) > 6) Then
                                bIsValid = False
                            End If
                        Catch excptn As Exception
                            bIsValid = False
                        End Try

                        ' Invalid rows are skipped unless "import incorrect" is on. In that case
                        ' they are kept and their correct answer is set to 1 below.
                        If bImportIncorrect = False AndAlso bIsValid = False Then
                            iCountNotImported += 1
                            Continue For
                        End If

                        de = CType(alRow.Item(iColQuestion), DictionaryEntry)
                        ' Only the question text is trimmed; answers and the description are
                        ' stored as read.
                        aQuestions(iTotalQuestions + 1) = Trim(CType(de.Value, String))
                        de = CType(alRow.Item(iColAnswer1), DictionaryEntry)
                        aAnswer1(iTotalQuestions + 1) = CType(de.Value, String)
                        de = CType(alRow.Item(iColAnswer2), DictionaryEntry)
                        aAnswer2(iTotalQuestions + 1) = CType(de.Value, String)
                        de = CType(alRow.Item(iColAnswer3), DictionaryEntry)
                        aAnswer3(iTotalQuestions + 1) = CType(de.Value, String)
                        de = CType(alRow.Item(iColAnswer4), DictionaryEntry)
                        aAnswer4(iTotalQuestions + 1) = CType(de.Value, String)
                        de = CType(alRow.Item(iColAnswer5), DictionaryEntry)
                        aAnswer5(iTotalQuestions + 1) = CType(de.Value, String)
                        de = CType(alRow.Item(iColAnswer6), DictionaryEntry)
                        aAnswer6(iTotalQuestions + 1) = CType(de.Value, String)
                        de = CType(alRow.Item(iColCorrect), DictionaryEntry)
                        If bIsValid = False Then
                            ' de is a local copy of the structure, so this override changes only
                            ' the value stored below, not the row itself.
                            de.Value = "1"
                        End If
                        ' The text is converted to Integer by rounding, so an in-range value such
                        ' as "3.4" is stored as 3.
                        aCorrectAnswers(iTotalQuestions + 1) = CType(de.Value, Integer)
                        de = CType(alRow.Item(iColDescription), DictionaryEntry)
                        aDescriptions(iTotalQuestions + 1) = CType(de.Value, String)
                        iTotalQuestions += 1
                        iCountImported += 1
                    End If
                Next
                ' The form is refreshed when something was imported, or when the old questions
                ' were cleared, even if nothing replaced them.
                If iCountImported > 0 Or bAppend = False Then
                    'set up the form
                    iCurrentQuestion = 0
                    LoadQuestion(1)
                    ' The navigation buttons depend on the value iCurrentQuestion holds after
                    ' LoadQuestion(1).
                    If iCurrentQuestion <= iTotalQuestions - 1 Then
                        btnLast.Enabled = True
                    Else
                        btnLast.Enabled = False
                    End If
                    If iCurrentQuestion > 1 Then
                        btnFirst.Enabled = True
                    Else
                        btnFirst.Enabled = False
                    End If
                    If iCurrentQuestion > 1 Then
                        btnBack.Enabled = True
                    Else
                        btnBack.Enabled = False
                    End If
                End If

                tmpStr = ""
                ' The first summary line is always present; the others appear only for non-zero
                ' counts. For example, 5 imported, 2 rejected and 1 duplicate give three lines,
                ' ending "1 duplicate not imported".
                tmpStr = tmpStr & IIf(tmpStr <> "", vbNewLine, "") & " - " & iCountImported.ToString & " row" & IIf(iCountImported = 1, "", "s") & " imported" & IIf(iCountImported > 0, " successfully", "")
                If iCountNotImported > 0 Then
                    tmpStr = tmpStr & IIf(tmpStr <> "", vbNewLine, "") & " - " & iCountNotImported.ToString & " row" & IIf(iCountNotImported = 1, "", "s") & " not imported"
                End If
                If iCountDupesNotImported > 0 Then
                    tmpStr = tmpStr & IIf(tmpStr <> "", vbNewLine, "") & " - " & iCountDupesNotImported.ToString & " duplicate" & IIf(iCountDupesNotImported = 1, "", "s") & " not imported"
                End If
                ShowStatus("", False, True, True)
                MsgBox("The CSV import operation has been completed!" & vbNewLine & vbNewLine & "Results:" & vbNewLine & tmpStr, vbInformation)
            End If
        Catch excptn As Exception
            ' Any exception not handled above clears the status display and reports its message.
            ' Questions already written to the arrays stay there.
            ShowStatus("", False, True, True)
            MsgBox("An error occurred while attempting to import!" & vbNewLine & vbNewLine & "Details: " & excptn.Message, vbExclamation)
        End Try
    End Sub
#End Region

End Class
