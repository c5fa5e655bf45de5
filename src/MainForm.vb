''' <summary>
''' The main window: starts the program's parts in the order the code needs them, opens the
''' screens and stops everything on closing.
''' </summary>
Public Class MainForm
    Inherits Form

    Private ReadOnly Menu1 As New MenuStrip

    Public Shared Function VersionStr() As String
        Return Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Function

    Public Sub New()
        Text = "PLCAP " & VersionStr()
        Size = New Size(1024, 700)
        MainMenuStrip = Menu1
        Controls.Add(Menu1)
        Start()
    End Sub

    ''' <summary>
    ''' The start: PLC memory, areas and paths, language, then the licence check; the scan runs only
    ''' behind it.
    ''' </summary>
    Public Shared Sub Start()
        PLC.Init()
        PLC.InitData()
        Dim Licensed = Dog.DogCheck.Init(True)
        PLC.InitMotion()
        If Licensed Then PLC.Run()
    End Sub

    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        PLC.Run_Stop()
        PLC.CloseMotion()
        PLC.Close()
    End Sub
End Class
