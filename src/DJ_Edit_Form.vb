Imports System.Reflection
Imports PLCAP.Dispensing

''' <summary>
''' Edit dialog of one dispensing step. ComboBox1 picks the step type (index = Dispensing.DJ_Type);
''' the step's Data_Update shows its values in MyNumericUpDown1..12 with Label1..12 (name) and
''' Label101..112 (unit). OK writes the values back into Obj.
''' </summary>
Public Class DJ_Edit_Form
    Inherits Form

    Public Enum _Option
        新增
        插入
        修改
    End Enum

    ''' <summary>
    ''' Gives the axis positions and program origin used by the two position-import buttons. When it
    ''' is Nothing, those buttons do nothing.
    ''' </summary>
    Public Dis As Dispensing
    ''' <summary>
    ''' Holds the boxed step being edited. If the caller leaves it Nothing, a new step of the
    ''' selected type is made. ShowStep replaces it with the step it shows, and after OK it holds
    ''' the edited values.
    ''' </summary>
    Public Obj As Object
    Public MyOption As _Option
    Public MaxSpeed As Double = 1000

    Friend WithEvents ComboBox1 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill}
    ''' <summary>
    ''' These are named aliases of the Names, Units and Nums arrays, set in New. Changing a control
    ''' through an alias or through the array changes the same control.
    ''' </summary>
    Friend Label1, Label2, Label3, Label4, Label5, Label6, Label7, Label8, Label9, Label10, Label11, Label12 As Label
    Friend Label101, Label102, Label103, Label104, Label105, Label106, Label107, Label108, Label109, Label110, Label111, Label112 As Label
    Friend MyNumericUpDown1, MyNumericUpDown2, MyNumericUpDown3, MyNumericUpDown4, MyNumericUpDown5, MyNumericUpDown6 As MyNumericUpDown
    Friend MyNumericUpDown7, MyNumericUpDown8, MyNumericUpDown9, MyNumericUpDown10, MyNumericUpDown11, MyNumericUpDown12 As MyNumericUpDown
    Friend WithEvents 导入位置1 As New Button With {.Text = "导入位置1", .AutoSize = True}
    Friend WithEvents 导入位置2 As New Button With {.Text = "导入位置2", .AutoSize = True}
    Private WithEvents OK_Button As New Button With {.Text = "OK", .AutoSize = True}
    Private ReadOnly Cancel_Button As New Button With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Entry k of each array is table row k + 1: name label in column 0, value box in column 1,
    ''' unit label in column 2.
    ''' </summary>
    Private ReadOnly Names(11), Units(11) As Label
    Private ReadOnly Nums(11) As MyNumericUpDown
    Private MyUser As Module1._User
    ''' <summary>
    ''' ShowStep resets the title to this text each time. The path without Data_Update then appends
    ''' the step type name.
    ''' </summary>
    Private BaseText As String = "Edit"
    ''' <summary>
    ''' Stays True while ShowStep runs, so the SelectedIndexChanged raised when ShowStep sets
    ''' ComboBox1 does not replace the step with a fresh one.
    ''' </summary>
    Private Loading As Boolean

    ''' <summary>The step type of each DJ_Type index, and the field each numeric box edits (Nothing: unused).</summary>
    Private Shared ReadOnly Steps As Type() = {GetType(DJ_Init), GetType(DJ_Move), GetType(DJ_Start), GetType(DJ_End), GetType(DJ_Line),
        GetType(DJ_GroupLine), GetType(DJ_Dot), GetType(DJ_Delay), GetType(DJ_Actuate), GetType(DJ_Out), GetType(DJ_In), GetType(DJ_AxisWait),
        GetType(DJ_Arc_Pass), GetType(DJ_Arc_Cen), GetType(DJ_Curve), GetType(DJ_Curve_End), GetType(DJ_Annular), GetType(DJ_AxisRun),
        GetType(DJ_AxisStop), GetType(DJ_Vision1), GetType(DJ_Vision2), GetType(DJ_AOI), GetType(DJ_Rotate), GetType(DJ_Altimetry),
        GetType(DJ_Array), GetType(DJ_ArrayEnd), GetType(DJ_Action), GetType(DJ_OriginPosOffset)}
    ''' <summary>
    ''' Entries line up with Steps by index, 28 each, and the position of a name is its row. For
    ''' example, DJ_Arc_Pass leaves position 5 empty so End_X..End_Z land in rows 7-9, where 导入位置2
    ''' writes. DJ_AxisStop has no rows. OK skips Nothing entries.
    ''' </summary>
    Private Shared ReadOnly StepFields As String()() = {
        ({"Vel", "Altimetry_limit", "CornerRadial", "DataInti"}),
        ({"X", "Y", "Z", "Speed", "EndVel", "EndDelay", "Mode"}),
        ({"X", "Y", "Z", "Speed", "Start_Delay"}),
        ({"WaitPos", "Slow", "Slow_L", "Up_Delay"}),
        ({"X", "Y", "Z", "Speed", "EndVel", "EndDelay"}),
        ({"START_X", "START_Y", "START_Z", "Speed", "ActuateNum", "Value", "END_X", "END_Y", "END_Z", "Extend_F", "Extend_R", "Shift"}),
        ({"X", "Y", "Z", "Speed", "ActuateNum", "Value", "WaitPos", "Slow", "Slow_L", "ON_Delay", "Time", "Up_Delay"}),
        ({"Delay"}),
        ({"Num", "Value", "Mode", "Distance"}),
        ({"Num", "State", "Mode", "Distance"}),
        ({"InNum", "ON_Off"}),
        ({"State", "Num"}),
        ({"Pass_X", "Pass_Y", "Pass_Z", "Speed", "EndVel", Nothing, "End_X", "End_Y", "End_Z", "EndDelay"}),
        ({"Cen_X", "Cen_Y", "Dir", "End_X", "End_Y", "End_Z", "Speed", "EndVel", "EndDelay", "Circle"}),
        ({"X", "Y", "Z", "Speed"}),
        ({"X", "Y", "Z", "Speed", "Mode"}),
        ({"ImageAngle", "InnerRadius", "OuterRadius", "Speed", "Type", "Value", "Count", "Radius", "OffsetAngle", "Angle", "Delay", "Time"}),
        ({"Num", "Mode", "Distance", "Speed", "Acc", "WaitStop"}),
        (New String() {}),
        ({"T_Num", Nothing, Nothing, Nothing, Nothing, Nothing, "X", "Y", "Z", "Speed", "Delay"}),
        ({"X", "Y", "Z", "Speed", "Delay", "T_Num", "Adjust_EN"}),
        ({"X", "Y", "Z", "Speed", "EN", "Delay", "T_Num"}),
        ({"Angle"}),
        ({"X", "Y"}),
        ({"Num", "Mode", "X_Count", "Y_Count", "X_Offset", "Y_Offset"}),
        ({"Num"}),
        ({"EN", "Data"}),
        ({"X", "Y", "Z", "Mode"})}

    Public Sub New()
        ' The table has three columns (name, value, unit). Row 0 holds the type box, rows 1-12 the
        ' step fields and row 13 the buttons.
        Dim T As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoSize = True}
        T.Controls.Add(ComboBox1, 0, 0)
        T.SetColumnSpan(ComboBox1, 3)
        ' All 12 rows are created hidden; ShowStep makes visible only the rows the current step
        ' uses.
        For k = 0 To 11
            Names(k) = New Label With {.AutoSize = True, .Visible = False, .Anchor = AnchorStyles.Left}
            Nums(k) = New MyNumericUpDown With {.Visible = False, .Width = 160, .ClickEdit = True}
            Units(k) = New Label With {.AutoSize = True, .Visible = False, .Anchor = AnchorStyles.Left}
            T.Controls.Add(Names(k), 0, k + 1)
            T.Controls.Add(Nums(k), 1, k + 1)
            T.Controls.Add(Units(k), 2, k + 1)
        Next
        Label1 = Names(0) : Label2 = Names(1) : Label3 = Names(2) : Label4 = Names(3) : Label5 = Names(4) : Label6 = Names(5)
        Label7 = Names(6) : Label8 = Names(7) : Label9 = Names(8) : Label10 = Names(9) : Label11 = Names(10) : Label12 = Names(11)
        Label101 = Units(0) : Label102 = Units(1) : Label103 = Units(2) : Label104 = Units(3) : Label105 = Units(4) : Label106 = Units(5)
        Label107 = Units(6) : Label108 = Units(7) : Label109 = Units(8) : Label110 = Units(9) : Label111 = Units(10) : Label112 = Units(11)
        MyNumericUpDown1 = Nums(0) : MyNumericUpDown2 = Nums(1) : MyNumericUpDown3 = Nums(2) : MyNumericUpDown4 = Nums(3)
        MyNumericUpDown5 = Nums(4) : MyNumericUpDown6 = Nums(5) : MyNumericUpDown7 = Nums(6) : MyNumericUpDown8 = Nums(7)
        MyNumericUpDown9 = Nums(8) : MyNumericUpDown10 = Nums(9) : MyNumericUpDown11 = Nums(10) : MyNumericUpDown12 = Nums(11)
        Dim B As New FlowLayoutPanel With {.AutoSize = True, .Dock = DockStyle.Fill}
        B.Controls.AddRange({导入位置1, 导入位置2, OK_Button, Cancel_Button})
        T.Controls.Add(B, 0, 13)
        T.SetColumnSpan(B, 3)
        导入位置1.Visible = False
        导入位置2.Visible = False
        Controls.Add(T)
        Text = BaseText
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ' Enter runs OK_Button_Click. Esc or Cancel closes the dialog with DialogResult.Cancel.
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
    End Sub

    ''' <summary>Only users at this level or above may confirm the dialog.</summary>
    Public Sub SetUser(User As Module1._User)
        ' Stored here and compared with PLC.User in OnLoad.
        MyUser = User
    End Sub

    ''' <summary>Value limited to the box's range, as Data_Update assigns it.</summary>
    Public Function Checked(Box As NumericUpDown, Value As Double) As Decimal
        ' The Double is first limited to the Decimal range, so CDec cannot overflow, and then to
        ' the box range, so assigning Value stays in range. For example, 1E30 becomes
        ' Decimal.MaxValue, then 99999 in a box whose Maximum is 99999.
        Dim D As Decimal = CDec(Math.Max(Math.Min(Value, Decimal.ToDouble(Decimal.MaxValue)), Decimal.ToDouble(Decimal.MinValue)))
        If D > Box.Maximum Then D = Box.Maximum
        If D < Box.Minimum Then D = Box.Minimum
        Return D
    End Function

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' OK stays disabled unless the PLC user level is at least MyUser, so a lower user can only
        ' cancel.
        OK_Button.Enabled = PLC.User >= MyUser
        If Obj Is Nothing Then
            ' With no selection SelectedIndex is -1, so Math.Max gives 0 and a DJ_Init step with
            ' its default values is shown.
            ShowStep(NewStep(Math.Max(0, ComboBox1.SelectedIndex)), True)
        Else
            ' An existing step is shown with Init False, so its own values are kept rather than
            ' reset to defaults.
            ShowStep(CType(Obj, ValueType), False)
        End If
    End Sub

    Private Shared Function NewStep(Index As Integer) As ValueType
        ' Any index outside Steps, such as -1, falls back to DJ_Init.
        If Index < 0 OrElse Index >= Steps.Length Then Index = 0
        ' Creates the structure with default field values, boxed. Reflection then changes this box
        ' in place.
        Return CType(Activator.CreateInstance(Steps(Index)), ValueType)
    End Function

    ''' <summary>
    ''' Hides every row, then lets the step fill the rows it uses (Data_Update, or its field names
    ''' with the defaults of its ToObj). S is a boxed step, changed in place.
    ''' </summary>
    Private Sub ShowStep(S As ValueType, Init As Boolean)
        ' The Finally block clears the flag even if a reflected call throws.
        Loading = True
        Try
            Text = BaseText
            导入位置1.Visible = False
            导入位置2.Visible = False
            ' Hiding every row first keeps rows of the previous step from staying visible.
            For k = 0 To 11
                Names(k).Visible = False : Units(k).Visible = False : Nums(k).Visible = False
            Next
            ' IndexOf gives -1 if the type is not in Steps.
            Dim Index As Integer = Array.IndexOf(Steps, S.GetType)
            Dim M As MethodInfo = S.GetType.GetMethod("Data_Update", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If M IsNot Nothing Then
                ' The method runs on the boxed S, so any field changes it makes stay in S. It
                ' receives the form and the Init flag.
                M.Invoke(S, {Me, Init})
            Else
                Text &= " " & S.GetType.Name
                ' For a new step, the type's shared Par string (read with GetValue(Nothing)) is
                ' passed to ToObj to load the defaults.
                If Init Then S.GetType.GetMethod("ToObj", {GetType(String)}).Invoke(S, {S.GetType.GetField("Par").GetValue(Nothing)})
                Dim F = StepFields(Index)
                For k = 0 To F.Length - 1
                    Dim FI As FieldInfo = S.GetType.GetField(F(k))
                    ' Any field that is not a Double, enums included, gets 0 decimal places;
                    ' Double fields get 4.
                    Dim Integral As Boolean = FI.FieldType.IsEnum OrElse FI.FieldType IsNot GetType(Double)
                    Names(k).Text = F(k) : Names(k).Visible = True
                    Nums(k).DecimalPlaces = If(Integral, 0, 4)
                    ' The range is set before Value, so Checked clamps against it. A stored 150000
                    ' shows as 99999.
                    Nums(k).Minimum = -99999 : Nums(k).Maximum = 99999
                    Nums(k).ZShowText = F(k)
                    Nums(k).Value = Checked(Nums(k), Convert.ToDouble(FI.GetValue(S)))
                    Nums(k).Visible = True
                Next
            End If
            ' Setting SelectedIndex raises SelectedIndexChanged, which returns at once because
            ' Loading is True. With Data_Update, the index is set only when it differs from the
            ' current one.
            If Index >= 0 AndAlso Index < ComboBox1.Items.Count AndAlso (M Is Nothing OrElse ComboBox1.SelectedIndex <> Index) Then ComboBox1.SelectedIndex = Index
            ' Obj now points at the same box the rows were filled from, so OK writes into it.
            Obj = S
        Finally
            Loading = False
        End Try
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Skips changes made by ShowStep and any made before the form is visible, so OnLoad
        ' chooses the first step. A change by the user discards the current values for a new step
        ' with defaults.
        If Loading OrElse Not Visible Then Exit Sub
        ShowStep(NewStep(ComboBox1.SelectedIndex), True)
    End Sub

    ''' <summary>Writes the shown values back into the fields of Obj.</summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim S As ValueType = CType(Obj, ValueType)
        ' The type of Obj must be listed in Steps; its index selects the field list.
        Dim F = StepFields(Array.IndexOf(Steps, S.GetType))
        For k = 0 To F.Length - 1
            ' Rows without a field name, such as row 6 of DJ_Arc_Pass, and rows left hidden are
            ' not written back.
            If F(k) Is Nothing OrElse Not Nums(k).Visible Then Continue For
            Dim FI As FieldInfo = S.GetType.GetField(F(k))
            Dim V As Decimal = Nums(k).Value
            If FI.FieldType.IsEnum Then
                ' Enum fields are built with Enum.ToObject from the whole number. For example, 2
                ' becomes the member whose value is 2.
                FI.SetValue(S, [Enum].ToObject(FI.FieldType, CLng(V)))
            Else
                ' Other fields get the Decimal converted to their own type.
                FI.SetValue(S, Convert.ChangeType(V, FI.FieldType))
            End If
        Next
        Obj = S
        ' Setting DialogResult closes the modal dialog with OK.
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Takes the present table position (relative to the program origin) into X, Y, Z of row 1 or row 7.</summary>
    Private Sub 导入位置_Click(sender As Object, e As EventArgs) Handles 导入位置1.Click, 导入位置2.Click
        ' At least one X axis and one Y axis are needed; the Z axis is optional.
        If Dis Is Nothing OrElse Dis.AxisX.Count = 0 OrElse Dis.AxisY.Count = 0 Then Exit Sub
        ' Button 1 fills rows 1-3 (indexes 0-2) and button 2 fills rows 7-9 (indexes 6-8).
        Dim First As Integer = If(sender Is 导入位置1, 0, 6)
        ' The value stored is the axis position minus the program origin. For example, X at 120.5
        ' with origin X 20 gives 100.5.
        Nums(First).Value = Checked(Nums(First), Dis.AxisX(0).Position(False) - Dis.OriginPos.X)
        Nums(First + 1).Value = Checked(Nums(First + 1), Dis.AxisY(0).Position(False) - Dis.OriginPos.Y)
        If Dis.AxisZ.Count > 0 Then Nums(First + 2).Value = Checked(Nums(First + 2), Dis.AxisZ(0).Position(False) - Dis.OriginPos.Z)
    End Sub
End Class
