' A track bar that enables itself from PLC manual mode, an external flag and the user level, in
' the same way as the other controls. It also removes one extended window style bit when its
' window is created. Manual, ManualNum, EEnabled and UserNum are stored settings; Read applies
' them to Enabled.
Imports System.ComponentModel

Public Class MyTrackBar

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' The base parameters are copied, then changed, so every other style stays as the base
            ' class sets it.
            Dim cp As CreateParams = MyBase.CreateParams
            ' Only this one ExStyle bit is cleared. Because the change is made in CreateParams, it
            ' applies only when the window handle is created.
            cp.ExStyle = cp.ExStyle And Not &H2000000
            Return cp
        End Get

    End Property
    Private MyUser As Module1._User = Module1._User.操作员
    Private man As Boolean = False
    ''' <summary>
    ''' Defaults to 0, so PLC.Manual(0) is consulted until ManualNum is set.
    ''' </summary>
    Private MyManualNum As Integer = Nothing
    Private MyEnabled As Boolean = True
    Public Sub New()
        Me.Anchor = AnchorStyles.None
        Me.TabStop = False
    End Sub
    <CategoryAttribute("PLC"),
      BrowsableAttribute(True),
      Description("手动状态下运行")>
    Public Property Manual() As Boolean
        Get
            Return man
        End Get
        Set(ByVal Value As Boolean)
            man = Value
        End Set
    End Property

    <CategoryAttribute("PLC"),
      BrowsableAttribute(True),
      Description("手动编号")>
    Public Property ManualNum() As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal Value As Integer)
            MyManualNum = Value
        End Set
    End Property


    <CategoryAttribute("PLC"),
      BrowsableAttribute(True),
      Description("操作用户")>
    Public Property UserNum() As Module1._User
        Get
            Return MyUser
        End Get
        Set(ByVal Value As Module1._User)
            MyUser = Value
        End Set
    End Property


    <CategoryAttribute("PLC"),
      BrowsableAttribute(True),
      Description("外部控制")>
    Public Property EEnabled() As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal Value As Boolean)
            MyEnabled = Value
        End Set
    End Property
    Public Sub Read()
        ' The track bar is enabled only when manual mode is off or PLC.Manual(ManualNum) is true,
        ' EEnabled is true and User >= UserNum. Example: Manual True, PLC.Manual(1) True, EEnabled
        ' False gives disabled.
        Me.Enabled = (PLC.Manual(MyManualNum) Or man = False) And MyEnabled And User >= MyUser
    End Sub
End Class
