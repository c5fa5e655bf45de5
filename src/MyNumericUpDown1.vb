' A numeric input that logs each accepted value change and turns itself on or off from PLC manual
' mode, an external flag and the user level. MyValue holds the last accepted value. When
' MaxDifferent is nonzero, ValueChanged rolls back any jump larger than that limit while Runing()
' is true. Read recomputes Enabled from the other properties.
Imports System.ComponentModel

Public Class MyNumericUpDown

    Private MyUser As Module1._User = Module1._User.操作员
    Private man As Boolean = False
    Private MyManualNum As Integer = Nothing
    Private MyEnabled As Boolean = True
    Private MyMaxDifferent As Double = 0
    ''' <summary>
    ''' -999999999 marks that no value has been accepted yet. While it holds, an out-of-limit change
    ''' is never rolled back.
    ''' </summary>
    Private MyValue As Double = -999999999


    Public Sub New()
        Me.Anchor = AnchorStyles.None
        Me.TabStop = False
        Me.BackColor = Drawing.Color.DarkBlue
        Me.ForeColor = Drawing.Color.Yellow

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
    Description("最大差异输入值")>
    Public Property MaxDifferent() As Double
        Get
            Return MyMaxDifferent
        End Get
        Set(ByVal Value As Double)
            MyMaxDifferent = Value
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


    Private Sub MyNumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles Me.ValueChanged
        ' A zero limit turns the range check off, so every change is accepted.
        If MyMaxDifferent = 0 Then

            If MyValue <> CDbl(Me.Value) Then
                AddLog(LoginName & "更改" & Me.Name & CStr(MyValue) & "为" & CStr(Me.Value), ProgramNum)
            End If
            MyValue = CDbl(Me.Value)

        Else
            ' Abs on MaxDifferent makes its sign irrelevant. With MyValue 10 and a limit of 5 or
            ' -5, a change to 14 (difference 4) passes, but 20 (difference 10) does not.
            If Math.Abs(MyValue - CDbl(Me.Value)) <= Math.Abs(MyMaxDifferent) Then

                If MyValue <> CDbl(Me.Value) Then
                    AddLog(LoginName & "更改" & Me.Name & CStr(MyValue) & "为" & CStr(Me.Value), ProgramNum)
                End If
                MyValue = CDbl(Me.Value)
            Else
                If MyValue <> -999999999 And Runing() Then
                    ' Writing Value back raises ValueChanged again. On that pass the difference is
                    ' zero, so MyValue stays and nothing is logged.
                    Me.Value = MyValue
                    MsgBox("对不起，数据超出范围，无法输入。", , "信息")
                Else
                    ' With no accepted value yet, or when Runing() is false, the out-of-limit
                    ' value becomes the new baseline without a log entry.
                    MyValue = CDbl(Me.Value)
                End If

            End If
        End If


    End Sub

    Public Sub Read()
        ' VB And/Or do not short-circuit, so PLC.Manual is always queried. Enabled is true only if
        ' Manual is off or PLC.Manual(ManualNum) is true, and EEnabled is true, and User is at
        ' least UserNum.
        Me.Enabled = (PLC.Manual(MyManualNum) Or man = False) And MyEnabled And User >= MyUser

    End Sub

End Class
