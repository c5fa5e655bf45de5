''' <summary>
''' The main window: starts the program's parts in the order the code needs them, shows the recipe
''' control and the cameras, opens the screens and stops everything on closing.
''' </summary>
Public Class MainForm
    Inherits Form

    Private ReadOnly Menu1 As New MenuStrip
    Private ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}

    Public Shared Function VersionStr() As String
        Return Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Function

    Public Sub New()
        Text = "PLCAP " & VersionStr()
        Size = New Size(1280, 800)
        Dim Screens = Item("画面")
        Add(Screens, "登录", Sub() Open(New LoginForm, True))
        Add(Screens, "IO监控", Sub() Open(New IOForm, False))
        If XTControler.CardCount > 0 AndAlso XTControler.Card.AxisCount > 0 Then Add(Screens, "轴参数", Sub() Open(New XTDMCForm, True))
        For i = 0 To PLC.Dis.Length - 1
            Dim n = i
            Add(Screens, "点胶程序 " & PLC.Dis(n).Name, Sub() OpenDJForm(n))
        Next
        Add(Screens, "生产记录", Sub() Open(New ProduceLogForm, False))
        Add(Screens, "温控器", Sub() Open(New RS485Form, False))
        If ST03D.Count > 0 Then Add(Screens, "称重模块ST03D", Sub() Open(New ST03DForm, False))
        If ST06D.Count > 0 Then Add(Screens, "称重模块ST06D", Sub() Open(New ST06DForm, False))
        If PLC.Robots.Length > 0 Then Add(Screens, "机器人", Sub() Open(New ToshibaRobotForm With {.ToshibaRobot = PLC.Robots}, False))
        Add(Screens, "面板参数", Sub() Open(New BKForm With {.Vision_EN = True, .Ag_EN = True, .IC_EN = True, .FPC_EN = True}, False))
        Add(Screens, "面板参数1", Sub() Open(New BKForm1, False))
        Add(Screens, "面板参数3", Sub() Open(New BKForm3, False))
        If PLC.Dis.Length > 0 Then
            Add(Screens, "点胶头属性", Sub()
                                      Dim f As New PropertyForm
                                      f.SetObj(PLC.Dis(0))
                                      f.ShowDialog(Me)
                                  End Sub)
        End If
        Dim Lang = Item("语言")
        Add(Lang, "中文", Sub() ChooseLanguage(Language.LanguageEnum.中文))
        Add(Lang, "英文", Sub() ChooseLanguage(Language.LanguageEnum.英文))
        Add(Item("帮助"), "关于", Sub() Open(New About, True))
        AddPage("配方", PLC.Product1)
        For Each Camera In PLC.Cam
            AddPage("相机" & Camera.CameraNum, Camera)
        Next
        Controls.Add(Tabs)
        MainMenuStrip = Menu1
        Controls.Add(Menu1)
        ' The language that PLC.Init read, as the screens apply it.
        Language.SetLanguage(Me)
    End Sub

    Private Sub AddPage(Text As String, c As Control)
        Dim Page As New TabPage(Text)
        c.Dock = DockStyle.Fill
        Page.Controls.Add(c)
        Tabs.TabPages.Add(Page)
    End Sub

    Private Function Item(Text As String) As ToolStripMenuItem
        Dim m As New ToolStripMenuItem(Text)
        Menu1.Items.Add(m)
        Return m
    End Function

    Private Sub Add(Parent As ToolStripMenuItem, Text As String, Click As Action)
        Parent.DropDownItems.Add(Text, Nothing, Sub() Click())
    End Sub

    Private Sub Open(f As Form, Modal As Boolean)
        If Modal Then
            f.ShowDialog(Me)
            f.Dispose()
        Else
            f.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' Switches the language: this process owns the PLC memory, so it writes the language byte there,
    ''' then Language relabels the open screens.
    ''' </summary>
    Public Shared Sub ChooseLanguage(Lang As Language.LanguageEnum)
        PLC.SaveBase.Write(SaveBase.Language_No, CByte(Lang))
        Language.SysLanguage = Lang
    End Sub

    ''' <summary>
    ''' Opens the program editor of dispensing head n with its step names and limits, and its own
    ''' preview words (DT1000 + 20n) and 移动到 input (X230 + n) unless the head's section names others:
    ''' past the recipe's DT0–DT199, the screens' DT440–DT443 and the motion I/O's X words.
    ''' </summary>
    Public Sub OpenDJForm(n As Integer)
        Dim Names = If(Language.SysLanguage = Language.LanguageEnum.英文, Dispensing.CmdStrE, Dispensing.CmdStr)
        Dim f As New DJForm With {
            .Dis = PLC.Dis(n),
            .OperationAddr = CUShort(Val(GetINI("DISPENSING#" & n, "OPERATION_ADDR", CStr(1000 + 20 * n), PLC.ConfigPath))),
            .Go_Addr = Val(GetINI("DISPENSING#" & n, "GO_ADDR", CStr(230 + n), PLC.ConfigPath)),
            .EditStr = Names.Skip(9).ToList,
            .CopyStr = Enumerable.Range(0, PLC.Dis.Length).Where(Function(i) i <> n).Select(Function(i) CUInt(i)).ToList,
            .MaxSpeed = 1000,
            .UserDJ = _User.调机员,
            .L = 10,
            .ImageBuffer = New Global.Vision.VisionImage
        }
        Open(f, False)
    End Sub

    ''' <summary>
    ''' The start: PLC memory, areas, paths and language; the databases; the licence check; motion,
    ''' recipes, cameras and dispensing heads. The scan, the cameras' work and the devices run only
    ''' behind the licence check. The application runs it before it makes the main window.
    ''' </summary>
    Public Shared Sub Start()
        PLC.Init()
        PLC.InitData()
        Dim Licensed = Dog.DogCheck.Init(True)
        PLC.InitMotion()
        PLC.Product1 = New Product
        PLC.Product1.Init()
        PLC.InitCameras()
        PLC.InitDispensing()
        ' The folders where the heads keep the current recipe's programs.
        Dim Recipe = PLC.DT(PLC.Product1.Addr).S
        For Each d In {"DJ\" & Recipe, "Data\Recovery\" & Recipe}.Concat(Enumerable.Range(0, PLC.Dis.Length).Select(Function(i) "DotData\" & Recipe & "\" & i))
            IO.Directory.CreateDirectory(PLC.AppDataPath & d)
        Next
        If Licensed Then
            PLC.Run()
            PLC.RunCameras()
            PLC.InitDevices()
        End If
    End Sub

    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        PLC.Run_Stop()
        PLC.CloseDevices()
        PLC.CloseCameras()
        PLC.CloseMotion()
        PLC.Close()
    End Sub
End Class
