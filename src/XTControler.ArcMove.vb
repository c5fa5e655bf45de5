' Issues coordinated multi-axis motion commands to the controller, and runs a stepping state
' machine for point moves that is called over and over. Every move function follows the same path.
' It returns False when PLCRun is off, when an axis lacks RDY input, when an absolute move targets
' an unhomed axis, when any axis is Busy, or when the buffer query is not in the expected state.
' Otherwise it fills per-axis parallel arrays, sends them, and marks each axis with MyBusyTemp and
' a GetTickCount timestamp. The arc functions call Set_Curve_Param, then an Append call, then
' Exec_Curve, in that order, and the Dot_PRun overloads share the Dot_S table, the row counter
' SNum and the DotBusy flag.
Imports CSharp_DotNet
Imports System.Runtime.InteropServices
Imports XT_MotionControler_Client_Lib
Imports System.Threading.Thread
Imports HiddenStrings.StringTable

Partial Public Class XTControler
    ''' <summary>
    ''' 5轴插补运动
    ''' </summary>
    Public Shared Function XT_Line5(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByVal TargetPos1 As Double,
                                                   ByVal TargetPos2 As Double, ByVal TargetPos3 As Double, ByVal TargetPos4 As Double, ByVal TargetPos5 As Double, ByVal Vel As Double, iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean
        ' Straight-line interpolation of five axes, one target per axis. Returns True once the
        ' command has been issued and False when any precondition fails. It throws only for a
        ' non-positive Vel. Value1 and Value2 are filled by the buffer query further down.
        Dim Value1 As Integer, Value2 As Integer

        ' Any of these failures returns False before anything is sent to the controller, so no
        ' axis field is changed.
        If PLCRun = False Or Axis1.RDY.Input = False Or Axis2.RDY.Input = False Or Axis3.RDY.Input = False Or Axis4.RDY.Input = False Or Axis5.RDY.Input = False Then
            Return False
        End If


        ' Homing is required only for absolute moves. A relative move is accepted on unhomed axes
        ' because its target is built from each axis's Target_Position.
        If (Axis1.Home_OK = False Or Axis2.Home_OK = False Or Axis3.Home_OK = False Or Axis4.Home_OK = False Or Axis5.Home_OK = False) And Posi_Mode = Posi_Mode.绝对 Then
            Return False
        End If

        ' Busy on any one axis rejects the whole move, so no axis is partly commanded.
        If Axis1.Busy Or Axis2.Busy Or Axis3.Busy Or Axis4.Busy Or Axis5.Busy Then
            Return False
        End If

        ' Unlike the arc functions, this check throws even when Simulation is set.
        If Vel <= 0 Then Throw New ArgumentException(Lookup(118986))


        ' The move goes on only when the query reports Value1 = 0 and Value2 = 1. Any other pair,
        ' for example Value1 = 2, returns False before any command is sent.
        XT_Controler.GetThreadInsBufferRemainCount(iDMC, Value1, Value2)
        If Value2 <> 1 Or Value1 <> 0 Then
            Return False
        End If

        ' Parallel arrays indexed 0 to 4, one slot per axis in the order Axis1 to Axis5.
        ' TILL_INTERPOLATION_S receives them together with Axis.Length, which is 5.
        Dim Axis(4) As Integer
        Dim TargetPos(4) As Double
        Dim Vel1(4) As Double
        Dim Acc(4) As Double
        Dim Dec(4) As Double
        Dim Mode(4) As Integer

        Axis(0) = Axis1.ID
        Axis(1) = Axis2.ID
        Axis(2) = Axis3.ID
        Axis(3) = Axis4.ID
        Axis(4) = Axis5.ID
        ' Each axis speed is Vel capped at that axis's SSpeed. With Vel 200 and SSpeed 150 the
        ' slot gets 150; with Vel 100 it gets 100.
        If Vel > Axis1.SSpeed Then
            Vel1(0) = Axis1.SSpeed
        Else
            Vel1(0) = Vel
        End If

        If Vel > Axis2.SSpeed Then
            Vel1(1) = Axis2.SSpeed
        Else
            Vel1(1) = Vel
        End If

        If Vel > Axis3.SSpeed Then
            Vel1(2) = Axis3.SSpeed
        Else
            Vel1(2) = Vel
        End If

        If Vel > Axis4.SSpeed Then
            Vel1(3) = Axis4.SSpeed
        Else
            Vel1(3) = Vel
        End If

        If Vel > Axis5.SSpeed Then
            Vel1(4) = Axis5.SSpeed
        Else
            Vel1(4) = Vel
        End If

        Acc(0) = Axis1.Acc
        Acc(1) = Axis2.Acc
        Acc(2) = Axis3.Acc
        Acc(3) = Axis4.Acc
        Acc(4) = Axis5.Acc

        ' Deceleration is twenty times the axis acceleration, so Acc 500 gives Dec 10000. Every
        ' move function in this class uses the same factor.
        Dec(0) = Axis1.Acc * 20
        Dec(1) = Axis2.Acc * 20
        Dec(2) = Axis3.Acc * 20
        Dec(3) = Axis4.Acc * 20
        Dec(4) = Axis5.Acc * 20

        ' Every axis gets mode 1 in every move function here.
        Mode(0) = 1
        Mode(1) = 1
        Mode(2) = 1
        Mode(3) = 1
        Mode(4) = 1

        ' The branch only decides how TargetPos is filled. Both branches then send the same stop
        ' and interpolation calls.
        Select Case Posi_Mode

            Case Posi_Mode.绝对

                TargetPos(0) = TargetPos1
                TargetPos(1) = TargetPos2
                TargetPos(2) = TargetPos3
                TargetPos(3) = TargetPos4
                TargetPos(4) = TargetPos5

                ' TILLSTOP is sent to each of the five axes before the interpolation call, in both
                ' branches.
                XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                XT_Controler.TILLSTOP(iDMC, Axis3.ID)
                XT_Controler.TILLSTOP(iDMC, Axis4.ID)
                XT_Controler.TILLSTOP(iDMC, Axis5.ID)
                ' The trailing group arguments take Vel1(0), Acc(0) and Dec(0), so the first
                ' axis's capped speed and ramps are passed as the group values.
                XT_Controler.TILL_INTERPOLATION_S(iDMC, TargetPos, Axis, Axis.Length, 1, Vel1, Acc, Dec, Mode, Vel1(0), Acc(0), Dec(0), 0)
                ' TargetPos on the axis objects is written only after the command is sent, on this
                ' success path.
                Axis1.TargetPos = TargetPos1
                Axis2.TargetPos = TargetPos2
                Axis3.TargetPos = TargetPos3
                Axis4.TargetPos = TargetPos4
                Axis5.TargetPos = TargetPos5

            Case Posi_Mode.相对

                TargetPos(0) = TargetPos1
                TargetPos(1) = TargetPos2
                TargetPos(2) = TargetPos3
                TargetPos(3) = TargetPos4
                TargetPos(4) = TargetPos5

                ' Relative targets are offsets from each axis's Target_Position. An offset of 10
                ' on an axis whose Target_Position is 250 commands 260.
                TargetPos(0) += Axis1.Target_Position
                TargetPos(1) += Axis2.Target_Position
                TargetPos(2) += Axis3.Target_Position
                TargetPos(3) += Axis4.Target_Position
                TargetPos(4) += Axis5.Target_Position

                XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                XT_Controler.TILLSTOP(iDMC, Axis3.ID)
                XT_Controler.TILLSTOP(iDMC, Axis4.ID)
                XT_Controler.TILLSTOP(iDMC, Axis5.ID)
                XT_Controler.TILL_INTERPOLATION_S(iDMC, TargetPos, Axis, Axis.Length, 1, Vel1, Acc, Dec, Mode, Vel1(0), Acc(0), Dec(0), 0)
                ' The stored TargetPos is the same target that was commanded above, built from
                ' Target_Position.
                Axis1.TargetPos = TargetPos(0)
                Axis2.TargetPos = TargetPos(1)
                Axis3.TargetPos = TargetPos(2)
                Axis4.TargetPos = TargetPos(3)
                Axis5.TargetPos = TargetPos(4)

        End Select

        ' Set only after a command path has run. Every earlier return leaves MyBusyTemp and
        ' MyBusyTickCount as they were.
        Axis1.MyBusyTemp = True
        Axis2.MyBusyTemp = True
        Axis3.MyBusyTemp = True
        Axis4.MyBusyTemp = True
        Axis5.MyBusyTemp = True


        ' Each axis gets its own GetTickCount call, so the stored timestamps can differ by a tick.
        Axis1.MyBusyTickCount = GetTickCount()
        Axis2.MyBusyTickCount = GetTickCount()
        Axis3.MyBusyTickCount = GetTickCount()
        Axis4.MyBusyTickCount = GetTickCount()
        Axis5.MyBusyTickCount = GetTickCount()

        Return True
    End Function


    ''' <summary>
    ''' Two-axis arc defined by an end point and a center. Unlike XT_Line5, speeds are not capped
    ''' against Vel: each axis slot in Vel1 gets its own SSpeed, and Vel goes to the appended arc.
    ''' </summary>
    Public Shared Function XT_Arc_Move(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByVal TargetPosX As Double, ByVal TargetPosY As Double, ByVal CenPosX As Double, ByVal CenPosY As Double, ByVal Vel As Double, ByVal Arc_Dir As Arc_Dir, Circle As Integer, iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean
        Dim Axis(1) As Integer
        Dim CenPos(1) As Double
        Dim TargetPos(1) As Double
        Dim Vel1(1) As Double
        Dim Acc(1) As Double
        Dim Dec(1) As Double
        Dim Mode(1) As Integer
        Dim Index As Integer
        Dim Value1 As Integer, Value2 As Integer
        If PLCRun = False Or AxisX.RDY.Input = False Or AxisY.RDY.Input = False Then
            Return False
        End If

        If (AxisX.Home_OK = False Or AxisY.Home_OK = False) And Posi_Mode = Posi_Mode.绝对 Then
            Return False
        End If

        If AxisX.Busy Or AxisY.Busy Then
            Return False
        End If

        ' A non-positive Vel is rejected only outside Simulation. In Simulation it passes through
        ' to Append_Arc_Center.
        If Vel <= 0 And Simulation = False Then
            Throw New ArgumentException(Lookup(119032))
        End If
        XT_Controler.GetThreadInsBufferRemainCount(iDMC, Value1, Value2)
        If Value2 <> 1 Or Value1 <> 0 Then
            Return False
        End If

        Axis(0) = AxisX.ID
        Axis(1) = AxisY.ID


        Vel1(0) = AxisX.SSpeed
        Vel1(1) = AxisY.SSpeed

        Acc(0) = AxisX.Acc
        Acc(1) = AxisY.Acc

        Dec(0) = AxisX.Acc * 20
        Dec(1) = AxisY.Acc * 20

        Mode(0) = 1
        Mode(1) = 1


        ' Curve parameters are set before the arc is appended and the curve executed. The second
        ' argument (0) and the per-axis arrays are the same for both branches.
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Curve_Param(iDMC, 0, Axis.Length, Axis, Vel1, Acc, Dec, Mode)

        Select Case Posi_Mode
            Case Posi_Mode.绝对

                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY

                CenPos(0) = CenPosX
                CenPos(1) = CenPosY
                ' Direction is passed as 1 - Arc_Dir, so an Arc_Dir valued 0 is sent as 1 and one
                ' valued 1 is sent as 0. Circle and Vel are passed through unchanged.
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_Center(iDMC, Axis.Length, Axis, CenPos, TargetPos, 1 - Arc_Dir, Circle, Vel, 0, -1, Index)
                ' Exec_Curve gets iDMC twice, and iDMC + Card.MaxInterpolationGroup as its third
                ' argument. For example, iDMC 1 with MaxInterpolationGroup 8 gives 9.
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


            Case Posi_Mode.相对
                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY

                TargetPos(0) += AxisX.Target_Position
                TargetPos(1) += AxisY.Target_Position


                CenPos(0) = CenPosX
                CenPos(1) = CenPosY

                ' In relative mode the center is offset from Target_Position just like the end
                ' point. With Target_Position (100, 50), center (10, 0) and end (20, 0), the arc
                ' goes to (120, 50) around (110, 50).
                CenPos(0) += AxisX.Target_Position
                CenPos(1) += AxisY.Target_Position

                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_Center(iDMC, Axis.Length, Axis, CenPos, TargetPos, 1 - Arc_Dir, Circle, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


        End Select

        ' Both axes are marked busy and timestamped only after Exec_Curve has been called.
        AxisX.MyBusyTemp = True
        AxisY.MyBusyTemp = True

        AxisX.MyBusyTickCount = GetTickCount()
        AxisY.MyBusyTickCount = GetTickCount()
        Return True
    End Function


    Public Shared Function XT_Arc_Move(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByVal TargetPosX As Double, ByVal TargetPosY As Double, ByVal TargetPosZ As Double, ByVal CenPosX As Double, ByVal CenPosY As Double, ByVal Vel As Double, ByVal Arc_Dir As Arc_Dir, ByVal Circle As Integer, iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean
        ' Three-axis center arc. The center array holds only X and Y, while the target holds X, Y
        ' and Z. All three axes go into Set_Curve_Param and Append_Arc_Center.
        Dim Axis(2) As Integer
        Dim CenPos(1) As Double
        Dim TargetPos(2) As Double
        Dim Vel1(2) As Double
        Dim Acc(2) As Double
        Dim Dec(2) As Double
        Dim Mode(2) As Integer
        Dim Index As Integer
        Dim Value1 As Integer, Value2 As Integer
        If PLCRun = False Or AxisX.RDY.Input = False Or AxisY.RDY.Input = False Or AxisZ.RDY.Input = False Then
            Return False
        End If

        If (AxisX.Home_OK = False Or AxisY.Home_OK = False Or AxisZ.Home_OK = False) And Posi_Mode = Posi_Mode.绝对 Then
            Return False
        End If

        If AxisX.Busy Or AxisY.Busy Or AxisZ.Busy Then
            Return False
        End If

        If Vel <= 0 And Simulation = False Then
            Throw New ArgumentException(Lookup(119032))
        End If
        XT_Controler.GetThreadInsBufferRemainCount(iDMC, Value1, Value2)
        If Value2 <> 1 Or Value1 <> 0 Then
            Return False
        End If

        Axis(0) = AxisX.ID
        Axis(1) = AxisY.ID
        Axis(2) = AxisZ.ID

        ' As in the two-axis version, each axis slot gets its own SSpeed and Vel goes to the
        ' appended arc.
        Vel1(0) = AxisX.SSpeed
        Vel1(1) = AxisY.SSpeed
        Vel1(2) = AxisZ.SSpeed

        Acc(0) = AxisX.Acc
        Acc(1) = AxisY.Acc
        Acc(2) = AxisZ.Acc

        Dec(0) = AxisX.Acc * 20
        Dec(1) = AxisY.Acc * 20
        Dec(2) = AxisZ.Acc * 20

        Mode(0) = 1
        Mode(1) = 1
        Mode(2) = 1


        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Curve_Param(iDMC, 0, Axis.Length, Axis, Vel1, Acc, Dec, Mode)

        Select Case Posi_Mode
            Case Posi_Mode.绝对

                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY
                TargetPos(2) = TargetPosZ

                CenPos(0) = CenPosX
                CenPos(1) = CenPosY

                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_Center(iDMC, Axis.Length, Axis, CenPos, TargetPos, 1 - Arc_Dir, Circle, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


            Case Posi_Mode.相对

                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY
                TargetPos(2) = TargetPosZ

                TargetPos(0) += AxisX.Target_Position
                TargetPos(1) += AxisY.Target_Position
                TargetPos(2) += AxisZ.Target_Position

                ' Only X and Y of the center are offset, since there is no Z center coordinate.
                CenPos(0) = CenPosX
                CenPos(1) = CenPosY

                CenPos(0) += AxisX.Target_Position
                CenPos(1) += AxisY.Target_Position

                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_Center(iDMC, Axis.Length, Axis, CenPos, TargetPos, 1 - Arc_Dir, Circle, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


        End Select

        ' All three axes are marked, Z included.
        AxisX.MyBusyTemp = True
        AxisY.MyBusyTemp = True
        AxisZ.MyBusyTemp = True

        AxisX.MyBusyTickCount = GetTickCount()
        AxisY.MyBusyTickCount = GetTickCount()
        AxisZ.MyBusyTickCount = GetTickCount()
        Return True
    End Function



    Public Shared Function XT_Arc_Move_Pass(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByVal PassPosX As Double, ByVal PassPosY As Double, ByVal TargetPosX As Double, ByVal TargetPosY As Double, ByVal Vel As Double, iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean
        ' Arc defined by a pass point and an end point instead of a center. No direction or circle
        ' count is taken from the caller.
        Dim Axis(1) As Integer
        Dim PassPos(1) As Double
        Dim TargetPos(1) As Double
        Dim Vel1(1) As Double
        Dim Acc(1) As Double
        Dim Dec(1) As Double
        Dim Mode(1) As Integer
        Dim Index As Integer
        Dim Value1 As Integer, Value2 As Integer
        If PLCRun = False Or AxisX.RDY.Input = False Or AxisY.RDY.Input = False Then
            Return False
        End If

        If (AxisX.Home_OK = False Or AxisY.Home_OK = False) And Posi_Mode = Posi_Mode.绝对 Then
            Return False
        End If

        If AxisX.Busy Or AxisY.Busy Then
            Return False
        End If

        ' Same Simulation exemption as the center arcs.
        If Vel <= 0 And Simulation = False Then
            Throw New ArgumentException(Lookup(119084))
        End If
        XT_Controler.GetThreadInsBufferRemainCount(iDMC, Value1, Value2)
        If Value2 <> 1 Or Value1 <> 0 Then
            Return False
        End If

        Axis(0) = AxisX.ID
        Axis(1) = AxisY.ID

        Vel1(0) = AxisX.SSpeed
        Vel1(1) = AxisY.SSpeed

        Acc(0) = AxisX.Acc
        Acc(1) = AxisY.Acc

        Dec(0) = AxisX.Acc * 20
        Dec(1) = AxisY.Acc * 20

        Mode(0) = 1
        Mode(1) = 1


        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Curve_Param(iDMC, 0, Axis.Length, Axis, Vel1, Acc, Dec, Mode)

        Select Case Posi_Mode
            Case Posi_Mode.绝对

                PassPos(0) = PassPosX
                PassPos(1) = PassPosY

                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY

                ' Append_Arc_3Pos gets PassPos and TargetPos with a fixed 0 before Vel, where the
                ' center variants pass the direction and Circle. The trailing 0 and -1 are the
                ' same as in the center arcs.
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_3Pos(iDMC, Axis.Length, Axis, PassPos, TargetPos, 0, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


            Case Posi_Mode.相对
                PassPos(0) = PassPosX
                PassPos(1) = PassPosY

                ' Both the pass point and the end point are offsets from Target_Position.
                ' Target_Position (100, 100), pass (5, 5) and end (10, 0) give absolute points
                ' (105, 105) and (110, 100).
                PassPos(0) += AxisX.Target_Position
                PassPos(1) += AxisY.Target_Position

                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY

                TargetPos(0) += AxisX.Target_Position
                TargetPos(1) += AxisY.Target_Position

                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_3Pos(iDMC, Axis.Length, Axis, PassPos, TargetPos, 0, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


        End Select

        AxisX.MyBusyTemp = True
        AxisY.MyBusyTemp = True

        AxisX.MyBusyTickCount = GetTickCount()
        AxisY.MyBusyTickCount = GetTickCount()
        Return True
    End Function
    Public Shared Function XT_Arc_Move_Pass(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByVal PassPosX As Double, ByVal PassPosY As Double, ByVal PassPosZ As Double, ByVal TargetPosX As Double, ByVal TargetPosY As Double, ByVal TargetPosZ As Double, ByVal Vel As Double, iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean
        ' Three-axis pass-point arc. Unlike the three-axis center arc, both the pass point and the
        ' target carry a Z coordinate, and all three are offset in relative mode.
        Dim Axis(2) As Integer
        Dim PassPos(2) As Double
        Dim TargetPos(2) As Double
        Dim Vel1(2) As Double
        Dim Acc(2) As Double
        Dim Dec(2) As Double
        Dim Mode(2) As Integer
        Dim Index As Integer
        Dim Value1 As Integer, Value2 As Integer
        If PLCRun = False Or AxisX.RDY.Input = False Or AxisY.RDY.Input = False Or AxisZ.RDY.Input = False Then
            Return False
        End If

        If (AxisX.Home_OK = False Or AxisY.Home_OK = False Or AxisZ.Home_OK = False) And Posi_Mode = Posi_Mode.绝对 Then
            Return False
        End If

        If AxisX.Busy Or AxisY.Busy Or AxisZ.Busy Then
            Return False
        End If

        If Vel <= 0 And Simulation = False Then
            Throw New ArgumentException(Lookup(119084))
        End If
        XT_Controler.GetThreadInsBufferRemainCount(iDMC, Value1, Value2)
        If Value2 <> 1 Or Value1 <> 0 Then
            Return False
        End If

        Axis(0) = AxisX.ID
        Axis(1) = AxisY.ID
        Axis(2) = AxisZ.ID

        Vel1(0) = AxisX.SSpeed
        Vel1(1) = AxisY.SSpeed
        Vel1(2) = AxisZ.SSpeed

        Acc(0) = AxisX.Acc
        Acc(1) = AxisY.Acc
        Acc(2) = AxisZ.Acc

        Dec(0) = AxisX.Acc * 20
        Dec(1) = AxisY.Acc * 20
        Dec(2) = AxisZ.Acc * 20

        Mode(0) = 1
        Mode(1) = 1
        Mode(2) = 1


        ' Set_Curve_Param comes before Append_Arc_3Pos and Exec_Curve, as in each arc function
        ' here.
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Curve_Param(iDMC, 0, Axis.Length, Axis, Vel1, Acc, Dec, Mode)

        Select Case Posi_Mode
            Case Posi_Mode.绝对

                PassPos(0) = PassPosX
                PassPos(1) = PassPosY
                PassPos(2) = PassPosZ


                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY
                TargetPos(2) = TargetPosZ


                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_3Pos(iDMC, Axis.Length, Axis, PassPos, TargetPos, 0, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


            Case Posi_Mode.相对
                PassPos(0) = PassPosX
                PassPos(1) = PassPosY
                PassPos(2) = PassPosZ

                ' Z of the pass point is offset too, so the relative arc can leave the XY plane.
                PassPos(0) += AxisX.Target_Position
                PassPos(1) += AxisY.Target_Position
                PassPos(2) += AxisZ.Target_Position

                TargetPos(0) = TargetPosX
                TargetPos(1) = TargetPosY
                TargetPos(2) = TargetPosZ

                TargetPos(0) += AxisX.Target_Position
                TargetPos(1) += AxisY.Target_Position
                TargetPos(2) += AxisZ.Target_Position

                XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Arc_3Pos(iDMC, Axis.Length, Axis, PassPos, TargetPos, 0, Vel, 0, -1, Index)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)


        End Select

        AxisX.MyBusyTemp = True
        AxisY.MyBusyTemp = True
        AxisZ.MyBusyTemp = True

        AxisX.MyBusyTickCount = GetTickCount()
        AxisY.MyBusyTickCount = GetTickCount()
        AxisZ.MyBusyTickCount = GetTickCount()
        Return True
    End Function


    ''' <summary>
    ''' Runs one step of a point move for a single axis and is meant to be called repeatedly. Each
    ''' call works on row SNum of Dot_S and then advances SNum. Column 0 of the row is the active
    ''' flag; these subs set only column 0, while columns 1 and 2 are only tested and cleared.
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional Link As Boolean = False)
        ' When PLCRun is False nothing is touched, not even SNum.
        If PLCRun Then
            If EN = False Then '不使能
                ' A non-linked call that had any flag set in its row releases DotBusy when
                ' disabled. A linked call never changes DotBusy here.
                If Not Link And (Dot_S(SNum, 0) Or Dot_S(SNum, 1) Or Dot_S(SNum, 2)) Then DotBusy = False
                Dot_S(SNum, 0) = False
                Dot_S(SNum, 1) = False
                Dot_S(SNum, 2) = False
            End If
            ' A linked step starts only while DotBusy is already True, which within these subs
            ' only a non-linked step sets. The linked step never sets or clears DotBusy itself.
            If Link Then '已联动，无需等待轴1轴2同时执行
                If Run And DotBusy And Dot_S(SNum, 0) = False And Dot_S(SNum, 1) = False And Dot_S(SNum, 2) = False And EN Then
                    Dot_S(SNum, 0) = True
                End If
                ' DotMove is called on every pass while the row is active. The row stays active
                ' until the axis reports DotFlag(RunNum).
                If Dot_S(SNum, 0) And EN Then
                    DotMove(Axis, RunNum)
                    If Axis.DotFlag(RunNum) Then
                        Dot_S(SNum, 0) = False
                    End If
                End If

            Else
                ' A non-linked step claims DotBusy, so while it runs no other non-linked row can
                ' start. The claim and the first DotMove happen in the same call.
                If Run And DotBusy = False And Dot_S(SNum, 0) = False And Dot_S(SNum, 1) = False And Dot_S(SNum, 2) = False And EN Then
                    DotBusy = True
                    Dot_S(SNum, 0) = True
                End If
                ' Example: on the first call Run and EN are True and DotBusy is False, so DotBusy
                ' and Dot_S(row, 0) become True and DotMove runs. Later calls keep calling DotMove
                ' until DotFlag(RunNum) is True, which clears the row.
                If Dot_S(SNum, 0) And EN Then
                    DotMove(Axis, RunNum)
                    If Axis.DotFlag(RunNum) Then
                        Dot_S(SNum, 0) = False
                        ' DotBusy is released here, when the step completes, or when EN clears the
                        ' row.
                        DotBusy = False
                    End If
                End If
            End If
            ' SNum advances once per call while PLCRun is True. Each call in a sequence therefore
            ' uses its own row, chosen by how many calls came before it.
            SNum += 1
        End If
    End Sub

    ''' <summary>
    ''' Two-axis overload of the same state machine. Both axes are driven by the same RunNum.
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional Link As Boolean = False)
        If PLCRun Then
            If EN = False Then '不使能
                If Not Link And (Dot_S(SNum, 0) Or Dot_S(SNum, 1) Or Dot_S(SNum, 2)) Then DotBusy = False
                Dot_S(SNum, 0) = False
                Dot_S(SNum, 1) = False
                Dot_S(SNum, 2) = False
            End If
            If Link Then '已联动，无需等待轴1轴2同时执行
                ' Run, DotBusy and EN must all be True and the row clear, so a row that is already
                ' active is not restarted.
                If Run And DotBusy And EN And Dot_S(SNum, 0) = False And Dot_S(SNum, 1) = False And Dot_S(SNum, 2) = False Then
                    Dot_S(SNum, 0) = True
                End If
                If Dot_S(SNum, 0) And EN Then
                    DotMove(Axis1, RunNum)
                    DotMove(Axis2, RunNum)
                    ' The row finishes only when both DotFlags are True. Both DotMove calls above
                    ' run on every pass, even after one axis has finished.
                    If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) Then
                        Dot_S(SNum, 0) = False
                    End If
                End If

            Else
                If Run And DotBusy = False And EN And Dot_S(SNum, 0) = False And Dot_S(SNum, 1) = False And Dot_S(SNum, 2) = False Then
                    DotBusy = True
                    Dot_S(SNum, 0) = True
                End If
                If Dot_S(SNum, 0) And EN Then
                    DotMove(Axis1, RunNum)
                    DotMove(Axis2, RunNum)
                    ' DotBusy is released only when both axes are done, or when EN clears the row.
                    If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) Then
                        Dot_S(SNum, 0) = False
                        DotBusy = False
                    End If
                End If
            End If
            ' Same row advance as in the one-axis overload.
            SNum += 1
        End If
    End Sub

    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional Link As Boolean = False)
        ' Three-axis overload with the same flow. Completion needs DotFlag(RunNum) on all three
        ' axes.
        If PLCRun Then
            If EN = False Then '不使能
                If Not Link And (Dot_S(SNum, 0) Or Dot_S(SNum, 1) Or Dot_S(SNum, 2)) Then DotBusy = False
                Dot_S(SNum, 0) = False
                Dot_S(SNum, 1) = False
                Dot_S(SNum, 2) = False
            End If
            If Link Then '已联动，无需等待轴1轴2同时执行
                If Run And DotBusy And EN And Dot_S(SNum, 0) = False And Dot_S(SNum, 1) = False And Dot_S(SNum, 2) = False Then
                    Dot_S(SNum, 0) = True
                End If
                If Dot_S(SNum, 0) And EN Then
                    DotMove(Axis1, RunNum)
                    DotMove(Axis2, RunNum)
                    DotMove(Axis3, RunNum)
                    If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) Then
                        Dot_S(SNum, 0) = False
                    End If
                End If

            Else
                ' Same claim rule as the other overloads: only one non-linked row can hold DotBusy
                ' at a time.
                If Run And DotBusy = False And EN And Dot_S(SNum, 0) = False And Dot_S(SNum, 1) = False And Dot_S(SNum, 2) = False Then
                    DotBusy = True
                    Dot_S(SNum, 0) = True
                End If
                If Dot_S(SNum, 0) And EN Then
                    DotMove(Axis1, RunNum)
                    DotMove(Axis2, RunNum)
                    DotMove(Axis3, RunNum)
                    If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) Then
                        Dot_S(SNum, 0) = False
                        DotBusy = False
                    End If
                End If
            End If
            ' Same row advance as in the other overloads.
            SNum += 1
        End If
    End Sub

End Class
