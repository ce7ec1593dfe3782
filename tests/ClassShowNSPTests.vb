Imports DeviceApplication1

Public Class ClassShowNSPTests
    <Theory>
    <InlineData(0, 86, 48)>
    <InlineData(Math.PI / 2, 156, 88.5)>
    <InlineData(Math.PI, 86, 129)>
    <InlineData(3 * Math.PI / 2, 16, 88.5)>
    Public Sub BearingsRunClockwiseFromTheTop(ByVal bearing As Double, ByVal x As Double, ByVal y As Double)
        ' Centre (86, 88.5), radii 70 and 40.5: bearing 0 lands on the top, 88.5 − 40.5 = 48, and
        ' π/2 on the right, 86 + 70 = 156.
        Dim site As Double() = New ClassShowNSP().GetShowSite(86, 88.5, 70, 40.5, bearing)
        Assert.Equal(x, site(0), 9)
        Assert.Equal(y, site(1), 9)
    End Sub
End Class
