' Manages the six answer choices on a multiple-choice form and supplies hashing and shuffling
' helpers. answerSelected enables btnNext once any radio button is checked and iCurrentQuestion
' has not passed iTotalQuestions, bolds the checked answer's text, then calls each
' txtAnswerN_TextChanged handler. answerHighlighted colours each text and its radio button from
' the answer1Highlighted to answer6Highlighted flags. GenerateHash and GenerateMD5 hash the UTF-8
' bytes of a string with MD5, returning Base64 or lowercase hex. ShuffleInPlace reorders an
' ArrayList in place and puts the old contents back if the shuffle throws.
Imports System.Security.Cryptography
Imports System.Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only ever enables btnNext; nothing in this method disables it, so with no answer checked the
    ''' button keeps whatever state it already had.
    ''' </summary>
    Sub answerSelected()

        ' Or does not short-circuit, so all six Checked values are read, but any one being True is
        ' enough.
        If answer1.Checked = True Or answer2.Checked = True Or answer3.Checked = True Or answer4.Checked = True Or answer5.Checked = True Or answer6.Checked = True Then
            ' Past the last question, for example question 11 of 10, the button is left as it is
            ' even though an answer is checked.
            If iCurrentQuestion <= iTotalQuestions Then
                btnNext.Enabled = True
            End If
        End If


        ' Any exception from the font changes or the handlers is swallowed, and handlers after a
        ' failing one are not called.
        Try
            ' Each block rebuilds all six fonts from their current font with only the style
            ' changed. If several radios were checked at once, later blocks overwrite earlier
            ' ones, so the highest-numbered checked answer ends up bold.
            If answer1.Checked = True Then
                txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Bold)
                txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Regular)
                txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Regular)
                txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Regular)
                txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Regular)
                txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Regular)
            End If

            If answer2.Checked = True Then
                txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Regular)
                txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Bold)
                txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Regular)
                txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Regular)
                txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Regular)
                txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Regular)
            End If

            If answer3.Checked = True Then
                txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Regular)
                txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Regular)
                txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Bold)
                txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Regular)
                txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Regular)
                txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Regular)
            End If

            If answer4.Checked = True Then
                txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Regular)
                txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Regular)
                txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Regular)
                txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Bold)
                txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Regular)
                txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Regular)
            End If

            If answer5.Checked = True Then
                txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Regular)
                txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Regular)
                txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Regular)
                txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Regular)
                txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Bold)
                txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Regular)
            End If

            If answer6.Checked = True Then
                txtAnswer1.Font = New Font(txtAnswer1.Font, FontStyle.Regular)
                txtAnswer2.Font = New Font(txtAnswer2.Font, FontStyle.Regular)
                txtAnswer3.Font = New Font(txtAnswer3.Font, FontStyle.Regular)
                txtAnswer4.Font = New Font(txtAnswer4.Font, FontStyle.Regular)
                txtAnswer5.Font = New Font(txtAnswer5.Font, FontStyle.Regular)
                txtAnswer6.Font = New Font(txtAnswer6.Font, FontStyle.Bold)
            End If
            'Ensures Answers aren't double quoted by overwriting with a non quoted duplicate

            txtAnswer1_TextChanged("", EventArgs.Empty)
            txtAnswer2_TextChanged("", EventArgs.Empty)
            txtAnswer3_TextChanged("", EventArgs.Empty)
            txtAnswer4_TextChanged("", EventArgs.Empty)
            txtAnswer5_TextChanged("", EventArgs.Empty)
            txtAnswer6_TextChanged("", EventArgs.Empty)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each flag is read on its own, so any number of answers can be highlighted together. A set
    ''' flag gives HotTrack and a clear flag resets the colour to WindowText.
    ''' </summary>
    Sub answerHighlighted()

        If answer1Highlighted = True Then
            txtAnswer1.ForeColor = SystemColors.HotTrack
        Else
            txtAnswer1.ForeColor = SystemColors.WindowText
        End If

        If answer2Highlighted = True Then
            txtAnswer2.ForeColor = SystemColors.HotTrack
        Else
            txtAnswer2.ForeColor = SystemColors.WindowText
        End If

        If answer3Highlighted = True Then
            txtAnswer3.ForeColor = SystemColors.HotTrack
        Else
            txtAnswer3.ForeColor = SystemColors.WindowText
        End If

        If answer4Highlighted = True Then
            txtAnswer4.ForeColor = SystemColors.HotTrack
        Else
            txtAnswer4.ForeColor = SystemColors.WindowText
        End If

        If answer5Highlighted = True Then
            txtAnswer5.ForeColor = SystemColors.HotTrack
        Else
            txtAnswer5.ForeColor = SystemColors.WindowText
        End If

        If answer6Highlighted = True Then
            txtAnswer6.ForeColor = SystemColors.HotTrack
        Else
            txtAnswer6.ForeColor = SystemColors.WindowText
        End If

        ' This second pass applies the same flags to the radio buttons, so each button matches its
        ' text's colour.
        If answer1Highlighted = True Then
            answer1.ForeColor = SystemColors.HotTrack
        Else
            answer1.ForeColor = SystemColors.WindowText
        End If

        If answer2Highlighted = True Then
            answer2.ForeColor = SystemColors.HotTrack
        Else
            answer2.ForeColor = SystemColors.WindowText
        End If

        If answer3Highlighted = True Then
            answer3.ForeColor = SystemColors.HotTrack
        Else
            answer3.ForeColor = SystemColors.WindowText
        End If

        If answer4Highlighted = True Then
            answer4.ForeColor = SystemColors.HotTrack
        Else
            answer4.ForeColor = SystemColors.WindowText
        End If

        If answer5Highlighted = True Then
            answer5.ForeColor = SystemColors.HotTrack
        Else
            answer5.ForeColor = SystemColors.WindowText
        End If

        If answer6Highlighted = True Then
            answer6.ForeColor = SystemColors.HotTrack
        Else
            answer6.ForeColor = SystemColors.WindowText
        End If
    End Sub

    ''' <summary>
    ''' The MD5 digest is always 16 bytes, so the Base64 result is always 24 characters, ending in
    ''' "==". An empty string still hashes, while Nothing makes GetBytes throw.
    ''' </summary>
    Function GenerateHash(ByVal SourceText As String) As String
        'Instantiate an MD5 Provider object.
        Dim Md5 As New MD5CryptoServiceProvider

        Dim Ue As UTF8Encoding = New UTF8Encoding()

        'Compute the hash value from the source and convert it to String format for return.
        Return Convert.ToBase64String(Md5.ComputeHash(Ue.GetBytes(SourceText)))

    End Function

    ''' <summary>
    ''' Hashes the same UTF-8 bytes as GenerateHash, so for the same input both return the same
    ''' digest in different text forms: here 32 lowercase hex characters.
    ''' </summary>
    Function GenerateMD5(ByVal SourceText As String) As String
        Dim ByteHash() As Byte
        'Instantiate an MD5 Provider object.
        Dim Md5 As New MD5CryptoServiceProvider

        Dim Ue As UTF8Encoding = New UTF8Encoding()

        'Compute the hash value from the source.
        ByteHash = Md5.ComputeHash(Ue.GetBytes(SourceText))

        ' The capacity of 16 is only a starting size. The builder grows to the 32 characters that
        ' are appended.
        Dim sBuilder As New System.Text.StringBuilder(ByteHash.Length)
        Dim i As Integer

        For i = 0 To ByteHash.Length - 1
            ' X2 pads each byte to two uppercase hex digits, for example 10 becomes "0A", which
            ' the final ToLower turns into "0a".
            sBuilder.Append(ByteHash(i).ToString("X2"))

        Next i
        'And convert it to String format for return.
        Return sBuilder.ToString().ToLower()

    End Function

    'Shuffles answer order
    Sub ShuffleInPlace(ByRef source As ArrayList)
        ' make a backup in case something bad happens
        Dim backup As New ArrayList()
        ' The backup holds the same object references, so a restore puts back the original objects
        ' in their original order.
        backup.AddRange(source)

        Try
            ' randomize list
            Dim myRandomizer As New Random()
            ' Walks from the last index down, swapping each slot with a random slot at or below
            ' it. An empty list skips the loop, because it would run from -1 down to 0.
            For i As Integer = source.Count - 1 To 0 Step -1
                ' Next(i + 1) returns a value from 0 to i inclusive, so an item may stay put. With
                ' three items, i = 2 picks j from 0 to 2, then i = 1 picks from 0 to 1, and i = 0
                ' always swaps with itself.
                Dim j As Integer = myRandomizer.Next(i + 1)
                Dim temp As Object = source(i)
                source(i) = source(j)
                source(j) = temp
            Next
        Catch e As Exception
            ' restore backup if something bad happens
            Try
                ' If restoring also fails, the error is ignored and the list is left in whatever
                ' state it reached.
                source.Clear()
                source.AddRange(backup)
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
