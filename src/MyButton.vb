' Button whose Enabled state follows PLC conditions. Its properties in the designer's PLC category
' store five things: a manual-mode requirement with its index, a door requirement with its door
' index, a minimum user level and an external gate. The setters only store these values. Outside
' code must call Read to recompute Enabled, so a changed property takes effect only on the next
' Read.
Imports System.ComponentModel
Public Class MyButton
    Inherits Windows.Forms.Button

    Private MyUser As _User = _User.操作员
    Private Man As Boolean = False
    Private MyManualNum As Integer = 0
    Private MyDoor As Boolean = True
    Private MyDoorNum As UInt16 = 0
    Private MyEnabled As Boolean = True

    Public Sub New()
        MyBase.New()

        ' Anchoring to no edge keeps the button where it was placed when the parent resizes, and
        ' TabStop False leaves it out of Tab navigation.
        Anchor = AnchorStyles.None
        TabStop = False

    End Sub

    <Browsable(True), _
     Category("PLC"), _
     Description("手动状态下运行")> _
    Public Property Manual() As Boolean
        Get
            Return Man
        End Get

        Set(ByVal value As Boolean)
            Man = value
        End Set
    End Property

    <Browsable(True), _
     Category("PLC"), _
     Description("手动编号")> _
    Public Property ManualNum() As Integer
        Get
            Return MyManualNum
        End Get

        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
    End Property

    <Browsable(True), _
     Category("PLC"), _
     Description("安全门关闭状态下运行")> _
    Public Property Door() As Boolean
        Get
            Return MyDoor
        End Get

        Set(ByVal value As Boolean)
            MyDoor = value
        End Set
    End Property

    <Browsable(True), _
     Category("PLC"), _
     Description("安全门编号")> _
    Public Property DoorNum() As UInt16
        Get
            Return MyDoorNum
        End Get

        Set(ByVal value As UInt16)
            MyDoorNum = value
        End Set
    End Property

    <Browsable(True), _
     Category("PLC"), _
     Description("操作用户")> _
    Public Property UserNum() As _User
        Get
            Return MyUser
        End Get

        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property

    ''' <summary>
    ''' Read overwrites Enabled, so setting this to False is the lasting way to disable the button
    ''' from outside.
    ''' </summary>
    <Browsable(True), _
     Category("PLC"), _
     Description("外部控制")> _
    Public Property EEnabled() As Boolean
        Get
            Return MyEnabled
        End Get

        Set(ByVal value As Boolean)
            MyEnabled = value
        End Set
    End Property

    Public Sub Read()
        ' Door indexes at or above DoorCount fall back to door 0. For example, with DoorCount 2
        ' and DoorNum 5, DoorClose(0) decides. VB And/Or don't short-circuit, so PLC.Manual and
        ' DoorClose are read even when Manual or Door is False.
        If MyDoorNum < DoorCount Then
            Me.Enabled = (PLC.Manual(MyManualNum) Or Not Man) And (DoorClose(MyDoorNum) Or Not MyDoor) And MyEnabled And (User >= MyUser)
        Else
            Me.Enabled = (PLC.Manual(MyManualNum) Or Not Man) And (DoorClose(0) Or Not MyDoor) And MyEnabled And (User >= MyUser)
        End If
    End Sub
End Class
