' Drives a sun-based north finder on a Windows CE device: the user gives a place name or a
' longitude and latitude, and ShowNSP moves a sun marker around a centre marker to show where the
' sun should be. ShowNSP passes today's day of year and the location to ClassGIS and places the
' marker with ClassShowNSP. Panels are switched by hiding all of them with plVisOff and then
' showing one. The single mnuShowNSP command acts according to which panel is visible. Load first
' gates the form on a registration check, which compares codes stored in REG.XML against an ID
' folded from the hardware device ID that ReadID reads.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Text

Partial Public Class frmNSP

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '//地球赤道平均半径（单位：米）
    Dim EarthR As Double = 6.37815 * 10 ^ 6
    ''' <summary>
    ''' One shared data controller, used both to load the place table and to search it.
    ''' </summary>
    Dim clsDC As New classDataControler
    ''' <summary>
    ''' The place table is loaded lazily. LLLIsLoaded records whether LLLTable already holds it, so
    ''' Load and the first name lookup each load it at most once.
    ''' </summary>
    Dim LLLTable As DataTable
    Dim LLLIsLoaded As Boolean = False
    ''' <summary>
    ''' Text shown in the registration panel and appended to registration error boxes.
    ''' </summary>
    Dim strRegNet As String = "请到『示例软件商城』" + Chr(13) + Chr(10) + "www.vendor.example/shop" + Chr(13) + Chr(10) + "注册购买"

    ''' <summary>
    ''' Validates the longitude and latitude text boxes, then moves the sun marker. The range checks
    ''' are strict, so exactly 180 or 90 is rejected.
    ''' </summary>
    Private Sub ShowNSP()
        If IsNumeric(tbLocLog.Text) And IsNumeric(tbLocLat.Text) Then
            If Val(tbLocLog.Text) < 180 And Val(tbLocLog.Text) > -180 And Val(tbLocLat.Text) < 90 And Val(tbLocLat.Text) > -90 Then
                Dim objGIS As New ClassGIS
                Dim objShowNSP As New ClassShowNSP
                ' The day of year is narrowed to Int16 for both calls. Both coordinates are
                ' converted to radians before GetNSDeg.
                Dim dblNSD As Double = objGIS.GetNSDeg(EarthR, objGIS.Deg2Rad(objGIS.GetVelLongitude(CType(Now.DayOfYear, Int16))), objGIS.Deg2Rad(objGIS.GetVelLatitude(CType(Now.DayOfYear, Int16))), objGIS.Deg2Rad(Val(tbLocLog.Text)), objGIS.Deg2Rad(Val(tbLocLat.Text)))
                lblNSD.Text = "计算于：" & Now.ToString("H时m分")
                ' Passes the panel centre and two radii. The horizontal radius keeps the whole sun
                ' marker inside the panel. The vertical radius also leaves room for the north pin
                ' at the top. Example: a 240x200 panel with a 20x20 sun and a 30-high north pin
                ' gives centre (120,100), rx=110 and ry=100-30-10=60.
                Dim dblPos() As Double = objShowNSP.GetShowSite(plShowNSP.Width / 2, plShowNSP.Height / 2, plShowNSP.Width / 2 - pbSunPin.Width / 2, plShowNSP.Height / 2 - pbNorthPin.Height - pbSunPin.Height / 2, dblNSD)
                ' GetShowSite's two values are used as the marker's centre point, so half the
                ' marker size is subtracted to get its top-left corner.
                pbSunPin.Left = CType(dblPos(0) - pbSunPin.Width / 2, Integer)
                pbSunPin.Top = CType(dblPos(1) - pbSunPin.Height / 2, Integer)
                '释放资源
                objGIS = Nothing
                objShowNSP = Nothing
                dblNSD = 0
                dblPos = Nothing

                plVisOff()
                plShowNSP.Visible = True

            Else
                MsgBox("经度在正负180度之间，纬度在正负90度之间", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "错误信息")
            End If
        Else
            MsgBox("经纬度必须为数值(南纬、西经为负，北纬、东经为正；可有两位小数)", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "错误信息")
        End If
    End Sub

    ''' <summary>
    ''' Checks the codes typed in the registration panel against tbID, which Load has already filled
    ''' with the folded device ID. Both codes must be exactly 8 characters.
    ''' </summary>
    Private Function Reg() As Boolean
        '下面这两个不是用DataTable是因为:  (1)不希望注册信息泄露 (2)只有一行,故此不用 
        Dim strReg As String = tbReg.Text
        Dim strAct As String = tbAct.Text
        If (strReg.Length <> 8) Or (strAct.Length <> 8) Then
            Return False
        Else
            Dim strOK As String = tbID.Text
            Dim strCheck As String = GetAct(strOK, strReg)
            If strAct = strCheck Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same check as Reg, but it reads Reg and Act from the first row of REG.XML and recomputes the
    ''' ID from the hardware. The table needs at least one row.
    ''' </summary>
    Private Function ChkReg() As Boolean
        Dim rgTable As DataTable = clsDC.XMLLoader("\Storage\Program Files\NSP\REG.XML")
        Dim strReg As String = CType(rgTable.Rows(0).Item("Reg"), String)
        Dim strAct As String = CType(rgTable.Rows(0).Item("Act"), String)
        If (strReg.Length <> 8) Or (strAct.Length <> 8) Then
            Return False
        Else
            Dim strOK As String = zID(ReadID)
            Dim strCheck As String = GetAct(strOK, strReg)
            If strAct = strCheck Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks the HAL for the device ID, enlarging the buffer until the call succeeds. It then
    ''' hex-encodes two byte ranges of the reply into one string.
    ''' </summary>
    Private Function ReadID() As String
        Dim i As Integer
        Dim j As Integer
        Dim error_ As Integer
        Dim offset As Integer
        Dim size As Integer

        Dim iOutBuffSize As Integer
        Dim iOutBuffer() As Byte

        Const METHOD_BUFFERED As Integer = 0
        Const FILE_ANY_ACCESS As Integer = 0
        Const FILE_DEVICE_HAL As Integer = 257
        ' Built in the standard CTL_CODE layout: device type shifted 16 bits, access shifted 14
        ' bits, function 21 shifted 2 bits, and the method in the low bits.
        Const IOCTL_HAL_GET_DEVICEID As Integer = (FILE_DEVICE_HAL * 65536) Or _
            (FILE_ANY_ACCESS * 16384) Or (21 * 4) Or METHOD_BUFFERED

        Const ERROR_INSUFFICIENT_BUFFER As Integer = 122
        Const ERROR_NOT_SUPPORTED As Integer = 50

        Dim ret As Boolean

        'Increase the size of the buffer as needed
        '  loop until completely successful or something
        '  unexpected happens

        iOutBuffSize = 27
        ReDim iOutBuffer(iOutBuffSize - 1)
        ' The first four bytes of the buffer carry its size to the driver.
        BitConverter.GetBytes(iOutBuffSize).CopyTo(iOutBuffer, 0)

restart:

        ' error_ is passed as the bytes-returned argument here. It is only reused for the error
        ' code and later for a length.
        ret = KernelIoControl(IOCTL_HAL_GET_DEVICEID, IntPtr.Zero, 0, _
            iOutBuffer, iOutBuffSize, error_)
        If Not ret Then
            error_ = Marshal.GetLastWin32Error()
            Select Case error_
                Case ERROR_NOT_SUPPORTED
                    Throw New NotSupportedException _
                    ("IOCTL_HAL_GET_DEVICEID is not supported on this device", New Win32Exception(error_))
                ' The driver has written the size it needs into the first four bytes. The buffer
                ' is reallocated (ReDim with that bound gives one extra byte), the size field is
                ' restored, and the call is retried.
                Case ERROR_INSUFFICIENT_BUFFER
                    iOutBuffSize = BitConverter.ToInt32(iOutBuffer, 0)
                    ReDim iOutBuffer(iOutBuffSize)
                    BitConverter.GetBytes(iOutBuffSize).CopyTo(iOutBuffer, 0)
                    GoTo restart
                Case Else
                    Throw New Win32Exception _
                    (error_, "unexpected error")
            End Select
        End If

        '  the package you get back from HAL isn't self-describing
        '  using its native format

        offset = BitConverter.ToInt32(iOutBuffer, 4)
        size = BitConverter.ToInt32(iOutBuffer, 8)
        i = BitConverter.ToInt32(iOutBuffer, 12)
        error_ = BitConverter.ToInt32(iOutBuffer, 16)

        '  tip:  the serial number is just a string of hex digits
        '  either in ASCII or unicode depending on the API
        '  so all you need to do is build a string of hex numbers
        '  convert bytes to hex with String.Format with token “{0:x2}”
        '  here we pick out the HAL_DEVICE_PREFIX data (appended directly)

        Dim serial As New StringBuilder
        ' Each byte becomes two lowercase hex digits, so the result has 2 × (size + error_)
        ' characters.
        For j = offset To offset + size - 1
            serial.Append(String.Format("{0:x2}", iOutBuffer(j)))
        Next

        '  and here we take out the preset data

        For j = i To i + error_ - 1
            serial.Append(String.Format("{0:x2}", iOutBuffer(j)))
        Next

        Return serial.ToString
    End Function

    ''' <summary>
    ''' Folds the ID in 8-character groups. Characters past the last full group are ignored. Because
    ''' strXOR returns decimal text, every fold after the first works on digit strings. Example: a
    ''' 40-character ID gives 5 groups and 4 folds.
    ''' </summary>
    Private Function zID(ByVal OrgID As String) As String
        '把OrgID加密,8字节为1组.组和组间逐位异或.
        Dim i, noGrp As Integer, idStr, idGrg As String
        noGrp = CInt(Int(OrgID.Length / 8))
        idStr = Mid(OrgID, 1, 8)
        For i = 1 To noGrp - 1
            idGrg = Mid(OrgID, i * 8 + 1, 8)
            idStr = strXOR(idStr, idGrg)
        Next
        Return idStr
    End Function

    ''' <summary>
    ''' Reads the first 8 characters as single digits; a non-digit or a missing character gives 0
    ''' through Val. It then swaps positions i and 7-i with add/subtract and appends each swapped
    ''' pair. Example: "12345678" becomes "81726354".
    ''' </summary>
    Private Function zAct(ByVal OrgAct As String) As String
        Dim datActArr(7) As Integer
        Dim datDo, i As Integer
        Dim datAct As String = ""
        For i = 0 To 7
            datActArr(i) = CType(Val(Mid(OrgAct, i + 1, 1)), Integer)
        Next
        For i = 0 To 3
            datActArr(i) = datActArr(i) + datActArr(7 - i)
            datActArr(7 - i) = datActArr(i) - datActArr(7 - i)
            datActArr(i) = datActArr(i) - datActArr(7 - i)
            datAct = datAct & CType(datActArr(i), String) & CType(datActArr(7 - i), String)
        Next
        Return datAct
    End Function

    ''' <summary>
    ''' XORs the character codes position by position and appends each result as decimal text, so
    ''' one position adds 1 to 3 digits. For example, '0' (48) Xor 'a' (97) gives "81". Only the
    ''' first 8 characters are kept. str2 must be at least as long as str1.
    ''' </summary>
    Private Function strXOR(ByVal str1 As String, ByVal str2 As String) As String
        '两个字符串位对位异或(str1.length=str2.length).
        Dim i As Integer
        Dim strRes As String = ""
        For i = 0 To str1.Length - 1
            strRes = strRes & CType((Asc(Mid(str1, i + 1, 1)) Xor Asc(Mid(str2, i + 1, 1))), String)
        Next
        Return Mid(strRes, 1, 8)
    End Function

    ''' <summary>
    ''' The activation code is the zAct scramble of the ID XORed with the registration code.
    ''' </summary>
    Private Function GetAct(ByVal strReg As String, ByVal strID As String) As String
        Return zAct(strXOR(strReg, strID))
    End Function

    ''' <summary>
    ''' Shows the place-name panel and puts the cursor in the name box.
    ''' </summary>
    Private Sub mnuSelectLLL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectLLL.Click
        plVisOff()
        plSelectLLL.Visible = True
        tbLocName.Focus()
    End Sub

    ''' <summary>
    ''' Shows the coordinate panel and puts the cursor in the longitude box.
    ''' </summary>
    Private Sub mnuInputLL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuInputLL.Click
        plVisOff()
        plInputLL.Visible = True
        tbLocLog.Focus()
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        MsgBox("１.从菜单中选1输入地名(或选2直接输入本地经纬度)" + Chr(13) + Chr(10) + "２.按'确定'键后将本机水平放置,太阳标志指向阳光入射方向(太阳与中心地球标志连线平行于某垂直地面小杆的影子),则箭头所指方向即为北方" + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "作者：李明远", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "帮助")
    End Sub

    ''' <summary>
    ''' Disposing the form closes it.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' One command serves every panel: a place lookup, a coordinate calculation, a registration
    ''' attempt, or, when only the result panel is visible, a recalculation with the current
    ''' coordinates.
    ''' </summary>
    Private Sub mnuShowNSP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowNSP.Click
        If plSelectLLL.Visible = True Then
            If LLLIsLoaded = False Then
                LLLTable = clsDC.XMLLoader("\Storage\Program Files\NSP\LLL.XML")
                LLLIsLoaded = True
            End If
            Dim dblLLL() As Double = clsDC.SearchLLL(tbLocName.Text, LLLTable)
            ' A value of -1000 in either coordinate is treated as "not found".
            If Not (dblLLL(0) = -1000) And Not (dblLLL(1) = -1000) Then
                plVisOff()
                plShowNSP.Visible = True
                ' The found coordinates are written into the input boxes because ShowNSP reads
                ' only from those boxes.
                tbLocLog.Text = CType(dblLLL(0), String)
                tbLocLat.Text = CType(dblLLL(1), String)
                ShowNSP()
            Else
                MsgBox("未找到此地点：" & tbLocName.Text & Chr(13) + Chr(10) + "１.请检查输入内容是否为标准地名" + Chr(13) + Chr(10) + "２.试输入更大一级行政区域名称", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "错误信息")
            End If
            dblLLL = Nothing
        ElseIf plInputLL.Visible = True Then
            ShowNSP()
        ElseIf plReg.Visible = True Then
            ' Both codes must be non-empty, numeric and exactly 8 characters before Reg runs.
            If (tbReg.Text <> "") And (tbAct.Text <> "") And (tbReg.Text.Length = 8) And (tbAct.Text.Length = 8) And IsNumeric(tbReg.Text) And IsNumeric(tbAct.Text) Then
                If Reg() Then
                    Dim clsDC1 As New classDataControler
                    ' After saving, menus are re-enabled and Load runs again, so ChkReg now reads
                    ' the new file and leaves the registration panel.
                    clsDC1.RegWriter("\Storage\Program Files\NSP\REG.XML", tbReg.Text, tbAct.Text)
                    mnuVisOn()
                    frmNSP_Load(sender, e)
                Else
                    MsgBox("注册码错误" + Chr(13) + Chr(10) + strRegNet, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "错误")
                End If
            Else
                MsgBox("注册码错误" + Chr(13) + Chr(10) + "注册码为１６位数字，" + strRegNet, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "错误")
            End If
        Else
            plVisOff()
            plShowNSP.Visible = True
            ShowNSP()
        End If
    End Sub

    ''' <summary>
    ''' Either offers to preload the place table (registered) or shows the registration panel with
    ''' menus disabled except Exit. Both paths then position the fixed north pin and centre marker.
    ''' </summary>
    Private Sub frmNSP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblRegNote.Text = strRegNet
        If ChkReg() Then
            If MsgBox("此副本已注册" + Chr(13) + Chr(10) + "若要加载坐标数据库请选'确定'(可能需要等待几分钟)," + "不加载请选'取消'(用地名计算时会自动加载数据库).", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "选择") = MsgBoxResult.Ok Then
                LLLTable = clsDC.XMLLoader("\Storage\Program Files\NSP\LLL.XML")
                LLLIsLoaded = True
                plVisOff()
                plSelectLLL.Visible = True
                tbLocName.Focus()
            Else
                plVisOff()
                plInputLL.Visible = True
                tbLocLog.Focus()
                LLLIsLoaded = False
            End If
        Else
            plVisOff()
            plReg.Visible = True
            mnuVisOff()
            mnuExit.Enabled = True
            ' Shows the user the folded device ID that the registration codes must match.
            tbID.Text = zID(ReadID)
            tbReg.Focus()
        End If
        ' The north pin is centred horizontally at the top, and the centre marker sits at the
        ' panel's middle. ShowNSP's radii depend on these sizes.
        pbNorthPin.Left = CType(plShowNSP.Width / 2 - pbNorthPin.Width / 2, Integer)
        pbNorthPin.Top = plShowNSP.Top
        pbCenter.Left = CType(plShowNSP.Width / 2 - pbCenter.Width / 2, Integer)
        pbCenter.Top = CType(plShowNSP.Height / 2 - pbCenter.Height / 2, Integer)
    End Sub

    Private Sub mnuVisOn()
        mnuSelectLLL.Enabled = True
        MnuInputLL.Enabled = True
        mnuHelp.Enabled = True
        mnuExit.Enabled = True
    End Sub

    ''' <summary>
    ''' Disables every menu including Exit, so callers that need Exit must re-enable it afterwards,
    ''' as Load does.
    ''' </summary>
    Private Sub mnuVisOff()
        mnuSelectLLL.Enabled = False
        MnuInputLL.Enabled = False
        mnuHelp.Enabled = False
        mnuExit.Enabled = False
    End Sub

    ''' <summary>
    ''' Hides all four panels. Every caller then makes exactly one visible.
    ''' </summary>
    Private Sub plVisOff()
        plInputLL.Visible = False
        plSelectLLL.Visible = False
        plShowNSP.Visible = False
        plReg.Visible = False


    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F1 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.F2 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.Up Then

        End If
        If e.KeyCode = Windows.Forms.Keys.Down Then

        End If
        If e.KeyCode = Windows.Forms.Keys.Left Then

        End If
        If e.KeyCode = Windows.Forms.Keys.Right Then

        End If
        If e.KeyCode = Windows.Forms.Keys.Enter Then

        End If

        If e.KeyCode = Windows.Forms.Keys.D1 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D2 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D3 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D4 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D5 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D6 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D7 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D8 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D9 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.F8 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.D0 Then

        End If
        If e.KeyCode = Windows.Forms.Keys.F9 Then

        End If

    End Sub

    ''' <summary>
    ''' P/Invoke to the CE kernel. SetLastError lets ReadID read the failure code with
    ''' Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="KernelIoControl", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function KernelIoControl( _
      ByVal IoControlCode As Integer, _
      ByVal InputBuffer As IntPtr, _
      ByVal InputBufferSize As Integer, _
      ByVal OutputBuffer() As Byte, _
      ByVal OutputBufferSize As Integer, _
      ByRef BytesReturned As Integer) As Boolean
    End Function

End Class
