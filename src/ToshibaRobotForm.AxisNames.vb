Partial Public Class ToshibaRobotForm
    ''' <summary>Names of the four jog axes of a frame: joints J1 to J4, otherwise X, Y, Z and C.</summary>
    Private Shared Function RobotAxis(Mode As PLCAP.ToshibaRobot.Coordinate_Mode) As String()
        If Mode = PLCAP.ToshibaRobot.Coordinate_Mode.关节 Then Return {"J1", "J2", "J3", "J4"}
        Return {"X", "Y", "Z", "C"}
    End Function

    ''' <summary>Changes every 200 ms, so a box that follows it blinks.</summary>
    Private Shared ReadOnly Property Pulse_200ms As Boolean
        Get
            Return (Environment.TickCount \ 200) Mod 2 = 0
        End Get
    End Property
End Class
