''' <summary>
''' Asks for a recipe's ID and name. The caller fills Product_ID and Product_Name, shows the form
''' and on OK reads them back.
''' </summary>
Public Class MaskForm
    Inherits Form

    Private ReadOnly IDBox As New TextBox With {.Dock = DockStyle.Fill}
    Private ReadOnly NameBox As New TextBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 110)
        ' The grid has three rows: ID, name, and the button strip, which spans both columns. The
        ' first column is fixed at 80 pixels and the second takes the rest of the width.
        Dim Grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 3}
        Grid.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 80))
        Grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        Grid.Controls.Add(New Label With {.Text = "产品ID", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 0)
        Grid.Controls.Add(IDBox, 1, 0)
        Grid.Controls.Add(New Label With {.Text = "产品名称", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 1)
        Grid.Controls.Add(NameBox, 1, 1)
        ' With right-to-left flow, the first button added (Cancel) sits at the far right and OK
        ' sits to its left.
        Dim Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.RightToLeft}
        Dim Cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        ' Setting DialogResult on a button closes the form with that result. The caller should
        ' read the properties only when ShowDialog returns OK. AcceptButton and CancelButton bind
        ' Enter and Esc to these buttons.
        Dim OK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
        Buttons.Controls.Add(Cancel)
        Buttons.Controls.Add(OK)
        Grid.Controls.Add(Buttons, 0, 2)
        Grid.SetColumnSpan(Buttons, 2)
        Controls.Add(Grid)
        AcceptButton = OK
        CancelButton = Cancel
    End Sub

    ''' <summary>
    ''' Both properties read and write the text boxes directly. Values set before showing become the
    ''' initial text, and after closing the caller gets the text exactly as typed, untrimmed and
    ''' unchecked.
    ''' </summary>
    Public Property Product_ID As String
        Get
            Return IDBox.Text
        End Get
        Set(value As String)
            IDBox.Text = value
        End Set
    End Property

    Public Property Product_Name As String
        Get
            Return NameBox.Text
        End Get
        Set(value As String)
            NameBox.Text = value
        End Set
    End Property

End Class
