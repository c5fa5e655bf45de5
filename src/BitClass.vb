''' <summary>
''' The bit view of a PLC area: Item("word.bit") reads and writes bit No (the two decimals, 0-15)
''' of word Int(Addr), as the area's own word accessors give it. The address is rounded to its hundredths
''' first, so a computed 2.03 - 0.03 (1.9999999999999998) is bit 0 of word 2.
''' </summary>
Public Class BitClass
    Private ReadOnly GetBit As Func(Of Integer, Byte, Boolean)
    Private ReadOnly SetBit As Action(Of Integer, Byte, Boolean)

    Public Sub New(GetBit As Func(Of Integer, Byte, Boolean), SetBit As Action(Of Integer, Byte, Boolean))
        Me.GetBit = GetBit
        Me.SetBit = SetBit
    End Sub

    Default Public Property Item(Addr As Double) As Boolean
        Get
            Dim n = CInt(Math.Round(Addr * 100))
            Return GetBit(n \ 100, CByte(n Mod 100))
        End Get
        Set(value As Boolean)
            Dim n = CInt(Math.Round(Addr * 100))
            SetBit(n \ 100, CByte(n Mod 100), value)
        End Set
    End Property
End Class
