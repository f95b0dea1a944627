Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Utility Functions"
    ''' <summary>
    ''' Wraps a given line of text to fit inside
    ''' the screen.
    ''' </summary>
    ''' <param name="sText">The text to wrap</param>
    ''' <param name="iWrapAt">The number of characters to wrap at</param>
    ''' <returns>The wrapped line of text</returns>
    Private Function TextWrap(ByVal sText As String, Optional ByVal iWrapAt As Integer = 80) As String

        'bail out early
        If InStr(sText, " ") = 0 Or Len(sText) <= iWrapAt Then

            TextWrap = sText
            Exit Function
        End If

        Dim asNewline() As String
        Dim asWords() As String
        Dim sWorkingString As String
        Dim sNew As String
        Dim sLine As String
        Dim sWord As String

        Try

            'break on paragraphs
            asNewline = Split(sText, vbCrLf)
            sNew = ""
            sWorkingString = ""

            'Loop through each line
            For Each sLine In asNewline

                'If this line is short enough, then we're done
                If Len(sLine) < iWrapAt Then

                    sNew += sLine
                Else

                    'break into words
                    asWords = sLine.Split(" "c)
                    ' Reset for each paragraph so words never carry over into the next one.
                    sWorkingString = ""

                    'loop through each word
                    For Each sWord In asWords

                        'if adding this word would make the line too long
                        'then wrap this line first
                        If Len(sWorkingString & " ") + Len(sWord) > iWrapAt Then

                            ' The count includes the joining space. With iWrapAt 10, "the quick"
                            ' (9) plus a space (10) plus "fox" (3) gives 13, so "fox" starts a new
                            ' line.
                            sNew = sNew & sWorkingString & vbCrLf
                            sWorkingString = sWord
                        Else

                            'append words until a line becomes too long
                            sWorkingString &= IIf(sWorkingString <> "", " ", "") & sWord
                        End If

                    Next

                    'add any remaining as a line
                    sNew += sWorkingString

                End If

                ' Each paragraph keeps its own line break, so the original lines stay apart.
                sNew &= vbCrLf
            Next

            ' The break after the last paragraph was not in the text.
            TextWrap = Mid(sNew, 1, Len(sNew) - Len(vbCrLf))

        Catch e As Exception

            ' On any exception the caller gets the input back unchanged.
            TextWrap = sText
        End Try

    End Function
#End Region
End Class
