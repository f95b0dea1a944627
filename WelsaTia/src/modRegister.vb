Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Registration state of the builder, and the helpers its checks use.
''' </summary>
Module modRegister

    Public bRegistered As Boolean
    Public sRegisteredName As String = ""
    Public sRegisteredSerial As String = ""

    ''' <summary>
    ''' The MD5 digest of the text as 32 lower-case hex digits, as the player's GenerateMD5 gives.
    ''' </summary>
    Public Function GenerateMD5(ByVal SourceText As String) As String
        Dim ByteHash() As Byte = New MD5CryptoServiceProvider().ComputeHash(New UTF8Encoding().GetBytes(SourceText))
        Dim sBuilder As New StringBuilder(ByteHash.Length * 2)
        For Each b As Byte In ByteHash
            sBuilder.Append(b.ToString("x2"))
        Next
        Return sBuilder.ToString()
    End Function

    ''' <summary>
    ''' Trims spaces, tabs, line breaks and null characters from both ends.
    ''' </summary>
    Public Function SuperTrim(ByVal sText As String) As String
        If sText Is Nothing Then Return ""
        Return sText.Trim(" "c, vbTab, vbCr, vbLf, vbNullChar)
    End Function

    ''' <summary>
    ''' Checks a name and serial: the name must not be blank and the serial must fit
    ''' ">AAAA-AAAA-AAAA-AAAA-AA"; the licence service then decides. With bShowMessage the reason
    ''' for a refusal is shown.
    ''' </summary>
    Public Function IsRegistered(ByVal sName As String, ByVal sSerial As String, Optional ByVal bShowMessage As Boolean = False) As Boolean
        Dim sMessage As String = ""
        If SuperTrim(sName) = "" Then
            sMessage = "Please enter the name you registered with!"
        ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(UCase(SuperTrim(sSerial)), "^[A-Z0-9]{4}-[A-Z0-9]{4}-[A-Z0-9]{4}-[A-Z0-9]{4}-[A-Z0-9]{2}$") Then
            sMessage = "The serial number you entered is not valid!"
        Else
            Try
                If LicenceService.LicenceServer.CheckSerial(SuperTrim(sName), UCase(SuperTrim(sSerial))) Then Return True
            Catch ex As Exception
            End Try
            sMessage = "The registration name and serial number could not be verified!"
        End If
        If bShowMessage Then MsgBox(sMessage, MsgBoxStyle.Exclamation, "FenreRel - Registration Failed")
        Return False
    End Function

End Module
