Imports System.IO
Imports DeviceApplication1

Public Class FormJobTests
    ''' <summary>
    ''' The device path of the registration file; the refusal tests compare its bytes before and
    ''' after.
    ''' </summary>
    Private Const RegXml As String = "/Storage/Program Files/NSP/REG.XML"

    <Fact>
    Public Sub StartShowsRegistrationPanelWithUserCode()
        Using form As frmNSP = ShowForm()
            Assert.True(form.plReg.Visible)
            ' The user code shown on the registration panel is exactly eight digits.
            Assert.Matches("^[0-9]{8}$", form.tbID.Text)
            ' Or over the three flags is False only when every one of them is disabled.
            Assert.False(form.mnuSelectLLL.Enabled Or form.MnuInputLL.Enabled Or form.mnuHelp.Enabled)
            Assert.True(form.mnuExit.Enabled)
        End Using
    End Sub

    <Theory>
    <InlineData("", "", "注册码为１６位数字")>
    <InlineData("12345678", "12345678", "注册码错误")>
    Public Sub WrongCodesAreRefusedAndLeaveRegXml(ByVal reg As String, ByVal act As String, ByVal message As String)
        ' The snapshot is compared after the form is disposed, so a refused code must leave the
        ' file byte for byte as it was.
        Dim before As Byte() = File.ReadAllBytes(RegXml)
        Using form As frmNSP = ShowForm()
            form.tbReg.Text = reg
            form.tbAct.Text = act
            Dim said As String = Click(form.mnuShowNSP)
            Assert.Contains(message, said)
            ' The two eight-digit codes make sixteen digits together, so the refusal must come
            ' from the code check and not from the length message.
            If message = "注册码错误" Then Assert.DoesNotContain("１６位", said)
            Assert.True(form.plReg.Visible)
        End Using
        Assert.Equal(before, File.ReadAllBytes(RegXml))
    End Sub

    ''' <summary>
    ''' Enables the menu, opens the coordinate panel, fills it and presses the confirm item; the
    ''' result is the message box text, "" when none opened.
    ''' </summary>
    Private Shared Function ShowCompass(ByVal form As frmNSP, ByVal longitude As String, ByVal latitude As String) As String
        ActAsRegistered(form)
        Click(form.MnuInputLL)
        form.tbLocLog.Text = longitude
        form.tbLocLat.Text = latitude
        Return Click(form.mnuShowNSP)
    End Function

    Private Shared Sub AssertSunOnEllipse(ByVal form As frmNSP)
        ' Panel 172x177, sun 32x32, north pin 32 high: centre (86, 88.5), radii 70 and 40.5.
        Dim x As Double = (form.pbSunPin.Left + 16 - 86) / 70
        Dim y As Double = (form.pbSunPin.Top + 16 - 88.5) / 40.5
        ' The sun's normalised centre offsets satisfy x² + y² = 1 on the ellipse; the check
        ' accepts 5% either way.
        Assert.InRange(x * x + y * y, 0.95, 1.05)
        ' The label must give the time of computation in hours and minutes.
        Assert.Matches("^计算于：\d+时\d+分$", form.lblNSD.Text)
    End Sub

    <Fact>
    Public Sub CompassByLongitudeAndLatitudePlacesTheSun()
        Using form As frmNSP = ShowForm()
            ' An empty result means no message box opened.
            Assert.Equal("", ShowCompass(form, "116.4", "39.9"))
            Assert.True(form.plShowNSP.Visible)
            AssertSunOnEllipse(form)
        End Using
    End Sub

    ''' <summary>
    ''' 180 itself is refused, so accepted longitudes lie strictly between -180 and 180; a
    ''' non-numeric longitude gets its own message.
    ''' </summary>
    <Theory>
    <InlineData("180", "0", "经度在正负180度之间")>
    <InlineData("东经", "0", "经纬度必须为数值")>
    Public Sub CompassRefusesBadCoordinates(ByVal longitude As String, ByVal latitude As String, ByVal message As String)
        Using form As frmNSP = ShowForm()
            Assert.Contains(message, ShowCompass(form, longitude, latitude))
            Assert.False(form.plShowNSP.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmOnTheCompassComputesAgain()
        Using form As frmNSP = ShowForm()
            ShowCompass(form, "-70.5", "-33.4")
            ' Clearing the label and moving the pin to (0, 0) gives x = -1 and y ≈ -1.79, a sum
            ' near 4.2, so the check below passes only if confirming computes again.
            form.lblNSD.Text = ""
            form.pbSunPin.Location = New Drawing.Point(0, 0)
            Assert.Equal("", Click(form.mnuShowNSP))
            Assert.True(form.plShowNSP.Visible)
            AssertSunOnEllipse(form)
        End Using
    End Sub

    Private Shared Function AskPlace(ByVal form As frmNSP, ByVal place As String) As String
        ActAsRegistered(form)
        Click(form.mnuSelectLLL)
        form.tbLocName.Text = place
        Return Click(form.mnuShowNSP)
    End Function

    <Fact>
    Public Sub CompassByPlaceNameFillsTheCoordinates()
        Using form As frmNSP = ShowForm()
            Assert.Equal("", AskPlace(form, "北京"))
            ' The place lookup fills both text boxes with the stored coordinates of 北京.
            Assert.Equal({116.4, 39.9}, {Val(form.tbLocLog.Text), Val(form.tbLocLat.Text)})
            Assert.True(form.plShowNSP.Visible)
            AssertSunOnEllipse(form)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownPlaceNameIsRefused()
        Using form As frmNSP = ShowForm()
            ' The refusal names the place that was not found.
            Assert.Contains("未找到此地点：火星", AskPlace(form, "火星"))
            Assert.False(form.plShowNSP.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub HelpShowsTheInstructions()
        Using form As frmNSP = ShowForm()
            ActAsRegistered(form)
            Dim said As String = Click(form.mnuHelp)
            ' Click puts the box caption first, so the caption begins with 帮助.
            Assert.StartsWith("帮助", said)
            Assert.Contains("太阳标志指向阳光入射方向", said)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheForm()
        ' No Using here, since the exit item itself must dispose the form.
        Dim form As frmNSP = ShowForm()
        Click(form.mnuExit)
        Assert.True(form.IsDisposed)
    End Sub
End Class
