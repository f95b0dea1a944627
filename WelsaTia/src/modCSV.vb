' Reads a CSV file into a list of rows and writes such a list back to a file. Each row is an
' ArrayList of DictionaryEntry pairs, keyed by header name, by 1-based column number or by an
' empty string. ReadCSV works in two passes: it first joins the physical lines that belong to one
' quoted field, then splits each joined line at commas outside quotes. Doubled quotes, inner line
' breaks and quoted commas are hidden behind placeholder strings and restored in each value.
' WriteCSV takes the same row shape, can write the first row's keys as a header line, and quotes
' fields that need it.
Imports System.IO

Module modCSV
    ''' <summary>
    ''' Returns one ArrayList per record. With bUseLineOneAsColumnKeys the first record supplies the
    ''' keys and is left out of the result; otherwise keys are column numbers, or "" when
    ''' bSupressKeyIndexes is set. A missing file or any parse error gives an empty list unless
    ''' bThrowExceptions is set.
    ''' </summary>
    Public Function ReadCSV(ByVal sFile As String, Optional ByVal bUseLineOneAsColumnKeys As Boolean = False, Optional ByVal bSupressKeyIndexes As Boolean = False, Optional ByVal bMismatchedColumnLengthException As Boolean = False, Optional ByVal bThrowExceptions As Boolean = False) As ArrayList
        Try
            If System.IO.File.Exists(sFile) Then

                Dim alRet As New ArrayList
                Dim lRowCount As Long = 0
                Dim lColumnCount As Long = 0

                Dim tf As StreamReader = Nothing
                Try
                    ' Placeholders stand for a doubled quote, a line break inside a quoted field
                    ' and a comma inside quotes, so the later quote and comma splits pass over
                    ' them.
                    Dim sReplaceQuote As String = "___~~%qt_sepchar%~~___"
                    Dim sReplaceLineBreak As String = "___~~%nl_sepchar%~~___"
                    Dim sReplaceComma As String = "___~~%cm_sepchar%~~___"

                    tf = New StreamReader(sFile)
                    Dim alLines As New ArrayList

                    Dim sLine As String = ""
                    Dim sColumns As String = ""
                    Dim bThisColumnStart As Boolean = False

                    Do Until tf.EndOfStream
                        ' Doubled quotes are hidden first, so only quotes that open or close a
                        ' field are counted.
                        sLine = tf.ReadLine.Replace("""""", sReplaceQuote)
                        Dim lStartQuotesCount As Long = 0
                        If sLine.Contains("""") And Not bThisColumnStart Then
                            For i = 0 To sLine.Length - 1
                                If sLine.Substring(i, 1) = """" Then
                                    lStartQuotesCount += 1
                                End If
                            Next
                            ' An even count means every quote opened on this line also closes on
                            ' it, so the line is a whole record. An odd count leaves a field open
                            ' and the line is held in sColumns; for example `a,"x` has one quote
                            ' and starts a multi-line field.
                            If lStartQuotesCount Mod 2 = 0 Then
                                GoTo AddLine
                            Else
                                bThisColumnStart = True
                                sColumns &= IIf(sColumns = "", "", sReplaceLineBreak) & sLine
                            End If
                        ElseIf sLine.Contains("""") And bThisColumnStart Then
                            For i = 0 To sLine.Length - 1
                                If sLine.Substring(i, 1) = """" Then
                                    lStartQuotesCount += 1
                                End If
                            Next
                            alLines.Add(sColumns.Replace(sReplaceQuote, """""") & IIf(sColumns = "", "", sReplaceLineBreak) & sLine.Replace(sReplaceQuote, """"""))
                            sColumns = ""
                            bThisColumnStart = False
                        ElseIf Not sLine.Contains("""") And bThisColumnStart Then
                            sColumns &= IIf(sColumns = "", "", sReplaceLineBreak) & sLine
                        Else
' Reached both by quote-free lines outside a field and, through GoTo, by lines with an even quote
' count.
AddLine:
                            alLines.Add(sLine.Replace(sReplaceQuote, """"""))
                            bThisColumnStart = False
                        End If
                    Loop

                    Dim alColumnKeys As ArrayList = Nothing

                    For Each s As String In alLines
                        Dim sCheck As String = s

                        ' Splitting on quote characters makes the text outside and inside quotes
                        ' alternate: even pieces lie outside, odd pieces inside. An empty outside
                        ' piece between two inside pieces stands for a doubled quote, so "" alone
                        ' is an empty field and "a""b" is a"b.
                        Dim aQuoteSplit As String() = sCheck.Split("""".ToCharArray())

                        ' A line with no quotes is split as it stands. Rebuilding drops every
                        ' quote character and keeps only the text between them, with placeholders
                        ' in place of quoted commas and doubled quotes.
                        If aQuoteSplit.Length > 1 Then
                            sCheck = ""

                            For j = 0 To aQuoteSplit.Length - 1
                                Dim sCheckPiece As String = aQuoteSplit(j)

                                ' Commas in quoted pieces become the comma placeholder, so the
                                ' split at the next comma only cuts between fields.
                                If j Mod 2 = 1 Then
                                    sCheckPiece = sCheckPiece.Replace(",", sReplaceComma)
                                ElseIf sCheckPiece = "" And j > 0 And j < aQuoteSplit.Length - 1 Then
                                    sCheckPiece = sReplaceQuote
                                End If
                                sCheck &= sCheckPiece
                            Next
                        End If

                        Dim lColCount As Long = 0

                        lRowCount += 1
                        Dim alRow As New ArrayList
                        Dim alColumns As New ArrayList

                        sCheck = sCheck.Replace("""""", sReplaceQuote)
                        ' Only commas outside quotes remain here, so each piece is one field; an
                        ' empty line gives a single empty field.
                        Dim cols() As String = sCheck.Split(",")

                        For Each c As String In cols

                            alColumns.Add(c)

                        Next

                        ' The first record fixes the expected column count, header included. Any
                        ' later record with a different count throws, which gives an empty list
                        ' unless bThrowExceptions is set.
                        If bMismatchedColumnLengthException = True Then
                            If lRowCount = 1 Then
                                lColumnCount = alColumns.Count
                            Else
                                If alColumns.Count <> lColumnCount Then
                                    Throw New Exception("Column count mismatch!")
                                End If
                            End If
                        End If

                        If bUseLineOneAsColumnKeys = True And lRowCount = 1 Then
                            alColumnKeys = New ArrayList
                            For Each c As String In alColumns
                                ' Header names must be unique, or the read fails. They are compared
                                ' as they are stored, with quotes and line breaks restored.
                                Dim sKey As String = Trim(c.Replace("""", "").Replace(sReplaceQuote, """").Replace(sReplaceLineBreak, vbCrLf))
                                If alColumnKeys.Contains(sKey) Then
                                    Throw New Exception("Duplicate column header!")
                                Else
                                    alColumnKeys.Add(sKey)
                                End If
                            Next
                        ElseIf bUseLineOneAsColumnKeys = True And lRowCount > 1 Then


                            ' DictionaryEntry is a structure, so each Add stores a copy, and
                            ' reusing the variable leaves earlier entries unchanged.
                            Dim dicValues As New DictionaryEntry

                            For Each c As String In alColumns
                                ' Without the mismatch check, a record shorter than the header is
                                ' kept with fewer entries, while a longer one throws here.
                                If lColCount >= alColumnKeys.Count Then
                                    Throw New Exception("Column count mismatch!")
                                End If
                                ' Header keys still carry the comma placeholder and get their
                                ' commas back here.
                                dicValues.Key = alColumnKeys.Item(lColCount).ToString.Replace(sReplaceComma, ",")
                                dicValues.Value = c.Replace("""", "").Replace(sReplaceQuote, """").Replace(sReplaceLineBreak, vbCrLf).Replace(sReplaceComma, ",")
                                lColCount += 1
                                alRow.Add(dicValues)
                            Next

                        Else

                            Dim dicValue As New DictionaryEntry

                            For Each c As String In alColumns
                                lColCount += 1
                                ' Keys count from 1, so the third column gets key 3.
                                dicValue.Key = IIf(bSupressKeyIndexes = False, lColCount, "")
                                dicValue.Value = c.Replace("""", "").Replace(sReplaceQuote, """").Replace(sReplaceLineBreak, vbCrLf).Replace(sReplaceComma, ",")
                                alRow.Add(dicValue)
                            Next

                        End If

                        ' The header record only supplies keys and is not returned as a row.
                        If (bUseLineOneAsColumnKeys = True And lRowCount > 1) Or bUseLineOneAsColumnKeys = False Then
                            alRet.Add(alRow)
                        End If
                    Next

                    Return alRet

                Catch ex As Exception
                    ' Only the message is passed on, so the original exception type does not reach
                    ' the outer handler.
                    Throw New Exception(ex.Message)
                Finally
                    If Not tf Is Nothing Then
                        tf.Close()
                    End If
                End Try
            Else
                Throw New FileNotFoundException("Source CSV file not found!", sFile)
            End If

        Catch ex As Exception
            If bThrowExceptions Then
                Throw
            Else
                Return New ArrayList
            End If
        End Try

    End Function

    ''' <summary>
    ''' Expects alValues to hold ArrayLists of DictionaryEntry, the shape ReadCSV returns. Returns
    ''' True once every row is handled, and False on any error unless bThrowExceptions is set, in
    ''' which case the error is rethrown.
    ''' </summary>
    Public Function WriteCSV(ByVal sFile As String, ByVal alValues As ArrayList, Optional ByVal bUseKeysAsColumnHeaders As Boolean = False, Optional ByVal bQuoteAll As Boolean = True, Optional ByVal bThrowExceptions As Boolean = False) As Boolean

        Dim lRowCount As Long = 0
        Dim sw As StreamWriter = Nothing

        Try

            Dim bAddedHeaderDummy As Boolean = False

            ' The writer replaces any existing file. Rows written before an error stay in it,
            ' because Finally closes the writer.
            sw = New StreamWriter(sFile)
            ' A lone row is added a second time to a copy of the caller's list, so it can supply
            ' both the header line and the data line.
            If alValues.Count = 1 And bUseKeysAsColumnHeaders Then
                alValues = CType(alValues.Clone(), ArrayList)
                alValues.Add(alValues.Item(0))
                bAddedHeaderDummy = True
            End If
            For Each al As Object In alValues

                If al.GetType Is GetType(ArrayList) Then
                    Dim deEntry As System.Collections.DictionaryEntry
                    Dim sTempLineString As String = ""
                    Dim alTempRowArray As New ArrayList

                    lRowCount += 1

                    ' The header line comes from the first row's keys, and a Nothing key becomes
                    ' its 1-based position. That row then goes on below to be written as data too.
                    If bUseKeysAsColumnHeaders And lRowCount = 1 Then
                        Dim lKeyCount As Long = 0
                        For Each deEntry In CType(al, ArrayList)
                            lKeyCount += 1
                            alTempRowArray.Add(IIf(deEntry.Key Is Nothing, lKeyCount.ToString, deEntry.Key))
                        Next
                        For Each s As String In alTempRowArray
                            ' A field with a space, comma, quote, CR or LF is wrapped in quotes
                            ' with inner quotes doubled, so a"b becomes "a""b".
                            sTempLineString &= IIf(sTempLineString = "", "", ",") & IIf(s.Contains(" ") Or s.Contains(",") Or s.Contains("""") Or s.Contains(Chr(13)) Or s.Contains(Chr(10)), """" & s.Replace("""", """""") & """", s)
                        Next
                        If Trim(sTempLineString) <> "" Then
                            ' The last row is written without a trailing line break.
                            If lRowCount < alValues.Count Then
                                sw.WriteLine(sTempLineString)
                            Else
                                sw.Write(sTempLineString)
                            End If
                        End If
                        sTempLineString = ""
                        alTempRowArray.Clear()
                    End If

                    For Each deEntry In CType(al, ArrayList)
                        ' An unset value is written as an empty field.
                        alTempRowArray.Add(IIf(deEntry.Value Is Nothing, "", deEntry.Value))
                    Next
                    For Each s As String In alTempRowArray
                        ' With bQuoteAll every non-empty value is quoted as well. Empty values are
                        ' never quoted, so an empty field is nothing between two commas.
                        sTempLineString &= IIf(sTempLineString = "", "", ",") & IIf(s.Contains(" ") Or s.Contains(",") Or s.Contains("""") Or s.Contains(Chr(13)) Or s.Contains(Chr(10)) Or (bQuoteAll = True And s <> ""), """" & s.Replace("""", """""") & """", s)
                    Next
                    ' A row is skipped only when its joined text is blank, as for a row with no
                    ' entries or a single empty value.
                    If Trim(sTempLineString) <> "" Then
                        If lRowCount < alValues.Count Then
                            ' For a lone row with headers, the added copy raises the count to 2,
                            ' so the header gets a line break. The row's values then end the file
                            ' and the loop stops before the copy is written.
                            If bUseKeysAsColumnHeaders = True And bAddedHeaderDummy = True Then
                                sw.Write(sTempLineString)
                                Exit For
                            Else
                                sw.WriteLine(sTempLineString)
                            End If
                        Else
                            sw.Write(sTempLineString)
                        End If
                    End If
                Else
                    ' Any element that is not an ArrayList ends the write through the Catch below.
                    Throw New Exception("Incompatible data type!")
                End If
            Next

        Catch ex As Exception
            If bThrowExceptions Then
                Throw
            Else
                Return False
            End If
        Finally
            If Not sw Is Nothing Then
                sw.Close()
            End If
        End Try

        Return True

    End Function

End Module
