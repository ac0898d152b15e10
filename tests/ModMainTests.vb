Public Class ModMainTests
    Inherits DesktopTest

    <Fact>
    Public Sub Main_FindsWinAMPThenRunsTypedCommandsUntilQuit()
        StartWinAMP(125)
        hWndWinAMP = 0
        Dim output As New StringWriter()
        Dim standardOutput As TextWriter = Console.Out
        Console.SetIn(New StringReader("play" & vbLf & "status" & vbLf & "length" & vbLf & "eq 3 40" & vbLf & "help" & vbLf & "quit" & vbLf & "stop" & vbLf))
        Console.SetOut(output)
        Try
            Main()
        Finally
            Console.SetOut(standardOutput)
        End Try
        Dim lines() As String = Split(output.ToString().TrimEnd(), Environment.NewLine)
        Assert.Equal({"WinAMP found", "PLAYING", "2:05", "40"}, lines.Take(4))
        Assert.StartsWith("Commands:", lines(4))
        Assert.Equal(5, lines.Length)
        Assert.Equal("PLAYING", WinAMP_GetStatus())
    End Sub
End Class
