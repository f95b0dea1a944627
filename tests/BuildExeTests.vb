''' <summary>
''' Build EXE: a self-contained executable quiz holding the player and the package.
''' </summary>
Public Class BuildExeTests

    ''' <summary>Runs sFile with sh in the folder sTemp as its temp folder, and returns the process.</summary>
    Private Function RunExe(ByVal sFile As String, ByVal sTemp As String) As Process
        ' Runs the file through sh, so its executable bit does not matter. TMPDIR steers the
        ' header's mktemp, so the ckz_ folder is made under sTemp.
        Dim oInfo As New ProcessStartInfo("sh", """" & sFile & """") With {.UseShellExecute = False}
        oInfo.EnvironmentVariables("TMPDIR") = sTemp
        Return Process.Start(oInfo)
    End Function

    ''' <summary>The command line of the player that a ckz_ folder under sTemp runs, once it has run a while.</summary>
    Private Function PlayerCommandLine(ByVal sTemp As String) As String
        ' Polls up to 100 times, 200 ms apart, which gives the player about 20 seconds plus scan
        ' time to appear.
        For i As Integer = 1 To 100
            ' Only works where /proc exists; a process that ends mid-scan or has unreadable files
            ' throws and is skipped by the empty Catch.
            For Each sProc As String In Directory.GetDirectories("/proc")
                Try
                    Dim sLine As String = File.ReadAllText(Path.Combine(sProc, "cmdline")).Replace(vbNullChar, " ")
                    ' cmdline separates arguments with null characters, shown here as spaces. A
                    ' command line that names sTemp is passed over, which leaves the player
                    ' started by its relative ./ path inside the unpacked folder. The environ
                    ' check ties it to this test's TMPDIR.
                    If sLine.Contains("FenreRel1.exe") AndAlso sLine.Contains(sTemp) = False AndAlso File.ReadAllText(Path.Combine(sProc, "environ")).Contains("TMPDIR=" & sTemp) Then
                        ' A player that could not start would be gone within these seconds.
                        Dim oPlayer As Process = Process.GetProcessById(CInt(Path.GetFileName(sProc)))
                        ' A player that failed to start would be gone after 4 seconds; "exited"
                        ' then fails the caller's Contains check. A live player is killed so it
                        ' does not outlive the test.
                        Threading.Thread.Sleep(4000)
                        If oPlayer.HasExited Then Return "exited"
                        oPlayer.Kill()
                        Return sLine
                    End If
                Catch ex As Exception
                End Try
            Next
            Threading.Thread.Sleep(200)
        Next
        ' An empty string means no player showed up in time, and the caller's assertion fails.
        Return ""
    End Function

    <Fact>
    Public Sub BuildExeFromTheMenuWritesAnExeThatRunsThePlayerOnTheQuiz()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   Dim sFolder As String = TempFolder()
                   frm.LoadQuestions(WritePackage(frm, Path.Combine(sFolder, "capitals.ezqt")))
                   ' The save dialog opened by the build takes this path as its answer.
                   Ui.Answers.Enqueue(Path.Combine(sFolder, "capitals.exe"))
                   frm.mnuBuildEXE.PerformClick()
                   Assert.Contains("The Self-Contained Executable Quiz has been built!", Ui.Shown.Last())
                   ' The build remembers the folder it wrote to under LastPathBuild.
                   Assert.Equal(sFolder, GetSetting("Jane Sample\FenreRel", "Settings", "LastPathBuild", ""))

                   Using oExe As Process = RunExe(Path.Combine(sFolder, "capitals.exe"), sFolder)
                       Dim sLine As String = PlayerCommandLine(sFolder)
                       ' Matches the header's exec line: the relative player name, then
                       ' AutoRunParams, which here is the package name followed by -/sceq/-.
                       Assert.Contains("./FenreRel1.exe capitals.ezqt-/sceq/-", sLine)
                   End Using
                   ' The player unpacks the quiz it opened into the temp folder.
                   Assert.NotEmpty(Directory.GetFiles(sFolder, "eztester.eztest", SearchOption.AllDirectories))
                   ' Single also asserts that exactly one ckz_ folder was made, so the exe
                   ' unpacked once, into the TMPDIR it was given.
                   Dim sUnpacked As String = Directory.GetDirectories(sFolder, "ckz_*").Single()
                   Assert.True(File.Exists(Path.Combine(sUnpacked, "capitals.ezqt")))
                   Assert.True(File.Exists(Path.Combine(sUnpacked, "ICSharpCode.SharpZipLib.dll")))
               End Sub)
    End Sub

    <Fact>
    Public Sub TheCsceqSwitchBuildsTheExeBesideThePackageAndCloses()
        Ui.Run(Sub()
                   Dim frm As WelsaTia.frmMain = NewBuilder()
                   TypeQuiz(frm)
                   Dim sFolder As String = TempFolder()
                   Dim sFile As String = WritePackage(frm, Path.Combine(sFolder, "my quiz.ezqt"))
                   ' Runs the builder as its own process with the package path and /csceq, with no
                   ' queued answers. It must exit within 60 seconds and leave an exe named after
                   ' the package beside it. The space in the name checks the quoting.
                   Dim oInfo As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WelsaTia.exe") & """ """ & sFile & """ /csceq") With {.UseShellExecute = False}
                   Using oBuilder As Process = Process.Start(oInfo)
                       Assert.True(oBuilder.WaitForExit(60000))
                   End Using
                   Assert.True(File.Exists(Path.Combine(sFolder, "my quiz.exe")))
               End Sub)
    End Sub

End Class
