Imports System.Diagnostics
Imports System.IO

''' <summary>
''' The program as a user starts it, under the X display in DISPLAY; windows are found and
''' answered with xdotool.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Runs the built program under mono with MONO_REGISTRY_PATH set, so the registry key the
    ''' startup check looks for is read from the given directory; UseShellExecute must be False for
    ''' the environment variable to be passed.
    ''' </summary>
    Private Shared Function Start(ByVal registry As String) As Process
        Dim exe As String = GetType(Global.StormWISE.StormWISE).Assembly.Location
        Dim info As New ProcessStartInfo("mono", """" & exe & """")
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = registry
        Return Process.Start(info)
    End Function

    Private Shared Function Windows(ByVal title As String) As String
        ' The name is anchored with ^ and $, so "StormWISE" does not also match "StormWISE ERROR";
        ' the output holds one window id per line, or nothing.
        Dim info As New ProcessStartInfo("xdotool", "search --onlyvisible --name ""^" & title & "$""")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using search As Process = Process.Start(info)
            Dim found As String = search.StandardOutput.ReadToEnd().Trim()
            search.WaitForExit()
            Return found
        End Using
    End Function

    Private Shared Function WaitFor(ByVal title As String) As String
        ' Tries 60 times at 500 ms, about thirty seconds, then gives up with "".
        For i As Integer = 1 To 60
            Dim found As String = Windows(title)
            If found <> "" Then Return found
            Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    <Fact>
    Public Sub WithTheStandInRegistrationTheSplashGoesAndTheMainWindowStays()
        Dim registry As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StartTests).Assembly.Location), "../../../../../stubs/registry"))
        Using program As Process = Start(registry)
            Try
                Assert.NotEqual("", WaitFor("StormWISE"))
                ' Seven seconds outlasts the five-second splash timer, so only the main window
                ' should remain.
                Threading.Thread.Sleep(7000)
                ' The splash (also titled StormWISE) is gone after five seconds; the main window stays.
                Assert.Equal(1, Windows("StormWISE").Split(CChar(vbLf)).Length)
                Assert.Equal("", Windows("StormWISE ERROR"))
                Assert.False(program.HasExited)
            Finally
                ' Killing in Finally ends the still-running program even when an assertion fails.
                program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheRegistrationTheMessageShowsAndTheProgramExits()
        ' A new empty directory gives a registry with no MapWinGIS.Field key, so startup shows its
        ' error box.
        Dim registry As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(registry)
        Using program As Process = Start(registry)
            Dim box As String = WaitFor("StormWISE ERROR")
            Assert.NotEqual("", box)
            ' Return closes the focused box, after which startup calls Environment.Exit; the
            ' program gets 20 seconds to end.
            Process.Start("xdotool", "windowfocus --sync " & box & " key Return").WaitForExit()
            Assert.True(program.WaitForExit(20000))
            Assert.Equal("", Windows("StormWISE"))
        End Using
    End Sub
End Class
