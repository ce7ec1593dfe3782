Imports DeviceApplication1

Public Class ClassGISTests
    Private ReadOnly gis As New ClassGIS
    Private Const EarthR As Double = 6378150

    Private Function Bearing(ByVal velLon As Double, ByVal velLat As Double, ByVal locLon As Double, ByVal locLat As Double) As Double
        Return gis.Rad2Deg(gis.GetNSDeg(EarthR, gis.Deg2Rad(velLon), gis.Deg2Rad(velLat), gis.Deg2Rad(locLon), gis.Deg2Rad(locLat)))
    End Function

    ''' <summary>The initial great-circle course from the location to the sun point, 0 to 360.</summary>
    Private Function Course(ByVal velLon As Double, ByVal velLat As Double, ByVal locLon As Double, ByVal locLat As Double) As Double
        Dim p1 As Double = gis.Deg2Rad(locLat), p2 As Double = gis.Deg2Rad(velLat), dl As Double = gis.Deg2Rad(velLon - locLon)
        Dim c As Double = gis.Rad2Deg(Math.Atan2(Math.Sin(dl) * Math.Cos(p2), Math.Cos(p1) * Math.Sin(p2) - Math.Sin(p1) * Math.Cos(p2) * Math.Cos(dl)))
        Return If(c < 0, c + 360, c)
    End Function

    <Fact>
    Public Sub SameMeridianPointsStraightNorthOrSouth()
        Assert.Equal(180, Bearing(30, 10, 30, 40), 6)
        Assert.Equal(0, Bearing(30, 20, 30, -10), 6)
    End Sub

    <Fact>
    Public Sub OppositeMeridianCrossesTheNearerPole()
        Assert.Equal(180, Bearing(180, -20, 0, -60), 6)
        Assert.Equal(0, Bearing(-180, 20, 0, 60), 6)
    End Sub

    ' Each of the first eight rows takes one of the eight quadrant branches: sun east or west,
    ' location north or south of the sun's great circle, longitudes near or far apart. The last
    ' two rows wrap past 270° and sit on the 90° meridian.
    <Theory>
    <InlineData(30, 20, 0, 40)>
    <InlineData(30, 20, 0, -10)>
    <InlineData(-30, 20, 0, 40)>
    <InlineData(-30, -20, 0, -40)>
    <InlineData(150, 20, 0, 40)>
    <InlineData(120, -20, 0, -30)>
    <InlineData(-150, 20, 0, 40)>
    <InlineData(-120, 10, 0, -60)>
    <InlineData(170, 10, -170, 30)>
    <InlineData(30, 20, 90, 40)>
    Public Sub GeneralCaseGivesTheGreatCircleCourse(ByVal velLon As Double, ByVal velLat As Double, ByVal locLon As Double, ByVal locLat As Double)
        Assert.Equal(Course(velLon, velLat, locLon, locLat), Bearing(velLon, velLat, locLon, locLat), 1)
    End Sub

    <Fact>
    Public Sub ChkEWTellsTheShortSide()
        Assert.Equal(-1S, gis.ChkEW(0.5, 0.2))
        Assert.Equal(1S, gis.ChkEW(0.2, 0.5))
        Assert.Equal(1S, gis.ChkEW(gis.Deg2Rad(170), gis.Deg2Rad(-170)))
        Assert.Equal(-1S, gis.ChkEW(gis.Deg2Rad(-170), gis.Deg2Rad(170)))
        Assert.Equal(0S, gis.ChkEW(0.3, 0.3))
    End Sub

    <Fact>
    Public Sub GetDefLectionWrapsOnce()
        Assert.Equal(-175, gis.Rad2Deg(gis.GetDefLection(gis.Deg2Rad(175), gis.Deg2Rad(10))), 9)
        Assert.Equal(175, gis.Rad2Deg(gis.GetDefLection(gis.Deg2Rad(-175), gis.Deg2Rad(-10))), 9)
        Assert.Equal(20, gis.Rad2Deg(gis.GetDefLection(gis.Deg2Rad(10), gis.Deg2Rad(10))), 9)
    End Sub

    <Fact>
    Public Sub SunLatitudeFollowsTheSeasons()
        Assert.Equal(-23.02, gis.GetVelLatitude(1))
        Assert.InRange(gis.GetVelLatitude(172), 23, 23.5)
    End Sub

    <Fact>
    Public Sub SunLongitudeIsNoonAtGreenwichMinusTheHourAngle()
        Dim now As DateTime = DateTime.UtcNow
        Dim expected As Double = (12 - now.Hour - now.Minute / 60) * 15
        Dim diff As Double = Math.IEEERemainder(gis.GetVelLongitude(CShort(now.DayOfYear)) - expected, 360)
        ' The equation of time stays within about 17 minutes, that is 4.25°.
        Assert.InRange(Math.Abs(diff), 0, 4.5)
    End Sub
End Class
