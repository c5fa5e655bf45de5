''' <summary>
''' A small "please wait" window: the caller sets str, shows it, refreshes it while it works and
''' closes it when done.
''' </summary>
Public Class MessgForm
    Inherits Form

    Private ReadOnly Message As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Microsoft Sans Serif", 12.0!)}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(300, 80)
        Controls.Add(Message)
    End Sub

    Public Property str As String
        Get
            Return Message.Text
        End Get
        Set(value As String)
            Message.Text = value
        End Set
    End Property

End Class
