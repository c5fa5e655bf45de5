' Masked text box whose Enabled state is gated by manual mode, a minimum user level and an
' external gate. Nothing changes until outside code calls Read.
Imports System.ComponentModel

Public Class MyMaskedTextBox
    Inherits Windows.Forms.MaskedTextBox
    Private MyUser As _User = _User.操作员
    Private man As Boolean = False

    Private MyEnabled As Boolean = True
    Private MyManualNum As Integer = 0
    Public Sub New()
        MyBase.New()

        ' No anchoring keeps the box fixed when the parent resizes, and TabStop False removes it
        ' from the Tab order.
        Anchor = AnchorStyles.None
        TabStop = False

    End Sub

    <Browsable(True), _
     Category("PLC"), _
     Description("手动状态下运行")> _
    Public Property Manual() As Boolean
        Get
            Return man
        End Get

        Set(ByVal value As Boolean)
            man = value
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
   Description("操作用户")> _
  Public Property UserNum() As _User
        Get
            Return MyUser
        End Get

        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property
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
        ' Enabled is True only if Manual is False or PLC.Manual(ManualNum) is true, EEnabled is
        ' True, and User is at least UserNum. VB And/Or evaluate every term.
        Enabled = (PLC.Manual(MyManualNum) Or Not man) And MyEnabled And (User >= MyUser)
    End Sub
End Class
