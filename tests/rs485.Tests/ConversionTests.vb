''' <summary>
''' Jobs 10 and 11: the unit and number conversions, and the cubic calibration fit.
''' </summary>
Public Class ConversionTests

    <Fact>
    Public Sub DistancesConvertInEachUnit()
        Assert.Equal(1.5, counttofeet(1500))
        Assert.Equal({2250.0, 187.5, 7.38189, 0.0}, {1, 2, 3, 4}.Select(Function(u) Math.Round(feettounits(u, 2), 5)))
        Assert.Equal({"1000", "3.28", "39.4", "1.000", Nothing}, {0, 1, 2, 3, 4}.Select(Function(u) mmtounits(u, 1000)))
        Assert.Equal({"1234", "12.34", "123.4", "1.234", Nothing}, {0, 1, 2, 3, 4}.Select(Function(u) val2units(u, 1234)))
        Assert.Equal({"12.5", "1250", "125", "12500", Nothing}, {0, 1, 2, 3, 4}.Select(Function(u) units2val(u, 12.5)))
        Assert.Equal({3, 1066, -13, 1500, 0}, {0, 1, 2, 3, 4}.Select(Function(u) unittomm(u, If(u = 2, -0.5, If(u = 3, 1.5, 3.5)))))
    End Sub

    <Fact>
    Public Sub NumbersFormatToTheirDecimalPlaces()
        Assert.Equal({"3", "3.1", "3.14", "3.142", Nothing}, {0, 1, 2, 3, 4}.Select(Function(d) stringformat(3.14159, d)))
        Assert.Equal({"1234", "123.4", "12.34", "1.234", "0.1234", ""}, {0, 1, 2, 3, 4, 5}.Select(Function(d) decimalplace(1234, d)))
        Assert.Equal({"12", "123", "1234", "12340", "123400", ""}, {0, 1, 2, 3, 4, 5}.Select(Function(d) decimal2int(12.34, d)))
    End Sub

    <Fact>
    Public Sub BytesAndHexTurnIntoNumbers()
        Assert.Equal(4294967295.0, byte2double(255, 255, 255, 255))
        Assert.Equal(258, byte2integer(1, 2))
        Assert.Equal("0A", StringToHex("A"))
        Assert.Equal("FF", StringToHex("FF"))
        Assert.Equal(-2.0F, ConvertHexToSingle("C0000000"))
        Assert.Equal(1.0F, ConvertHexToSingle("3F80"))
        Assert.Throws(Of FormatException)(Function() ConvertHexToSingle("3G800000"))
        IntToFloat(1073741824)
        Assert.Equal(2.0, d1)
    End Sub

    <Fact>
    Public Sub CubicFitRecoversTheCurveThroughExactPoints()
        ' y = 1 + 2x - 3x² + 0.5x³ at x = -2, 0, 1, 3, 4 and 6.
        Dim xs() As Double = {-2, 0, 1, 3, 4, 6}
        For i = 0 To 5
            xxd(i) = xs(i)
            yyd(i) = 1 + 2 * xs(i) - 3 * xs(i) ^ 2 + 0.5 * xs(i) ^ 3
        Next
        Create_Matrix(5)
        Assert.Equal({1.0, 2.0, -3.0, 0.5}, aa.Take(4).Select(Function(a) Math.Round(a, 9)))
    End Sub
End Class
