''' <summary>
''' Tests run on the desktop of the user32 and winamp stand-ins, whose folder stubs/desktop.sh names in
''' USER32_DESKTOP. Each test starts from an empty desktop, with no WinAMP handle.
''' </summary>
Public MustInherit Class DesktopTest
    Protected ReadOnly Folder As String = Environ("USER32_DESKTOP")

    Protected Sub New()
        ChDir(Folder) ' WinAMP's fixed path is laid relative to the desktop folder
        For Each name As String In {"windows", "winamp", "messages"}
            File.Delete(Path.Combine(Folder, name))
        Next
        hWndWinAMP = 0
    End Sub

    ''' <summary>Starts WinAMP, adds a track of each given length (in seconds) and finds its window.</summary>
    Protected Function StartWinAMP(ParamArray seconds() As Integer) As String()
        Assert.True(WinAMP_Start())
        WaitUntil(Function() File.Exists(Path.Combine(Folder, "winamp")))
        Dim tracks(seconds.Length - 1) As String
        For i As Integer = 0 To seconds.Length - 1
            tracks(i) = Path.Combine(Folder, "Track " & i + 1 & ".mp3")
            File.WriteAllBytes(tracks(i), New Byte(seconds(i) * 16000 - 1) {}) ' 128 kbit/s
            Assert.True(WinAMP_OpenFile(tracks(i)))
            WaitUntil(Function() File.ReadAllText(Path.Combine(Folder, "winamp")).Contains(tracks(i)))
        Next
        Assert.True(WinAMP_FindWindow())
        Return tracks
    End Function

    ''' <summary>Waits for what Shell started in the background, for ten seconds at the most.</summary>
    Protected Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until condition()
            Assert.True(Now < deadline, "timed out")
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The messages sent to WinAMP's window, each as "MSG WPARAM LPARAM".</summary>
    Protected Function Sent() As String()
        Dim log As String = Path.Combine(Folder, "messages")
        Return If(File.Exists(log), File.ReadAllLines(log), New String() {})
    End Function
End Class
