' Starts device stand-ins of stubs/Devices beside the program, until Enter is pressed.
' Usage: mono DeviceHost.exe Kind=Port ...   (serial ports are the stand-in's end of a socat pair;
' TCP stand-ins take a port number on 127.0.0.1)
' Kinds: Modbus, NT60, RS485, EFD, AOT, LK3000, Valve, Melsec, Robot.
Module DeviceHost
    Sub Main(Args As String())
        Dim Serial As New Dictionary(Of String, Func(Of Devices.SerialDevice)) From {
            {"Modbus", Function() New Devices.ModbusSlave}, {"NT60", Function() New Devices.NT60Drive(4)},
            {"RS485", Function() New Devices.RS485Bus}, {"EFD", Function() New Devices.EfdValveController},
            {"AOT", Function() New Devices.AotSensor}, {"LK3000", Function() New Devices.LK3000Sensor},
            {"Valve", Function() New Devices.ProportionalValveDevice}}
        For Each a In Args
            Dim Kind = a.Split("="c)(0), Port = a.Substring(Kind.Length + 1)
            Select Case Kind
                Case "Melsec" : Console.WriteLine("Melsec on " & New Devices.MelsecPlc().Start(CInt(Port)))
                Case "Robot" : Console.WriteLine("Robot on " & New Devices.RobotController().Start(CInt(Port)))
                Case Else
                    Serial(Kind)().Start(Port, If(Kind = "EFD", 115200, 9600))
                    Console.WriteLine(Kind & " on " & Port)
            End Select
        Next
        Console.ReadLine()
    End Sub
End Module
