Public Class WinAMPControlTests
    Inherits DesktopTest

    <Fact>
    Public Sub Find_WithoutWinAMPFailsAndLeavesEveryRoutineIdle()
        Assert.False(WinAMP_FindWindow())
        Assert.Null(WinAMP_GetStatus())
        WinAMP_SendCommandMessage(WA_PLAY)
        Assert.Empty(Sent())
    End Sub

    <Fact>
    Public Sub Start_ThenFindSucceeds()
        Assert.True(WinAMP_Start())
        WaitUntil(Function() WinAMP_FindWindow())
        Assert.Equal("STOPPED", WinAMP_GetStatus())
    End Sub

    <Fact>
    Public Sub OpenFile_AddsTheFileToThePlaylist()
        Dim tracks() As String = StartWinAMP(5, 5)
        Assert.Equal(tracks, File.ReadAllLines(Path.Combine(Folder, "winamp")).Skip(1))
    End Sub

    <Fact>
    Public Sub Commands_MoveStatusAndTitle()
        StartWinAMP(5, 5)
        Assert.Equal("STOPPED", WinAMP_GetStatus())
        WinAMP_SendCommandMessage(WA_PLAY)
        Assert.Equal("PLAYING", WinAMP_GetStatus())
        WinAMP_SendCommandMessage(WA_PAUSE)
        Assert.Equal("PAUSED", WinAMP_GetStatus())
        WinAMP_SendCommandMessage(WA_PAUSE)
        Assert.Equal("PLAYING", WinAMP_GetStatus())
        WinAMP_SendCommandMessage(WA_NEXTTRACK)
        Assert.Equal("Track 2", getWinampSong())
        WinAMP_SendCommandMessage(WA_PREVTRACK)
        Assert.Equal("Track 1", getWinampSong())
        WinAMP_SendCommandMessage(WA_STOP)
        Assert.Equal("STOPPED", WinAMP_GetStatus())
    End Sub

    <Fact>
    Public Sub Song_IsTheTitleWithoutWinamp()
        StartWinAMP(5)
        Assert.Equal("Track 1", getWinampSong())
    End Sub

    <Fact>
    Public Sub Seek_MovesThePositionWithinTheTrackOnly()
        StartWinAMP(120)
        WinAMP_SendCommandMessage(WA_PLAY)
        WinAMP_SeekToPosition(90)
        Assert.Equal(90, WinAMP_GetTrackPosition())
        WinAMP_SeekToPosition(121)
        Assert.DoesNotContain("1024 121000 106", Sent())
        Assert.Equal("1:30", HHMMSS(WinAMP_GetTrackPosition()))
    End Sub

    <Fact>
    Public Sub Length_IsTheCurrentTracksLength()
        StartWinAMP(200)
        Assert.Equal("3:20", HHMMSS(WinAMP_GetTrackLength()))
    End Sub

    <Fact>
    Public Sub Volume_InRangeArrivesAndOutOfRangeSendsNothing()
        StartWinAMP()
        WinAMP_SetVolume(200)
        WinAMP_SetVolume(256)
        Assert.Contains("1024 200 122", Sent())
        Assert.DoesNotContain("1024 256 122", Sent())
    End Sub

    <Fact>
    Public Sub Balance_NegativeArrivesWrappedIntoTheByte()
        StartWinAMP()
        WinAMP_SetBalance(-1)
        Assert.Contains("1024 254 123", Sent())
    End Sub

    <Fact>
    Public Sub EQ_SetsAndReadsABandAndRejectsWhatIsOutOfRange()
        StartWinAMP()
        WinAMP_SetEQValue(3, 40)
        Assert.Equal(40, WinAMP_GetEQValue(3))
        Assert.Equal(-1, WinAMP_GetEQValue(10))
        WinAMP_SetEQValue(3, 64)
        Assert.DoesNotContain("1024 64 128", Sent())
        Assert.Equal(40, WinAMP_GetEQValue(3))
    End Sub

    <Fact>
    Public Sub PreAmp_SetsAndReads()
        StartWinAMP()
        WinAMP_SetPreAmpValue(20)
        Assert.Equal(20, WinAMP_GetPreAmpValue())
    End Sub

    <Fact>
    Public Sub ClearPlaylist_LeavesNoTrack()
        StartWinAMP(5)
        WinAMP_SendCommandMessage(WA_PLAY)
        WinAMP_ClearPlaylist()
        Assert.Equal("STOPPED", WinAMP_GetStatus())
        Assert.Equal(-1, WinAMP_GetTrackLength())
    End Sub

    <Fact>
    Public Sub Version_ReadsMainAndMinorFromTheirBytes()
        StartWinAMP()
        Assert.Equal("5.66", WinAMP_GetVersion())
    End Sub
End Class
