' The modules hold shared state (the WinAMP handle, the text box list), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class JimbosglobalTests
    <Fact>
    Public Sub HHMMSS_ShowsHoursOnlyWhenNonZeroAndNeverPadsTheLeadingField()
        Assert.Equal("1:02:05", HHMMSS(3725))
        Assert.Equal("2:05", HHMMSS(125))
        Assert.Equal("0:45", HHMMSS(45))
    End Sub
End Class
