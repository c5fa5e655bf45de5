Partial Public Class Io_db
    Inherits Base_db(Of Io_row)

    ''' <summary>ConfigPath sections of the jog buttons (Jog0, Jog1 …) and of the axes (Axis0 …).</summary>
    Public Const ICFPath_JOG_Point As String = "Jog"
    Public Const AxisName As String = "Axis"
    Public Const AxisParam As String = "Co"

End Class
