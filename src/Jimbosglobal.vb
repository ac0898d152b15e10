Module Jimbosglobal
    'Variables
    Public Const myPath2Winamp As String = "C:\Program Files (x86)\Winamp\winamp.exe"
    Public Scrolling As Boolean
    Public TrackPos As Integer
    Public startingup As Boolean
    Public Const Artists_Tablename = "ArtistNames"
    Public Const Users_Tablename = "Users"
    Public Const Albums_Tablename = "Albums"
    Public Const Songs_Tablename = "SongTitles"
    Public ErrorMessage As String
    Public SerialPort As Integer
    ''' <summary>
    ''' Hours appear only when nonzero, and the leading field is never padded, so 125 gives "2:05"
    ''' and 45 gives "0:45".
    ''' </summary>
    Public Function HHMMSS(ByRef seconds As Integer) As String
        Dim local_hours As Integer
        Dim local_minutes As Integer
        Dim local_seconds As Integer

        Dim local_string_minutes As String
        Dim local_string_seconds As String

        local_hours = seconds \ 3600
        local_minutes = seconds \ 60 - local_hours * 60
        ' Seconds are what remains after whole hours and minutes; 3725 gives 1 hour, 2 minutes and
        ' 5 seconds, shown as "1:02:05".
        local_seconds = seconds - (local_hours * 60 + local_minutes) * 60

        local_string_minutes = Right("00" & CStr(local_minutes), 2)
        local_string_seconds = Right("00" & CStr(local_seconds), 2)

        If local_hours > 0 Then
            HHMMSS = CStr(local_hours) & ":" & local_string_minutes & ":" & local_string_seconds
        Else
            If local_minutes > 0 Then
                HHMMSS = CStr(local_minutes) & ":" & local_string_seconds
            Else
                HHMMSS = "0:" & local_string_seconds
            End If

        End If
    End Function
End Module
