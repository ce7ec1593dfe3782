Partial Public Class frmNSP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MMnu As System.Windows.Forms.MainMenu
    Friend WithEvents plInputLL As System.Windows.Forms.Panel
    Friend WithEvents tbLocLog As System.Windows.Forms.TextBox
    Friend WithEvents tbLocLat As System.Windows.Forms.TextBox
    Friend WithEvents lblLocLog As System.Windows.Forms.Label
    Friend WithEvents lblLocLat As System.Windows.Forms.Label
    Friend WithEvents plShowNSP As System.Windows.Forms.Panel
    Friend WithEvents lblNSD As System.Windows.Forms.Label
    Friend WithEvents pbNorthPin As System.Windows.Forms.PictureBox
    Friend WithEvents pbCenter As System.Windows.Forms.PictureBox
    Friend WithEvents pbSunPin As System.Windows.Forms.PictureBox
    Friend WithEvents mnuShowNSP As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMenu As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectLLL As System.Windows.Forms.MenuItem
    Friend WithEvents MnuInputLL As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents plSelectLLL As System.Windows.Forms.Panel
    Friend WithEvents tbLocName As System.Windows.Forms.TextBox
    Friend WithEvents lblLocName As System.Windows.Forms.Label
    Friend WithEvents lblInLocNInfo As System.Windows.Forms.Label
    Friend WithEvents plReg As System.Windows.Forms.Panel
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents tbID As System.Windows.Forms.TextBox
    Friend WithEvents lblReg As System.Windows.Forms.Label
    Friend WithEvents tbReg As System.Windows.Forms.TextBox
    Friend WithEvents tbAct As System.Windows.Forms.TextBox
    Friend WithEvents lblRegNote As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNSP))
        Me.MMnu = New System.Windows.Forms.MainMenu
        Me.mnuShowNSP = New System.Windows.Forms.MenuItem
        Me.mnuMenu = New System.Windows.Forms.MenuItem
        Me.mnuSelectLLL = New System.Windows.Forms.MenuItem
        Me.MnuInputLL = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.plInputLL = New System.Windows.Forms.Panel
        Me.tbLocLog = New System.Windows.Forms.TextBox
        Me.tbLocLat = New System.Windows.Forms.TextBox
        Me.lblLocLog = New System.Windows.Forms.Label
        Me.lblLocLat = New System.Windows.Forms.Label
        Me.plShowNSP = New System.Windows.Forms.Panel
        Me.lblNSD = New System.Windows.Forms.Label
        Me.pbNorthPin = New System.Windows.Forms.PictureBox
        Me.pbCenter = New System.Windows.Forms.PictureBox
        Me.pbSunPin = New System.Windows.Forms.PictureBox
        Me.plSelectLLL = New System.Windows.Forms.Panel
        Me.lblLocName = New System.Windows.Forms.Label
        Me.tbLocName = New System.Windows.Forms.TextBox
        Me.lblInLocNInfo = New System.Windows.Forms.Label
        Me.plReg = New System.Windows.Forms.Panel
        Me.lblID = New System.Windows.Forms.Label
        Me.tbID = New System.Windows.Forms.TextBox
        Me.lblReg = New System.Windows.Forms.Label
        Me.tbReg = New System.Windows.Forms.TextBox
        Me.tbAct = New System.Windows.Forms.TextBox
        Me.lblRegNote = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.MMnu.MenuItems.Add(Me.mnuShowNSP)
        Me.MMnu.MenuItems.Add(Me.mnuMenu)
        '
        'mnuShowNSP
        '
        Me.mnuShowNSP.Text = "确定"
        '
        'mnuMenu
        '
        Me.mnuMenu.MenuItems.Add(Me.mnuSelectLLL)
        Me.mnuMenu.MenuItems.Add(Me.MnuInputLL)
        Me.mnuMenu.MenuItems.Add(Me.MenuItem3)
        Me.mnuMenu.MenuItems.Add(Me.mnuHelp)
        Me.mnuMenu.MenuItems.Add(Me.MenuItem1)
        Me.mnuMenu.MenuItems.Add(Me.mnuExit)
        Me.mnuMenu.Text = "菜单"
        '
        'mnuSelectLLL
        '
        Me.mnuSelectLLL.Text = "输入本地地名"
        '
        'MnuInputLL
        '
        Me.MnuInputLL.Text = "输入本地经纬度"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'mnuHelp
        '
        Me.mnuHelp.Text = "帮助"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Text = "退出"
        '
        'plInputLL
        '
        Me.plInputLL.Controls.Add(Me.lblLocLat)
        Me.plInputLL.Controls.Add(Me.lblLocLog)
        Me.plInputLL.Controls.Add(Me.tbLocLat)
        Me.plInputLL.Controls.Add(Me.tbLocLog)
        Me.plInputLL.Location = New System.Drawing.Point(0, 57)
        Me.plInputLL.Size = New System.Drawing.Size(176, 60)
        Me.plInputLL.Visible = False
        '
        'tbLocLog
        '
        Me.tbLocLog.BackColor = System.Drawing.Color.Silver
        Me.tbLocLog.Location = New System.Drawing.Point(99, 3)
        Me.tbLocLog.MaxLength = 7
        Me.tbLocLog.Size = New System.Drawing.Size(70, 24)
        '
        'tbLocLat
        '
        Me.tbLocLat.BackColor = System.Drawing.Color.Silver
        Me.tbLocLat.Location = New System.Drawing.Point(99, 33)
        Me.tbLocLat.MaxLength = 6
        Me.tbLocLat.Size = New System.Drawing.Size(71, 24)
        '
        'lblLocLog
        '
        Me.lblLocLog.Location = New System.Drawing.Point(3, 3)
        Me.lblLocLog.Size = New System.Drawing.Size(93, 24)
        Me.lblLocLog.Text = "本地经度："
        '
        'lblLocLat
        '
        Me.lblLocLat.Location = New System.Drawing.Point(3, 33)
        Me.lblLocLat.Size = New System.Drawing.Size(93, 24)
        Me.lblLocLat.Text = "本地纬度："
        '
        'plShowNSP
        '
        Me.plShowNSP.Controls.Add(Me.pbSunPin)
        Me.plShowNSP.Controls.Add(Me.pbCenter)
        Me.plShowNSP.Controls.Add(Me.pbNorthPin)
        Me.plShowNSP.Controls.Add(Me.lblNSD)
        Me.plShowNSP.Location = New System.Drawing.Point(1, 3)
        Me.plShowNSP.Size = New System.Drawing.Size(172, 177)
        Me.plShowNSP.Visible = False
        '
        'lblNSD
        '
        Me.lblNSD.Location = New System.Drawing.Point(1, 158)
        Me.lblNSD.Size = New System.Drawing.Size(168, 19)
        Me.lblNSD.Text = "结果计算时刻："
        '
        'pbNorthPin
        '
        Me.pbNorthPin.Image = CType(resources.GetObject("pbNorthPin.Image"), System.Drawing.Image)
        Me.pbNorthPin.Location = New System.Drawing.Point(72, 0)
        Me.pbNorthPin.Size = New System.Drawing.Size(24, 32)
        Me.pbNorthPin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pbCenter
        '
        Me.pbCenter.Image = CType(resources.GetObject("pbCenter.Image"), System.Drawing.Image)
        Me.pbCenter.Location = New System.Drawing.Point(72, 66)
        Me.pbCenter.Size = New System.Drawing.Size(24, 24)
        Me.pbCenter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pbSunPin
        '
        Me.pbSunPin.Image = CType(resources.GetObject("pbSunPin.Image"), System.Drawing.Image)
        Me.pbSunPin.Location = New System.Drawing.Point(72, 123)
        Me.pbSunPin.Size = New System.Drawing.Size(32, 32)
        Me.pbSunPin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'plSelectLLL
        '
        Me.plSelectLLL.Controls.Add(Me.lblInLocNInfo)
        Me.plSelectLLL.Controls.Add(Me.tbLocName)
        Me.plSelectLLL.Controls.Add(Me.lblLocName)
        Me.plSelectLLL.Location = New System.Drawing.Point(0, 22)
        Me.plSelectLLL.Size = New System.Drawing.Size(176, 123)
        Me.plSelectLLL.Visible = False
        '
        'lblLocName
        '
        Me.lblLocName.Location = New System.Drawing.Point(4, 9)
        Me.lblLocName.Size = New System.Drawing.Size(166, 22)
        Me.lblLocName.Text = "输入本地名称："
        '
        'tbLocName
        '
        Me.tbLocName.BackColor = System.Drawing.Color.Silver
        Me.tbLocName.Location = New System.Drawing.Point(4, 34)
        Me.tbLocName.Size = New System.Drawing.Size(166, 24)
        '
        'lblInLocNInfo
        '
        Me.lblInLocNInfo.Location = New System.Drawing.Point(4, 68)
        Me.lblInLocNInfo.Size = New System.Drawing.Size(166, 45)
        Me.lblInLocNInfo.Text = "(可输入一本地附近的地市级或以上地名)"
        '
        'plReg
        '
        Me.plReg.Controls.Add(Me.Label1)
        Me.plReg.Controls.Add(Me.lblRegNote)
        Me.plReg.Controls.Add(Me.tbAct)
        Me.plReg.Controls.Add(Me.tbReg)
        Me.plReg.Controls.Add(Me.lblReg)
        Me.plReg.Controls.Add(Me.tbID)
        Me.plReg.Controls.Add(Me.lblID)
        Me.plReg.Location = New System.Drawing.Point(0, 0)
        Me.plReg.Size = New System.Drawing.Size(176, 180)
        Me.plReg.Visible = False
        '
        'lblID
        '
        Me.lblID.Location = New System.Drawing.Point(3, 16)
        Me.lblID.Size = New System.Drawing.Size(67, 22)
        Me.lblID.Text = "用户码:"
        '
        'tbID
        '
        Me.tbID.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.tbID.Enabled = False
        Me.tbID.Location = New System.Drawing.Point(73, 14)
        Me.tbID.Size = New System.Drawing.Size(100, 24)
        '
        'lblReg
        '
        Me.lblReg.Location = New System.Drawing.Point(4, 58)
        Me.lblReg.Size = New System.Drawing.Size(66, 22)
        Me.lblReg.Text = "注册码:"
        '
        'tbReg
        '
        Me.tbReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.tbReg.Location = New System.Drawing.Point(5, 82)
        Me.tbReg.MaxLength = 8
        Me.tbReg.Size = New System.Drawing.Size(70, 24)
        '
        'tbAct
        '
        Me.tbAct.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.tbAct.Location = New System.Drawing.Point(103, 82)
        Me.tbAct.MaxLength = 8
        Me.tbAct.Size = New System.Drawing.Size(70, 24)
        '
        'lblRegNote
        '
        Me.lblRegNote.Location = New System.Drawing.Point(5, 114)
        Me.lblRegNote.Size = New System.Drawing.Size(168, 52)
        Me.lblRegNote.Text = "注册购买请到『示例软件商城』www.vendor.example"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(78, 84)
        Me.Label1.Size = New System.Drawing.Size(19, 22)
        Me.Label1.Text = "－"
        '
        'frmNSP
        '
        Me.ClientSize = New System.Drawing.Size(176, 180)
        Me.Controls.Add(Me.plShowNSP)
        Me.Controls.Add(Me.plInputLL)
        Me.Controls.Add(Me.plSelectLLL)
        Me.Controls.Add(Me.plReg)
        Me.Menu = Me.MMnu
        Me.Text = "指北针(V1.0) 李明远"

    End Sub

End Class
