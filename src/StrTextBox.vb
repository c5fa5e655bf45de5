' Provides a read-only, right-aligned text box whose text changes only through a StrKeyPad dialog
' opened on click, with ZShowText as the dialog caption and the current text filled in. Read
' recalculates Enabled from PLC.User compared with UserNum, the EEnabled flag and, when Manual is
' set, the PLC.Manual entry at ManualNum. Changes to these properties take effect only at the next
' Read call.
Imports System.ComponentModel
Imports PLCAP.Module1


Public Class StrTextBox
    Inherits TextBox

    Private MyShowText As String = ""
    ''' <summary>
    ''' Minimum user level, compared with PLC.User using &gt;=, so the order of the _User values
    ''' decides who may edit.
    ''' </summary>
    Private MyUser As _User = _User.操作员
    Private man As Boolean = False
    ''' <summary>
    ''' Index into PLC.Manual, used only when Manual is True.
    ''' </summary>
    Private MyManualNum As Integer = 0
    Private MyEnabled As Boolean = True

    <Category("Library"), Description("数字键盘显示文本"), Browsable(True)>
    Public Property ZShowText As String
        Get
            Return MyShowText
        End Get
        Set(value As String)
            MyShowText = value
        End Set
    End Property

    <Category("Library"), Description("手动状态下运行"), Browsable(True)>
    Public Property Manual As Boolean
        Get
            Return man
        End Get
        Set(value As Boolean)
            man = value
        End Set
    End Property

    <Category("PLC"), Description("手动编号"), Browsable(True)>
    Public Property ManualNum As Integer
        Get
            Return MyManualNum
        End Get
        Set(value As Integer)
            MyManualNum = value
        End Set
    End Property

    <Category("Library"), Description("操作用户"), Browsable(True)>
    Public Property UserNum As _User
        Get
            Return MyUser
        End Get
        Set(value As _User)
            MyUser = value
        End Set
    End Property

    <Category("Library"), Description("外部控制"), Browsable(True)>
    Public Property EEnabled As Boolean
        Get
            Return MyEnabled
        End Get
        Set(value As Boolean)
            MyEnabled = value
        End Set
    End Property

    Public Sub New()
        Me.Anchor = AnchorStyles.None

        Me.TabStop = False
        ' Typing is blocked, so the keypad dialog is the only way to change the text.
        Me.ReadOnly = True

        '背景色
        Me.BackColor = SystemColors.Window
        Me.ForeColor = SystemColors.WindowText
        Me.TextAlign = HorizontalAlignment.Right
    End Sub

    Private Sub Me_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        Using num As New StrKeyPad
        With num
            .Text = MyShowText
            .TextBox1.Text = Me.Text
            ' Cancelling or closing the dialog leaves the text unchanged.
            If .ShowDialog() = DialogResult.OK Then
                Me.Text = .StrOutput
            End If
        End With
        End Using


    End Sub

    Public Sub Read()

        En_dispose()

    End Sub

    Private Sub En_dispose()
        If man Then
            ' For example, with Manual True and a high enough user level, the box is still
            ' disabled while PLC.Manual(MyManualNum) is False.
            If PLC.User >= MyUser And PLC.Manual(MyManualNum) And MyEnabled Then
                Me.Enabled = True
            Else
                Me.Enabled = False
            End If
        Else
            If PLC.User >= MyUser And MyEnabled Then
                Me.Enabled = True
            Else
                Me.Enabled = False
            End If
        End If
    End Sub
End Class
