' STAND-IN for Chilkat's .NET Zip component (ChilkatDotNet), which cannot be had from the
' package registry here. It holds only the members the builder calls. UnlockComponent is a
' licence check and always refuses. WriteExe writes a self-extracting program for this platform:
' a shell header that unpacks the zip appended to it (written with SharpZipLib) into a fresh
' ckz_ folder under the temp folder and runs AutoRun there with mono.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace Global.Chilkat
    Public Class Zip
        Implements IDisposable

        Private aFiles As New List(Of String)

        ''' <summary>The file run from the unpacked folder, and the arguments it gets.</summary>
        Public Property AutoRun As String = ""
        Public Property AutoRunParams As String = ""
        Public Property LastErrorText As String = ""

        ''' <summary>The licence unlock. This stand-in never unlocks: it always returns False.</summary>
        Public Function UnlockComponent(ByVal sUnlockCode As String) As Boolean
            LastErrorText = "This component is not unlocked."
            Return False
        End Function

        ''' <summary>Starts a new, empty archive.</summary>
        Public Function NewZip(ByVal sZipPath As String) As Boolean
            aFiles.Clear()
            Return True
        End Function

        ''' <summary>Adds one file, stored under its name alone.</summary>
        Public Function AppendOneFileOrDir(ByVal sPath As String, ByVal bSaveExtraPath As Boolean) As Boolean
            If Not File.Exists(sPath) Then
                LastErrorText = "File not found: " & sPath
                Return False
            End If
            aFiles.Add(sPath)
            Return True
        End Function

        Public Function WriteExe(ByVal sExePath As String) As Boolean
            Try
                Dim sHeader As String = "#!/bin/sh" & vbLf & _
                    "# Self-contained quiz: unpacks into a fresh ckz_ folder and runs it with mono." & vbLf & _
                    "d=$(mktemp -d ""${TMPDIR:-/tmp}/ckz_XXXXXX"") || exit 1" & vbLf & _
                    "unzip -qo ""$0"" -d ""$d"" 2>/dev/null" & vbLf & _
                    "[ -f ""$d/" & AutoRun & """ ] || { echo ""Unable to unpack the quiz."" >&2; exit 1; }" & vbLf & _
                    "cd ""$d"" && MONO_IOMAP=all exec mono ""./" & AutoRun & """ " & AutoRunParams & vbLf & _
                    "exit 1" & vbLf
                Using oOut As New FileStream(sExePath, FileMode.Create)
                    Dim aHeader() As Byte = System.Text.Encoding.ASCII.GetBytes(sHeader)
                    oOut.Write(aHeader, 0, aHeader.Length)
                    Using oZip As New ZipOutputStream(oOut)
                        For Each sFile As String In aFiles
                            oZip.PutNextEntry(New ZipEntry(Path.GetFileName(sFile)))
                            Using oIn As FileStream = File.OpenRead(sFile)
                                oIn.CopyTo(oZip)
                            End Using
                            oZip.CloseEntry()
                        Next
                    End Using
                End Using
                Process.Start("chmod", "+x """ & sExePath & """").WaitForExit()
                Return True
            Catch ex As Exception
                LastErrorText = ex.Message
                Return False
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            aFiles.Clear()
        End Sub
    End Class
End Namespace
