Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Security.Cryptography

''' <summary>
''' Quiz package files as both programs read and write them: the settings file (IniFile) and the
''' text encoding of packages and passwords (Encoder). This one file is compiled into the builder
''' and the player, so both always agree on the format.
''' </summary>
Namespace Global
    Public Module modXML

        ' Marks an encoded package text; both loaders test for exactly this prefix.
        Public Const sPackagePrefix As String = "~ezqt103~~"
        ' The fixed phrase the AES key and IV are made from, so the same text always gives the
        ' same output.
        Private Const sKeyPhrase As String = "FenreRel Quiz Package Key"

        ''' <summary>
        ''' Encodes (bDecode False) or decodes text. The bytes (UTF-16 when bUnicode, else the system
        ''' code page) are enciphered with AES when bAES, else with the older plain XOR method, and
        ''' written as hex digits. bPackage adds or drops the package prefix. Text that cannot be
        ''' decoded this way comes back unchanged. iKey is kept for the callers, which pass 0.
        ''' </summary>
        Public Function Encoder(ByVal sText As String, ByVal bDecode As Boolean, ByVal iKey As Integer, ByVal bUnicode As Boolean, ByVal bAES As Boolean, ByVal bPackage As Boolean) As String
            Dim oEncoding As Encoding = IIf(bUnicode, New UnicodeEncoding(False, False, True), Encoding.Default)
            Try
                If bDecode = False Then
                    Dim aBytes() As Byte = oEncoding.GetBytes(sText)
                    aBytes = IIf(bAES, AESCipher(aBytes, True), PlainCipher(aBytes))
                    Dim sHex As New StringBuilder(aBytes.Length * 2)
                    For Each b As Byte In aBytes
                        sHex.Append(b.ToString("x2"))
                    Next
                    Return IIf(bPackage, sPackagePrefix, "") & sHex.ToString()
                End If

                Dim sData As String = Trim(sText)
                If bPackage And sData.StartsWith(sPackagePrefix) Then sData = sData.Substring(Len(sPackagePrefix))
                If Len(sData) = 0 Or Len(sData) Mod 2 <> 0 Then Return sText
                Dim aData(Len(sData) / 2 - 1) As Byte
                For i As Integer = 0 To aData.Length - 1
                    aData(i) = Convert.ToByte(sData.Substring(i * 2, 2), 16)
                Next
                aData = IIf(bAES, AESCipher(aData, False), PlainCipher(aData))
                Return oEncoding.GetString(aData)
            Catch ex As Exception
                ' Not hex, wrong method or wrong text encoding: the caller gets the text back.
                Return sText
            End Try
        End Function

        Private Function AESCipher(ByVal aBytes() As Byte, ByVal bEncrypt As Boolean) As Byte()
            Using oAES As Aes = Aes.Create()
                oAES.Key = New SHA256Managed().ComputeHash(Encoding.UTF8.GetBytes(sKeyPhrase))
                oAES.IV = New MD5CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(sKeyPhrase))
                Dim oTransform As ICryptoTransform = IIf(bEncrypt, oAES.CreateEncryptor(), oAES.CreateDecryptor())
                Return oTransform.TransformFinalBlock(aBytes, 0, aBytes.Length)
            End Using
        End Function

        ' The older method: each byte XOR-ed with the key phrase, which undoes itself.
        Private Function PlainCipher(ByVal aBytes() As Byte) As Byte()
            Dim aKey() As Byte = Encoding.ASCII.GetBytes(sKeyPhrase)
            Dim aOut(aBytes.Length - 1) As Byte
            For i As Integer = 0 To aBytes.Length - 1
                aOut(i) = aBytes(i) Xor aKey(i Mod aKey.Length)
            Next
            Return aOut
        End Function

        ''' <summary>
        ''' A settings file of sections and keys. It writes the XML layout
        ''' (&lt;sections&gt;&lt;section name=""&gt;&lt;item key="" value="" /&gt;) and reads that layout
        ''' or the older plain INI layout ([section] and key=value lines).
        ''' </summary>
        Public Class IniFile
            Private sFileName As String

            Public Sub New(ByVal sFileName As String)
                Me.sFileName = sFileName
            End Sub

            Public Function GetString(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
                Try
                    If Not File.Exists(sFileName) Then Return sDefault
                    Dim sContent As String = File.ReadAllText(sFileName)
                    If sContent.TrimStart().StartsWith("<") Then
                        Dim oItem As XmlElement = FindItem(LoadXml(), sSection, sKey, False)
                        If oItem Is Nothing Then Return sDefault
                        Return oItem.GetAttribute("value")
                    End If
                    ' The older INI layout: the first matching key of the section wins.
                    Dim sCurrent As String = ""
                    For Each sLine As String In Split(Replace(sContent, vbCr, ""), vbLf)
                        Dim sTrimmed As String = Trim(sLine)
                        If sTrimmed.StartsWith("[") And sTrimmed.EndsWith("]") Then
                            sCurrent = sTrimmed.Substring(1, Len(sTrimmed) - 2)
                        ElseIf InStr(sTrimmed, "=") > 0 And String.Compare(sCurrent, sSection, True) = 0 Then
                            If String.Compare(Trim(Split(sTrimmed, "=")(0)), sKey, True) = 0 Then
                                Return Mid(sTrimmed, InStr(sTrimmed, "=") + 1)
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
                Return sDefault
            End Function

            ''' <summary>
            ''' Saves at once, so the file can be read right after each call.
            ''' </summary>
            Public Sub WriteString(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
                Dim oDoc As XmlDocument = LoadXml()
                FindItem(oDoc, sSection, sKey, True).SetAttribute("value", sValue)
                oDoc.Save(sFileName)
            End Sub

            Private Function LoadXml() As XmlDocument
                Dim oDoc As New XmlDocument
                If File.Exists(sFileName) AndAlso New FileInfo(sFileName).Length > 0 Then
                    oDoc.Load(sFileName)
                Else
                    oDoc.AppendChild(oDoc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
                    oDoc.AppendChild(oDoc.CreateElement("sections"))
                End If
                Return oDoc
            End Function

            Private Function FindItem(ByVal oDoc As XmlDocument, ByVal sSection As String, ByVal sKey As String, ByVal bCreate As Boolean) As XmlElement
                Dim oSection As XmlElement = Nothing
                For Each oNode As XmlElement In oDoc.DocumentElement.SelectNodes("section")
                    If String.Compare(oNode.GetAttribute("name"), sSection, True) = 0 Then oSection = oNode
                Next
                If oSection Is Nothing Then
                    If Not bCreate Then Return Nothing
                    oSection = oDoc.DocumentElement.AppendChild(oDoc.CreateElement("section"))
                    oSection.SetAttribute("name", sSection)
                End If
                For Each oNode As XmlElement In oSection.SelectNodes("item")
                    If String.Compare(oNode.GetAttribute("key"), sKey, True) = 0 Then Return oNode
                Next
                If Not bCreate Then Return Nothing
                Dim oItem As XmlElement = oSection.AppendChild(oDoc.CreateElement("item"))
                oItem.SetAttribute("key", sKey)
                Return oItem
            End Function
        End Class

    End Module
End Namespace
