''' <summary>
''' The PLC members that serve the screen controls: the shared keypad, the refresh walk over a
''' form's controls, the manual and door flags, the address checks and the login-level aliases.
''' </summary>
Partial Public Class PLC

    Public Enum Auth_type
        Programer = _User.厂商
    End Enum

    Public Enum LoginLevel
        开发员 = _User.厂商
    End Enum

    Public Enum PermissionEnum
        Programmer = _User.厂商
    End Enum

    Public Enum Users
        Fabricator = _User.厂商
    End Enum

    ''' <summary>A call handed to a form's Invoke.</summary>
    Public Delegate Sub Work()

    Private Shared MyNumKeyPad As KeyPads.NumKeyPad

    ''' <summary>The one numeric keypad every numeric entry and the login password use.</summary>
    Public Shared ReadOnly Property NumKeyPad As KeyPads.NumKeyPad
        Get
            If MyNumKeyPad Is Nothing OrElse MyNumKeyPad.IsDisposed Then MyNumKeyPad = New KeyPads.NumKeyPad
            Return MyNumKeyPad
        End Get
    End Property

    ''' <summary>Manual(n): the manual-mode flag of program n (WR902 bit n).</summary>
    Public Shared ReadOnly Manual As New BitOtherClass(BitOtherClass.TypeEnum.Manual)
    ''' <summary>DoorClose(n): safety door n is closed (WR906.. 16 doors a word).</summary>
    Public Shared ReadOnly DoorClose As New BitOtherClass(BitOtherClass.TypeEnum.DoorClose)
    Public Shared DoorCount As UShort = 96

    ''' <summary>Sets ManualNum of every control of the form that has one, so they follow that program.</summary>
    Public Shared Sub SetManualNum(frm As Control, ProgramNum As Integer)
        For Each c As Control In frm.Controls
            Dim p = c.GetType.GetProperty("ManualNum")
            If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(c, Convert.ChangeType(ProgramNum, p.PropertyType), Nothing)
            If c.HasChildren Then SetManualNum(c, ProgramNum)
        Next
    End Sub

    ''' <summary>Refreshes every PLC-aware control under Parent from the PLC memory.</summary>
    Public Shared Sub IterateThroughControls(Parent As Control)
        If TypeOf Parent Is IOForm Then
            Dim f As IOForm = Parent
            IOFormCheck0(f)
        End If
        For Each c As Control In Parent.Controls
            If TypeOf c Is PLCNumInput Then
                CType(c, PLCNumInput).Read()
            ElseIf TypeOf c Is PLCNumInput1 Then
                CType(c, PLCNumInput1).Read()
            ElseIf TypeOf c Is PLCNumShow Then
                CType(c, PLCNumShow).Read()
            ElseIf TypeOf c Is PLCLamp Then
                CType(c, PLCLamp).Read()
            ElseIf TypeOf c Is PLCLamp1 Then
                CType(c, PLCLamp1).Read()
            ElseIf TypeOf c Is PLCLabelBit Then
                CType(c, PLCLabelBit).Read()
            ElseIf TypeOf c Is PLCLabelData Then
                CType(c, PLCLabelData).Read()
            ElseIf TypeOf c Is PLCProgressBar Then
                CType(c, PLCProgressBar).Read()
            ElseIf TypeOf c Is PLCMultimodeButton Then
                CType(c, PLCMultimodeButton).Read()
            ElseIf TypeOf c Is PLCButton Then
                CType(c, PLCButton).Read()
            ElseIf TypeOf c Is PLCComboBox Then
                CType(c, PLCComboBox).Read()
            ElseIf TypeOf c Is PLCDoubleTrackBar Then
                CType(c, PLCDoubleTrackBar).Read()
            ElseIf TypeOf c Is MyDoubleTrackBar Then
                CType(c, MyDoubleTrackBar).Read()
            ElseIf TypeOf c Is MyButton Then
                CType(c, MyButton).Read()
            ElseIf TypeOf c Is MyCheckBox Then
                CType(c, MyCheckBox).Read()
            ElseIf TypeOf c Is MyComboBox Then
                CType(c, MyComboBox).Read()
            ElseIf TypeOf c Is MyMaskedTextBox Then
                CType(c, MyMaskedTextBox).Read()
            ElseIf TypeOf c Is MyNumericUpDown Then
                CType(c, MyNumericUpDown).Read()
            ElseIf TypeOf c Is MyRadioButton Then
                CType(c, MyRadioButton).Read()
            ElseIf TypeOf c Is MyTextBox_ Then
                CType(c, MyTextBox_).Read()
            ElseIf TypeOf c Is MyTrackBar Then
                CType(c, MyTrackBar).Read()
            ElseIf TypeOf c Is StrTextBox Then
                CType(c, StrTextBox).Read()
            ElseIf c.HasChildren Then
                IterateThroughControls(c)
            End If
        Next
    End Sub

    ''' <summary>The area for a word type, Nothing for the types that have none.</summary>
    Private Shared Function WordArea(Type As Data_Type) As Array
        Select Case Type
            Case Data_Type.WX : Return WX
            Case Data_Type.WY : Return WY
            Case Data_Type.WR : Return WR
            Case Data_Type.WHR : Return WHR
            Case Data_Type.WS : Return WS
            Case Data_Type.WL : Return WL
            Case Data_Type.DT : Return DT
            Case Data_Type.LW : Return LW
            Case Data_Type.T_SV, Data_Type.T_SV1, Data_Type.T_EV : Return T
            Case Data_Type.C_SV, Data_Type.C_EV : Return C
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' The word address when it lies inside the area of Type, else 0 (as BitAddrChecked does for
    ''' bits). Max/Min take 0..Max_Count-1; the other types pass unchecked.
    ''' </summary>
    Public Shared Function DataAddrChecked(Addr As Integer, Type As Data_Type) As Integer
        Dim Area = WordArea(Type)
        If Area IsNot Nothing Then Return If(Addr >= 0 AndAlso Addr < Area.Length, Addr, 0)
        Select Case Type
            Case Data_Type.Max, Data_Type.Min
                Return If(Addr >= 0 AndAlso Addr < SaveBase.Max_Count, Addr, 0)
            Case Else
                Return Addr
        End Select
    End Function
    Public Shared Function DataAddrChecked(Addr As UShort, Type As Data_Type) As UShort
        Return DataAddrChecked(CInt(Addr), Type)
    End Function

    ''' <summary>Normalises a "word.bit" address: 12.17 becomes 13.01 (see BaseStructure.CHData).</summary>
    Public Shared Function AddrCheck(value As Double) As Double
        Return New CHData(value).Addr
    End Function

End Class
