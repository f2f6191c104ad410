Imports System.Data.SqlClient

''' <summary>
''' Job 9: gauge defaults read from the SQL Server stand-in that tests/run starts on port 14330.
''' </summary>
Public Class DatabaseTests
    Private Const StandIn As String = "Data Source=127.0.0.1,14330; Initial Catalog=RMA2000SQLA; User ID=rs485; Password=rs485; Connect Timeout=10"

    Public Sub New()
        Global.rs485.My.MySettings.Default("RMAConnectionString") = StandIn
    End Sub

    <Fact>
    Public Sub GaugeDefaultsComeFromTheirTables()
        Assert.Equal("BAR", PGRangeTypeValues(2))
        Assert.Equal("INHG", PGRangeTypeValues(5))
        Assert.Equal(150, PGDefaultValue(1))
        Assert.Equal(2000, PGDefaultValue(4))
        Assert.Equal("0.1", PGaccuracyValue(2))
        Assert.Equal("0.05", PGaccuracyValue(3))
    End Sub

    <Fact>
    Public Sub AnIdWithNoRowGivesTheFallback()
        Assert.Equal("PSI", PGRangeTypeValues(9))
        Assert.Equal(300, PGDefaultValue(9))
        Assert.Equal("0.25", PGaccuracyValue(9))
    End Sub

    <Fact>
    Public Sub ADefaultThatOverflowsAShortGivesTheFallback()
        Assert.Equal(300, PGDefaultValue(7))
    End Sub

    <Fact>
    Public Sub AServerThatIsNotRunningThrowsToTheCaller()
        Global.rs485.My.MySettings.Default("RMAConnectionString") = StandIn.Replace("14330", "14339")
        Assert.Throws(Of SqlException)(Function() PGDefaultValue(1))
    End Sub
End Class
