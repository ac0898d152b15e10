Module modMain
    ''' <summary>
    ''' Finds WinAMP, then runs the typed commands, one a line, until "quit" or the end of input.
    ''' </summary>
    Sub Main()
        If WinAMP_FindWindow() Then Console.WriteLine("WinAMP found") Else Console.WriteLine("WinAMP not found")
        Dim line As String = Console.ReadLine()
        Do Until line Is Nothing OrElse line = "quit"
            Dim words() As String = Split(line, " ", 3)
            ReDim Preserve words(2)
            Dim arg As String = Mid(line, Len(words(0)) + 2) ' everything after the command
            Select Case words(0)
                Case "find" : Console.WriteLine(WinAMP_FindWindow())
                Case "start" : Console.WriteLine(WinAMP_Start())
                Case "open" : Console.WriteLine(WinAMP_OpenFile(arg))
                Case "play" : WinAMP_SendCommandMessage(WA_PLAY)
                Case "pause" : WinAMP_SendCommandMessage(WA_PAUSE)
                Case "stop" : WinAMP_SendCommandMessage(WA_STOP)
                Case "next" : WinAMP_SendCommandMessage(WA_NEXTTRACK)
                Case "previous" : WinAMP_SendCommandMessage(WA_PREVTRACK)
                Case "command" : WinAMP_SendCommandMessage(Val(arg))
                Case "status" : Console.WriteLine(WinAMP_GetStatus())
                Case "song" : Console.WriteLine(getWinampSong())
                Case "position" : Console.WriteLine(HHMMSS(WinAMP_GetTrackPosition()))
                Case "length" : Console.WriteLine(HHMMSS(WinAMP_GetTrackLength()))
                Case "seek" : WinAMP_SeekToPosition(Val(arg))
                Case "volume" : WinAMP_SetVolume(Val(arg))
                Case "balance" : WinAMP_SetBalance(Val(arg))
                Case "eq"
                    If words(2) <> "" Then WinAMP_SetEQValue(Val(words(1)), Val(words(2)))
                    Console.WriteLine(WinAMP_GetEQValue(Val(words(1))))
                Case "preamp"
                    If arg <> "" Then WinAMP_SetPreAmpValue(Val(arg))
                    Console.WriteLine(WinAMP_GetPreAmpValue())
                Case "clear" : WinAMP_ClearPlaylist()
                Case "version" : Console.WriteLine(WinAMP_GetVersion())
                Case "parse"
                    ParseWindowControls(arg)
                    For Each text As String In TextBoxStrings
                        Console.WriteLine(text)
                    Next
                Case Else
                    Console.WriteLine("Commands: find, start, open FILE, play, pause, stop, next, previous, command ID, status, song, position, length, seek SECONDS, volume 0..255, balance -127..127, eq BAND [VALUE], preamp [VALUE], clear, version, parse TITLE, quit")
            End Select
            line = Console.ReadLine()
        Loop
    End Sub
End Module
