''' <summary>
''' A valve worked by an axis (e.g. a jet driven to a height): Dispensing's Valve list holds it
''' next to plain outputs (XT_Y_Unit).
''' </summary>
Public Class AxisValve
    Public Axis As XT_Axis
    ''' <summary>Speed of the axis while dispensing.</summary>
    Public DispensingVel As Double
    ''' <summary>Scale applied to DispensingVel.</summary>
    Public DisVelScale As Double = 1
    ''' <summary>Position the axis is driven to.</summary>
    Public Height As Double
End Class
