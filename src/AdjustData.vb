''' <summary>One adjustment point of an axis (IOForm keeps a list for X and one for Y): at Position the axis is off by Offset.</summary>
Public Class AdjustData
    Public Position As Double
    Public Offset As Double
End Class
