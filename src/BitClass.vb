''' <summary>
''' The bit view of a PLC area: Item("word.bit") reads and writes bit No (the two decimals, 0-15)
''' of word Int(Addr), as the area's own word accessors give it.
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
            Return GetBit(Int(Addr), CByte(Math.Round((Addr - Int(Addr)) * 100)))
        End Get
        Set(value As Boolean)
            SetBit(Int(Addr), CByte(Math.Round((Addr - Int(Addr)) * 100)), value)
        End Set
    End Property
End Class
