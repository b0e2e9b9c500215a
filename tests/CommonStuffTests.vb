Imports System.Drawing
Imports System.Globalization
Imports System.Threading
Imports QuavaNix
Imports Xunit

Public Class CommonStuffTests
    <Fact>
    Public Sub USformatWritesAPointUnderACommaCulture()
        ' The culture is changed on this thread only and restored in Finally, so later tests on
        ' the same thread do not inherit a comma decimal.
        Dim saved = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            ' This baseline proves the culture switch took effect before USformat is checked
            ' against it.
            Assert.Equal("3,50", Format$(3.5, "0.00"))
            Assert.Equal("3.50", CommonStuff.USformat(3.5, "0.00"))
            ' A negative whole number with no decimals must pass through with its sign and no
            ' separator.
            Assert.Equal("-12", CommonStuff.USformat(-12, "0"))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub ValidTimeAcceptsTimesWithinExpiryEitherSide()
        ' Expiry counts in both directions: a time 10 s in the future is as valid as one 10 s old.
        Assert.True(CommonStuff.ValidTime(Date.UtcNow.AddSeconds(-10), 30))
        Assert.True(CommonStuff.ValidTime(Date.UtcNow.AddSeconds(10), 30))
        Assert.False(CommonStuff.ValidTime(Date.UtcNow.AddSeconds(-60), 30))
        ' Nothing gives the default Date, which lies far outside any 30 s window.
        Assert.False(CommonStuff.ValidTime(Nothing, 30))
    End Sub

    <Fact>
    Public Sub KeelStrNamesEveryKeelAndUnknown()
        ' 99 is outside the keel enum and must fall through to "Unknown".
        Assert.Equal({"Full Keel", "Fin Keel", "Trawler", "Planing Inboard", "Outboard or I/O", "Bulb Keel", "Z-Drive", "Unknown"},
            {CommonStuff.KeelStr(DorveTix.KeelTypes.FullKeel), CommonStuff.KeelStr(DorveTix.KeelTypes.FinKeel),
             CommonStuff.KeelStr(DorveTix.KeelTypes.TrawlerKeel), CommonStuff.KeelStr(DorveTix.KeelTypes.PlaningInb),
             CommonStuff.KeelStr(DorveTix.KeelTypes.PlaningOutb), CommonStuff.KeelStr(DorveTix.KeelTypes.BulbKeel),
             CommonStuff.KeelStr(DorveTix.KeelTypes.Zdrive), CommonStuff.KeelStr(99)})
    End Sub

    <Fact>
    Public Sub PolarAngfromRectCoversEveryQuadrantAndAxis()
        ' Bearings are compass style, clockwise from the +y axis with arguments (x, y): (1, 1) is
        ' north-east at 45, and (1, -1) is south-east at 135.
        Assert.Equal(45, CommonStuff.PolarAngfromRect(1, 1), 9)
        Assert.Equal(135, CommonStuff.PolarAngfromRect(1, -1), 9)
        Assert.Equal(225, CommonStuff.PolarAngfromRect(-1, -1), 9)
        Assert.Equal(315, CommonStuff.PolarAngfromRect(-1, 1), 9)
        ' Axis cases: on the x axis the sign of x alone decides 90 or 270, the origin gives 0, and
        ' due north (0, 2) gives 0, not 360.
        Assert.Equal({90.0, 270, 0, 180, 0}, {CommonStuff.PolarAngfromRect(2, 0), CommonStuff.PolarAngfromRect(-2, 0), CommonStuff.PolarAngfromRect(0, 0), CommonStuff.PolarAngfromRect(0, -2), CommonStuff.PolarAngfromRect(0, 2)})
        ' polartorect and PolarAngfromRect are inverse bearings.
        Dim x, y As Double
        ' 200 degrees lies in the third quadrant, where an atan-based inverse most easily lands in
        ' the wrong half.
        CommonStuff.polartorect(5, 200, x, y)
        Assert.Equal(200, CommonStuff.PolarAngfromRect(x, y), 9)
        ' Zero counts as north and as east.
        Assert.Equal("N", CommonStuff.NorS(0))
        Assert.Equal("E", CommonStuff.EorW(0))
    End Sub

    <Fact>
    Public Sub FuelBurnFromKilowatts()
        ' A 100 kW input must give 0.0259756, checked to six decimal places.
        Assert.Equal(0.0259756, MakePGN.FuelBurn(100), 6)
    End Sub

    <Fact>
    Public Sub TextSizeAndPrintLabelDrawOnABitmap()
        ' The DejaVu Sans font must be installed for these measurements.
        Dim small = CommonStuff.TextSize("DejaVu Sans", 12, "Wind")
        Dim large = CommonStuff.TextSize("DejaVu Sans", 24, "Wind")
        Assert.InRange(small.Width, 10, 60)
        ' Doubling the point size must grow both width and height by more than 1.5 times, which
        ' leaves room for hinting.
        Assert.True(large.Width > small.Width * 1.5 AndAlso large.Height > small.Height * 1.5)

        ' The bitmap is cleared to white, so any pixel with red below 128 counts as ink.
        Using bm As New Bitmap(100, 60), g = Graphics.FromImage(bm)
            g.Clear(Color.White)
            CommonStuff.PrintLabel(g, "DejaVu Sans", "HH", 20, 50, 30, Color.Black)
            Dim minX = 100, maxX = 0
            For px = 0 To 99
                For py = 0 To 59
                    ' Only the horizontal extent of the ink is tracked, because the check is on X
                    ' centring alone.
                    If bm.GetPixel(px, py).R < 128 Then minX = Math.Min(minX, px) : maxX = Math.Max(maxX, px)
                Next
            Next
            ' Ink is drawn and centred on X = 50.
            Assert.True(maxX > minX, "nothing drawn")
            ' The midpoint of the ink may sit up to 4 px either side of 50.
            Assert.InRange((minX + maxX) / 2, 46, 54)
        End Using
    End Sub
End Class
