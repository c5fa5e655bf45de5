' The camera attribute editor on the 相机 page: the session's attributes in the tree, the selected
' one shown in the control that fits its kind, and a value entered there written to the session.
Imports NationalInstruments.Vision.Acquisition.Imaqdx

Partial Public Class NiCamera
    Inherits UserControl

    ''' <summary>Lists the session's attributes in the tree (each node's Tag is its index).</summary>
    Private Sub LoadAttributes()
        tree.Nodes.Clear()
        If session Is Nothing Then Return
        For i = 0 To session.Attributes.Count - 1
            tree.Nodes.Add(New TreeNode(session.Attributes(i).Name) With {.Tag = i})
        Next
        ShowAttribute()
    End Sub

    ''' <summary>The attribute of the selected node, Nothing when none.</summary>
    Private ReadOnly Property SelectedAttribute As ImaqdxAttribute
        Get
            If session Is Nothing OrElse tree.SelectedNode Is Nothing Then Return Nothing
            Return session.Attributes(CInt(tree.SelectedNode.Tag))
        End Get
    End Property

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect
        ShowAttribute()
    End Sub

    ''' <summary>Shows the selected attribute in the control of its kind (enumeration, command, flag, text or number).</summary>
    Private Sub ShowAttribute()
        Dim a = SelectedAttribute
        updatingControls = True
        Try
            boolControl.Visible = False : commandControl.Visible = False : stringControl.Visible = False
            numericControl.Visible = False : enumItemsBox.Visible = False
            attributeInfo.Text = "" : rangeLabel.Text = ""
            If a Is Nothing Then Return
            Select Case True
                Case TypeOf a Is ImaqdxCommandAttribute
                    commandControl.Visible = True
                    commandControl.Text = a.Name
                Case TypeOf a Is ImaqdxEnumAttribute
                    Dim ea = DirectCast(a, ImaqdxEnumAttribute)
                    enumItemsBox.Items.Clear()
                    enumItemsBox.Items.AddRange(ea.GetSupportedValues())
                    enumItemsBox.SelectedIndex = Array.FindIndex(ea.GetSupportedValues(), Function(i) i.Value = ea.Value.Value)
                    enumItemsBox.Visible = True
                Case TypeOf a.GetValue Is Boolean
                    boolControl.Checked = CBool(a.GetValue)
                    boolControl.Visible = True
                Case TypeOf a.GetValue Is String OrElse a.GetValue Is Nothing
                    stringControl.Text = Convert.ToString(a.GetValue)
                    stringControl.Visible = True
                Case Else
                    Dim Whole = TypeOf a.GetValue Is Integer OrElse TypeOf a.GetValue Is Long OrElse TypeOf a.GetValue Is UInteger OrElse TypeOf a.GetValue Is Short
                    numericControl.DecimalPlaces = If(Whole, 0, 3)
                    numericControl.Minimum = -1000000000D : numericControl.Maximum = 1000000000D
                    numericControl.Value = Convert.ToDecimal(a.GetValue)
                    numericControl.Visible = True
            End Select
            boolControl.Enabled = a.Writable : commandControl.Enabled = a.Writable : stringControl.ReadOnly = Not a.Writable
            numericControl.Enabled = a.Writable : enumItemsBox.Enabled = a.Writable
            attributeInfo.Text = a.Name & vbCrLf & If(TypeOf a Is ImaqdxCommandAttribute, "", Convert.ToString(a.GetValue)) & vbCrLf & If(a.Writable, "Read/Write", "Read only")
        Catch ex As Exception
            attributeInfo.Text = ex.Message
        Finally
            updatingControls = False
        End Try
    End Sub

    ''' <summary>Writes Value to the selected attribute of the session; a refused value is shown and the attribute shown again.</summary>
    Private Sub WriteSelected(Value As Object)
        If updatingControls Then Return
        Dim a = SelectedAttribute
        If a Is Nothing Then Return
        Try
            a.SetValue(Value)
        Catch ex As Exception
            DisplayError(ex.Message)
        End Try
        ShowAttribute()
    End Sub

    Private Sub boolControl_CheckedChanged(sender As Object, e As EventArgs) Handles boolControl.CheckedChanged
        WriteSelected(boolControl.Checked)
    End Sub

    Private Sub commandControl_Click(sender As Object, e As EventArgs) Handles commandControl.Click
        Dim a = TryCast(SelectedAttribute, ImaqdxCommandAttribute)
        If a Is Nothing Then Return
        Try
            a.Execute()
        Catch ex As Exception
            DisplayError(ex.Message)
        End Try
    End Sub

    Private Sub enumItemsBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles enumItemsBox.SelectedIndexChanged
        If enumItemsBox.SelectedItem IsNot Nothing Then WriteSelected(enumItemsBox.SelectedItem)
    End Sub

    Private Sub numericControl_ValueChanged(sender As Object, e As EventArgs) Handles numericControl.ValueChanged
        WriteSelected(numericControl.Value)
    End Sub

    ''' <summary>The text is written when Enter is pressed.</summary>
    Private Sub stringControl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles stringControl.KeyPress
        If e.KeyChar <> ChrW(Keys.Enter) Then Return
        e.Handled = True
        WriteSelected(stringControl.Text)
    End Sub
End Class
