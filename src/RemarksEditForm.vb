''' <summary>
''' Edits the remark (short name) and the explanation of one PLC address. The caller fills
''' Remarks and Explain, shows the form and on OK stores them.
''' </summary>
Public Class RemarksEditForm
    Inherits Form

    Private ReadOnly RemarksBox As New TextBox With {.Dock = DockStyle.Fill}
    Private ReadOnly ExplainBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}

    ''' <summary>
    ''' The dialog has a fixed border, opens centred on its owner and has no taskbar entry or
    ''' minimize and maximize boxes.
    ''' </summary>
    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(400, 220)
        ' The remark row is 30 px high, the button row is 36 px, and the explanation row takes the
        ' remaining height.
        Dim Grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 3}
        Grid.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 70))
        Grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        Grid.RowStyles.Add(New RowStyle(SizeType.Absolute, 30))
        Grid.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        Grid.RowStyles.Add(New RowStyle(SizeType.Absolute, 36))
        Grid.Controls.Add(New Label With {.Text = "注释", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 0)
        Grid.Controls.Add(RemarksBox, 1, 0)
        Grid.Controls.Add(New Label With {.Text = "说明", .Dock = DockStyle.Fill}, 0, 1)
        Grid.Controls.Add(ExplainBox, 1, 1)
        ' RightToLeft flow places the first-added Cancel at the far right and puts OK to its left.
        Dim Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.RightToLeft}
        Dim Cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        Dim OK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
        Buttons.Controls.Add(Cancel)
        Buttons.Controls.Add(OK)
        Grid.Controls.Add(Buttons, 0, 2)
        ' The button row spans both columns, so the buttons align with the right edge of the
        ' dialog.
        Grid.SetColumnSpan(Buttons, 2)
        Controls.Add(Grid)
        ' ExplainBox keeps the default AcceptsReturn of False, so pressing Enter there also closes
        ' the dialog with OK instead of starting a new line.
        AcceptButton = OK
        CancelButton = Cancel
    End Sub

    ''' <summary>
    ''' The property reads the box directly. After the dialog closes it returns the edited text
    ''' whether OK or Cancel was pressed, so the caller must check DialogResult before storing it.
    ''' </summary>
    Public Property Remarks As String
        Get
            Return RemarksBox.Text
        End Get
        Set(value As String)
            RemarksBox.Text = value
        End Set
    End Property

    Public Property Explain As String
        Get
            Return ExplainBox.Text
        End Get
        Set(value As String)
            ExplainBox.Text = value
        End Set
    End Property

End Class
