Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Every routine here does nothing, or returns its default, while hWndWinAMP is zero, so
''' WinAMP_FindWindow must run first to store the handle.
''' </summary>
Module WinAMP_Control
#Region "Declarations & Prototypes"
    ' Make view
    Public hWndWinAMP As Integer

    ' Used for all WinAMP commands so that we don't have to hard code numbers through the source code
    'WinAMP_Control_cmds.txt text file shows the hard coded version which was found on www.winamp.com in the SDK section

    Public Const WM_COMMAND As Short = &H111S
    Public Const WM_USER As Short = &H400S
    ''' <summary>
    ''' Holds one double-quote character, used to wrap the file path in WinAMP_OpenFile.
    ''' </summary>
    Public Const vbQuote = """" 'Double Quote

    ''' <summary>
    ''' These ids are sent through WinAMP_SendCommandMessage as WM_COMMAND, not as WM_USER requests.
    ''' </summary>
    Public Const WA_PREVTRACK As Integer = 40044 '= Previous Track [Like pressing Z]
    Public Const WA_NEXTTRACK As Integer = 40048 '= Next Track [Like pressing B]
    Public Const WA_PLAY As Integer = 40045 '= Play [Like pressing C]
    Public Const WA_PAUSE As Integer = 40046 '= Pause
    Public Const WA_STOP As Integer = 40047 '= Stop
    Public Const WA_FADEOUTSTOP As Integer = 40147 '= Fade-out and stop
    Public Const WA_STOPAFTERTRACK As Integer = 40157 '= Stop after current track
    Public Const WA_FASTFORWARD As Integer = 40148 '= Fast-forward
    Public Const WA_FASTREWIND As Integer = 40144 '= Fast-rewind
    Public Const WA_PLAYLISTHOME As Integer = 40154 '= Go to playlist window beginning
    Public Const WA_PLAYLISTEND As Integer = 40158 '= Go to playlist window end
    Public Const WA_DIALOGOPENFILE As Integer = 40029 '= Open file dialog
    Public Const WA_DIALOGOPENURL As Integer = 40155 '= Open URL dialog
    Public Const WA_DIALOGFILEINFO As Integer = 40188 '= Open file info dialog
    Public Const WA_TIMEDISPLAYELAPSED As Integer = 40037 '= Set time display mode to elapsed
    Public Const WA_TIMEDISPLAYREMAINING As Integer = 40038 '= Set time display mode to remaining
    Public Const WA_TOGGLEPREFERENCES As Integer = 40012 '= Show preferences dialog
    Public Const WA_DIALOGVISUALOPTIONS As Integer = 40190 '= Show visualizion options dialog
    Public Const WA_DIALOGVISUALPLUGINOPTIONS As Integer = 40191 '= Show visualizion plug-in options dialog
    Public Const WA_STARTVISUALPLUGIN As Integer = 40192 '= Start visualization (Windows only)
    Public Const WA_TOGGLEABOUT As Integer = 40041 '= Show about box
    Public Const WA_TOGGLEAUTOSCROLL As Integer = 40189 '= Toggle song title scrolling
    Public Const WA_TOGGLEALWAYSONTOP As Integer = 40019 '= Toggle always on top
    Public Const WA_TOGGLEWINDOWSHADE As Integer = 40064 '= Toggle main window shade
    Public Const WA_TOGGLEPLAYLISTWINDOWSHADE As Integer = 40266 '= Toggle playlist window shade
    Public Const WA_TOGGLEDOUBLESIZE As Integer = 40165 '= Toggle Double Size mode
    Public Const WA_TOGGLEEQ As Integer = 40036 '= Toggle Equalizer
    Public Const WA_TOGGLEPLAYLIST As Integer = 40040 '= Toggle Playlist Editor
    Public Const WA_TOGGLEMAINWINDOW As Integer = 40258 '= Toggle main window
    Public Const WA_TOGGLEMINIBROWSER As Integer = 40298 '= Toggle minibrowser
    Public Const WA_TOGGLEEASYMOVE As Integer = 40186 '= Toggle easy move
    Public Const WA_VOLUMEUP As Integer = 40058 '= Volume up 1% [Like pressing UP-ARROW]
    Public Const WA_VOLUMEDOWN As Integer = 40059 '= Volume down 1% [Like pressing DOWN-ARROW]
    Public Const WA_TOGGLEREPEAT As Integer = 40022 '= Toggle repeat
    Public Const WA_TOGGLESHUFFLE As Integer = 40023 '= Toggle shuffle
    Public Const WA_DIALOGJUMPTOTIME As Integer = 40193 '= Show jump to time dialog (big on Windows, little on Linux)
    Public Const WA_DIALOGJUMPTOFILE As Integer = 40194 '= Show jump to file dialog (big on Windows, little on Linux)
    Public Const WA_DIALOGSKINSELECTOR As Integer = 40219 '= Show load skin dialog
    Public Const WA_DIALOGCONFIGUREVISUALPLUGIN As Integer = 40221 '= Show visual plug-in configuration dialog
    Public Const WA_RELOADSKIN As Integer = 40291 '= Reload current skin
    Public Const WA_CLOSE As Integer = 40001 '= Close Winamp

    ''' <summary>
    ''' These ids are placed in lParam of a WM_USER message, with the request argument in wParam.
    ''' </summary>
    Public Const WA_GETVERSION As Short = 0 '= Version number where 0x20 => 2.0
    Public Const WA_CLEARPLAYLIST As Short = 101 '= Clear playlist
    Public Const WA_GETSTATUS As Short = 104 '= Status, 1 if playing, 3 if paused, other

    ' values if stopped
    Public Const WA_GETTRACKPOSITION As Short = 105 '= Position in milliseconds
    Public Const WA_GETTRACKLENGTH As Short = 105 '= Length in seconds
    Public Const WA_SEEKTOPOSITION As Short = 106 '= Jump to position (in seconds)
    Public Const WA_SETVOLUME As Short = 122 '= Set volume (0-255)
    Public Const WA_SETBALANCE As Short = 123 '= Set balance (-127 for left channel, 0 for middle, 127 for right)
    Public Const WA_GETEQDATA As Short = 127 '= Get equalizer data
    Public Const WA_SETEQDATA As Short = 128 '= Set equalizer data

#End Region

#Region "WinAMP API Calls"

#Region "Declares"
    ' Used for all FindWindow calls
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer

    ' Used for all SendMessage calls
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer

#End Region

#Region "Set Winamp EQ value"
    Sub WinAMP_SetEQValue(ByRef EQ_Index As Integer, ByRef EQ_Value As Integer)
        ' Function   : WinAMP_SetEQValue
        ' Description: Allows you to set an equalizer value
        ' Options    : EQ_Index (Integer between 0 and 9) = Band number (first band is 0)
        '            : EQ_Value (Integer between 0 and 63) = 0 to -20db, 32 to +0 db and 63 to +12db

        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No
        ' An out-of-range band or value returns before either request is sent.
        If ((EQ_Index < 0) Or (EQ_Index > 9)) Then Exit Sub ' check ranges of EQ_Index parameter
        If ((EQ_Value < 0) Or (EQ_Value > 63)) Then Exit Sub ' Check ranges of EQ_Value parameter

        ' The band index must be selected by the get request before the set request applies the
        ' value, so these two sends must stay in this order.
        SendMessage(hWndWinAMP, WM_USER, EQ_Index, WA_GETEQDATA) ' Get EQ data
        SendMessage(hWndWinAMP, WM_USER, EQ_Value, WA_SETEQDATA) ' Set EQ data

    End Sub

#End Region

#Region "Set Winamp Preamp Value"
    Sub WinAMP_SetPreAmpValue(ByRef PreAmp_Value As Integer)
        ' Function   : WinAMP_SetPreAmpValue
        ' Description: Change the preamp value (actually first EQ slider)
        ' Options    : PreAmp_Value (Integer between 0 and 63) = 0 to -20db, 32 to +0 db and 63 to +12db

        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No
        If ((PreAmp_Value < 0) Or (PreAmp_Value > 63)) Then Exit Sub ' Check ranges of EQ_Value parameter

        ' Index 10 selects the preamp, one past the ten bands 0 to 9, so the set request below
        ' applies to it.
        SendMessage(hWndWinAMP, WM_USER, 10, WA_GETEQDATA) ' Tell winamp to return preamp
        SendMessage(hWndWinAMP, WM_USER, PreAmp_Value, WA_SETEQDATA) ' Send preamp

    End Sub

#End Region

#Region "Clear Winamp Playlist"
    Sub WinAMP_ClearPlaylist()
        ' Function   : WinAMP_ClearPlaylist
        ' Description: Simply clears the winamp playlist

        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No
        SendMessage(hWndWinAMP, WM_USER, 0, WA_CLEARPLAYLIST)

    End Sub

#End Region

#Region "Find Winamp Window"
    ''' <summary>
    ''' Returns True only when a handle is found; a False result also leaves hWndWinAMP at zero,
    ''' which turns every other routine into a no-op.
    ''' </summary>
    Function WinAMP_FindWindow() As Boolean
        ' Function   : WinAMP_FindWindow
        ' Description: Searches for the Winamp window using the Windows API function "FindWindow"
        ' Options    : None
        ' Run this first to get a handle to the winamp main screen (inputting the window class name and searching windows)

        hWndWinAMP = FindWindow("Winamp v1.x", Nothing) ' call winamp windows api; the class name changes depending on version
        ' The found handle stays in hWndWinAMP, which every other routine checks before sending.
        If hWndWinAMP <> 0 Then 'if hWnd is not equal to 0 then we have found a window
            WinAMP_FindWindow = True 'Returns true if found, false if not
        Else 'No window exists
            WinAMP_FindWindow = False 'Returns true if found, false if not
        End If
    End Function

#End Region

#Region "Get Winamp status"
    Function WinAMP_GetStatus() As String
        ' Function   : WinAMP_GetStatus
        ' Description: Gets the winamp status (playing, paused or stopped)
        '              Returns "PLAYING", "PAUSED" or "STOPPED"
        '              IF NOT STARTED OR NOT FOUND THEN RETURNS NOTHING
        ' Options    : None

        Dim tmp_result As Integer 'temporary variable to store the value returned by winamp

        ' With no handle the function returns Nothing, not one of the three status strings.
        If hWndWinAMP = 0 Then 'started up or found winamp? No
            Exit Function 'stop checking
        End If

        ' Here the request id travels in lParam and its argument in wParam; WM_COMMAND requests
        ' carry the id in wParam instead.
        tmp_result = SendMessage(hWndWinAMP, WM_USER, 0, WA_GETSTATUS) 'get winamp status

        Select Case tmp_result 'check to see what status winamp is in

            Case 1 'playing
                WinAMP_GetStatus = "PLAYING" 'tells the user it's playing

            Case 3 'paused
                WinAMP_GetStatus = "PAUSED" ' tells the user that winamp is paused

            Case Else ' stopped, ejected, not loaded or something else
                ' Any code other than 1 or 3 is reported as STOPPED, so callers cannot tell a
                ' stopped player from any other state.
                WinAMP_GetStatus = "STOPPED" 'I know it's probably not stopped but we don't need a message saying it's not open if the user is using stop so we'll combine all others and say stopped

        End Select


    End Function

#End Region

#Region "Get Winamp Track Position"
    Function WinAMP_GetTrackPosition() As Integer
        ' Function   : WinAMP_GetTrackPosition
        ' Description: Gets the current track position (how far in to a track winamp is)
        '              Returns the amount of SECONDS PASSED
        '              IF NOT STARTED OR NOT FOUND THEN RETURNS 0
        ' Options    : None

        Dim tmp_result As Integer 'temporary variable to store the value returned by winamp

        If hWndWinAMP = 0 Then 'started up or found winamp? No
            Exit Function 'stop checking
        End If

        tmp_result = SendMessage(hWndWinAMP, WM_USER, 0, WA_GETTRACKPOSITION) 'get winamp track position
        If tmp_result <> -1 Then
            ' Integer division truncates milliseconds to whole seconds, so 61999 gives 61. A -1
            ' result is passed through unchanged rather than divided.
            WinAMP_GetTrackPosition = tmp_result \ 1000 'convert to seconds and make it a double integer to correct the error
        Else
            WinAMP_GetTrackPosition = -1
        End If

    End Function

#End Region

#Region "Get Winamp EQ value"

    Function WinAMP_GetEQValue(ByRef EQ_Index As Integer) As Integer
        ' Function   : WinAMP_GetEQValue
        ' Description: Returns the winamp equalizer value
        ' Options    : EQ_Index (integer between 0 and 9) = Band number (first band = 0)
        '  IF NOT STARTED OR NOT FOUND THEN RETURNS 0

        If hWndWinAMP = 0 Then 'started up or found winamp? No
            Exit Function 'stop checking
        End If

        ' Check ranges of parameter
        If ((EQ_Index < 0) Or (EQ_Index > 9)) Then
            ' An invalid band gives -1 while a missing handle gives 0, so callers can tell the two
            ' apart.
            WinAMP_GetEQValue = -1 ' return -1 as parameter was invalid
            Exit Function
        End If

        WinAMP_GetEQValue = SendMessage(hWndWinAMP, WM_USER, EQ_Index, WA_GETEQDATA) ' Get EQ data
    End Function

#End Region

#Region "Get Winamp Pre Amp value"

    Function WinAMP_GetPreAmpValue() As Integer
        ' Function   : WinAMP_GetPreAmpValue
        ' Description: Returns winamp pre amp value
        '  IF NOT STARTED OR NOT FOUND THEN RETURNS 0
        ' Options    : None

        If hWndWinAMP = 0 Then 'started up or found winamp? No
            Exit Function 'stop checking
        End If

        WinAMP_GetPreAmpValue = SendMessage(hWndWinAMP, WM_USER, 10, WA_GETEQDATA) 'get winamp current pre amp value
    End Function

#End Region

#Region "Seek to Winamp Track Position"
    Sub WinAMP_SeekToPosition(ByRef PositionInSec As Integer)
        ' Function   : WinAMP_SeekToPosition
        ' Description: Jumps to the specified position in track (in seconds)
        ' Options    : PositionInSec (integer value) = The position in current track to jump to (in seconds)
        '              Does not work if winamp is not not playing a track

        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No
        ' The upper bound comes from a fresh track-length query on every call; if that query
        ' returns -1, every position fails the check and nothing is sent.
        If ((PositionInSec < 0) Or (PositionInSec > WinAMP_GetTrackLength())) Then Exit Sub 'parameter invalid

        ' The seek request takes milliseconds, so 90 seconds is sent as 90000.
        SendMessage(hWndWinAMP, WM_USER, PositionInSec * 1000, WA_SEEKTOPOSITION)

    End Sub

#End Region

#Region "Set Winamp Volume"
    Sub WinAMP_SetVolume(ByRef VolumeValue As Integer)
        ' Function   : WinAMP_SetVolume
        ' Description: Changes the winamp volume (it saves the options to winamp ini file, volume range is 0 - 255)
        ' Allowable range for VolumeValue is 0 to 255
        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No
        ' Out-of-range values are dropped silently; no message is sent and the caller gets no
        ' signal.
        If VolumeValue < 0 Or VolumeValue > 255 Then Exit Sub 'Check range

        SendMessage(hWndWinAMP, WM_USER, VolumeValue, WA_SETVOLUME)

    End Sub

#End Region

#Region "Set Winamp Balance"
    Sub WinAMP_SetBalance(ByRef BalanceValue As Integer)
        ' Function   : WinAMP_SetBalance
        ' Description: Changes the winamp balance (doesn't store to ini file, -127 for left, 0 for middle, 127 for right channel)
        ' Options    : BalanceValue (Integer Between -127 and 127)
        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No
        If BalanceValue < -127 Or BalanceValue > 127 Then Exit Sub 'Check range
        Dim tmp_var As Integer
        If BalanceValue < 0 Then
            ' Negative balances are wrapped into the upper part of the byte range: -1 is sent as
            ' 254 and -127 as 128, while 0 to 127 go unchanged.
            tmp_var = 255 + BalanceValue
        Else
            tmp_var = BalanceValue
        End If

        SendMessage(hWndWinAMP, WM_USER, tmp_var, WA_SETBALANCE)

    End Sub

#End Region

#Region "Get Winamp Track Length"
    Function WinAMP_GetTrackLength() As Integer
        ' Function   : WinAMP_GetTrackLength
        ' Description: Gets the current track length
        '              Returns the amount of SECONDS THE CURRENT TRACK IS
        '              IF NOT STARTED OR NOT FOUND THEN RETURNS 0
        ' Options    : None

        If hWndWinAMP = 0 Then 'started up or found winamp? No
            Exit Function 'stop checking
        End If

        ' Position and length use the same request id; wParam 1 asks for the length in seconds,
        ' while 0 asks for the position in milliseconds.
        WinAMP_GetTrackLength = SendMessage(hWndWinAMP, WM_USER, 1, WA_GETTRACKPOSITION) 'get winamp track length
    End Function

#End Region

#Region "Get Winamp Version"
    Function WinAMP_GetVersion() As String
        ' Function   : WinAMP_GetVersion
        ' Description: Gets the winamp version
        '              Returns the version number as a string or "UNKNOWN"
        '              IF NOT STARTED OR NOT FOUND THEN RETURNS NOTHING
        ' Options    : None

        Dim tmp_result As Integer 'temporary variable to store the value returned by winamp

        If hWndWinAMP = 0 Then 'started up or found winamp? No
            Exit Function 'stop checking
        End If

        ' WA_GETVERSION is zero, so this request carries zero as both its argument and its id.
        tmp_result = SendMessage(hWndWinAMP, WM_USER, WA_GETVERSION, WA_GETVERSION) 'get winamp version
        'the version number is stored in hex with the first number giving the main version ie in version 2.52 it would give 0x20 for the first byte
        'the second byte is the minor version number

        If Len(Hex(tmp_result)) > 3 Then 'This should add a decimal point to versions above 2
            'ie version 2.10 would be 0x2010 so we need to manipulate the string to put a . in it
            WinAMP_GetVersion = Left(Hex(tmp_result), 1) & "." & Mid(Hex(tmp_result), 3, 1) & Right(Hex(tmp_result), Len(Hex(tmp_result)) - 3)
        Else
            WinAMP_GetVersion = "UNKNOWN" 'at a guess we will return unknown if it's an earlier version
        End If

    End Function

#End Region

#Region "Send Winamp command message"
    Sub WinAMP_SendCommandMessage(ByRef CommandMessage As Integer)
        ' Function   : WinAMP_SendCommandMessage
        ' Description: Sends a winamp command that can be found from the winamp website in there SDK section
        '            : the fastest way to find it is to search google on winamp control
        ' Options    : integer value between 40000 and 41000
        '              Allowed values are sotred in the WinAMP variables

        If hWndWinAMP = 0 Then Exit Sub 'started up or found winamp? No

        ' Only the 40000-range command ids belong here, carried in wParam with lParam zero.
        SendMessage(hWndWinAMP, WM_COMMAND, CommandMessage, 0) 'send command

    End Sub

#End Region

#Region "Start Winamp"
    Function WinAMP_Start() As Boolean
        ' Function   : WinAMP_Start
        ' Description: Starts WinAMP (if you set up paths as I did at the start and winamp isn't already loaded)
        If Shell(myPath2Winamp, vbMinimizedNoFocus) <> 0 Then ' starts winamp uses global variable myPath2Winamp
            WinAMP_Start = True 'ran ok
        Else
            WinAMP_Start = False 'shell failed
        End If
    End Function

#End Region

#Region "Open A File - Imports file(s) / adds it to the playlist"
    Function WinAMP_OpenFile(ByRef strFileName As String) As Boolean
        ' Function   : WinAMP_OpenFile
        ' Description: Starts WinAMP (if you set up paths as I did at the start and winamp isn't already loaded)
        ' Read http://forums.winamp.com/showthread.php?t=285997 for more imformation
        ' Options    : strFileName (String) = a string containing a /A and and a command eg ADD "THIS FILE.MP3"
        '            : ADD opens winamp and adds the file to playlist or starts playing
        '            : /P adds the file and plays it (/PLAY is exactly the same)
        '            : /ENQ adds the file to the playlist but not start playing
        ' this is just using the ADD function but you can use the enqueue file option in the WinAMP API but it did'nt work for me
        ' uses the start file command to open and or add the file

        Dim tmp_strFile As String 'temporary variable used to build the commands

        ' Quotes are stripped from the file name before it is wrapped in quotes, so an embedded
        ' quote cannot end the argument early; a"b.mp3 becomes "ab.mp3".
        tmp_strFile = myPath2Winamp & " /ADD " & vbQuote & Replace(strFileName, vbQuote, "") & vbQuote 'joins the path to winamp (global var) and the /ADD command together with our filename that we passed into the sub
        Try
            ' Shell returns the new process id, so zero is treated as failure; exceptions from
            ' Shell are caught below and also reported as False.
            If Shell(tmp_strFile, vbMinimizedNoFocus) <> 0 Then ' ADD the file to winamp and play it (if nothing is already being played)
                WinAMP_OpenFile = True 'everything ran ok
            Else
                WinAMP_OpenFile = False 'shell failed
            End If
        Catch ex As Exception
            WinAMP_OpenFile = False
        End Try

    End Function

#End Region

    Public Function getWinampSong() As String
        ' GetWindowText copies at most 255 characters plus the terminating null into this
        ' 256-character buffer, so longer titles arrive truncated.
        Dim strWindowsHeading As New VB6.FixedLengthString(256)
        If hWndWinAMP = 0 Then Exit Function
        ' The Else branch is reached only for a negative handle value.
        If hWndWinAMP > 0 Then
            GetWindowText(hWndWinAMP, strWindowsHeading.Value, Len(strWindowsHeading.Value))
            ' The title is kept up to the first null, minus the nine characters before it; a
            ' 30-character title yields its first 21 characters.
            getWinampSong = Left(strWindowsHeading.Value, InStr(1, strWindowsHeading.Value, vbNullChar, 1) - 10)
        Else
            getWinampSong = "Winamp Not Found"
        End If
    End Function
#End Region
End Module
