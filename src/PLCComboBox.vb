Imports System.ComponentModel

''' <summary>
''' A MyComboBox whose SelectedIndex is the PLC word at Addr (area Type, format DTType): Read shows
''' the word, and the operator's choice is written back and logged.
''' </summary>
Public Class PLCComboBox
    Inherits MyComboBox

    Private Myaddr As Integer = 0
    Private MyType As Data_Type = Data_Type.DT
    Private MyDtType As DT_Type = DT_Type.U
    Private MyLogName As String = ""

    <Browsable(True), Category("PLC"), Description("地址")>
    Public Property Addr As Integer
        Get
            Return Myaddr
        End Get
        Set(value As Integer)
            Myaddr = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("类型")>
    Public Property Type As Data_Type
        Get
            Return MyType
        End Get
        Set(value As Data_Type)
            MyType = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("数据类型")>
    Public Property DTType As DT_Type
        Get
            Return MyDtType
        End Get
        Set(value As DT_Type)
            MyDtType = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("记录Log时的名称"), Localizable(True)>
    Public Property LogName As String
        Get
            ' An empty LogName falls back to the control's Name on first read and is stored, so a
            ' later rename of the control leaves it unchanged; the setter ignores Nothing.
            If MyLogName = "" Then MyLogName = Name
            Return MyLogName
        End Get
        Set(value As String)
            If value IsNot Nothing Then MyLogName = value
        End Set
    End Property

    Private ReadOnly Property Word As WordClass
        Get
            ' A new WordClass is built on each access from the current Type and DTType, so
            ' changing either takes effect at the next read or write.
            Return New WordClass(MyType, MyDtType)
        End Get
    End Property

    ''' <summary>Refreshes Enabled (MyComboBox.Read) and shows the PLC word as the selected item.</summary>
    Public Shadows Sub Read()
        MyBase.Read()
        ' Polling skips the update while the list is open, so it cannot change a selection the
        ' operator is still making.
        If Not PLC.PLCRun OrElse DroppedDown Then Exit Sub
        Dim v As Integer = CInt(Word(PLC.DataAddrChecked(Myaddr, MyType)))
        ' Values outside the item range clear the selection; for example, with three items a word
        ' of 5 gives -1.
        If v < 0 OrElse v >= Items.Count Then v = -1
        If SelectedIndex <> v Then SelectedIndex = v
    End Sub

    Private Sub PLCComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles Me.SelectionChangeCommitted
        If SelectedIndex < 0 Then Exit Sub
        Dim a = PLC.DataAddrChecked(Myaddr, MyType)
        Dim w = Word
        ' The old word is read into the log before the write, and the new value is the item index
        ' itself.
        PLC.AddLog(PLC.LoginName & "修改" & LogName & "[" & MyType.ToString & a & "]:" & CStr(w(a)) & "→" & SelectedIndex, PLC.ProgramNum)
        w(a) = SelectedIndex
    End Sub

End Class
