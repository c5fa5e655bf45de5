' Stand-in for the pulse valve controller (115200 baud). A request is a line "value(command " + LF;
' the answer is "( " + fields joined by "~72" + "~72" + LF. "(v " gives the valve fields (OP, MD,
' DC, DT, ONT, Cyc, GPC, Ds, VCR, VOR, VOC, Oc, each value at the column the program reads),
' "(TE " the heater fields (TEO, TD, TC, TH), "(ALARM " the alarm text; md, gpc, ont, cyc, ef,
' ope, te, td, ds, VCR, DcR and DoR store their value and echo it; anything else is answered NG.
Imports System.Globalization

Namespace Devices
    Public Class EfdValveController
        Inherits SerialDevice

        Public PowerOn As Boolean = True, ValveOn As Boolean, HeaterOn As Boolean
        Public Mode As Integer = 1, CloseNum As Integer, OpenNum As Integer
        Public OnTime As Double = 5, Cycle As Double = 10, DispenseCount As Integer, Stroke As Integer
        Public CloseRamp As Double, OpenRamp As Double, CloseVoltage As Integer, ShotsCount As Long
        Public TemperatureSV As Double = 25, Temperature As Double = 25, StackTemperature As Double = 25
        Public Alarm As String = "00"

        Private Shared Function F(v As Double, Pattern As String) As String
            Return v.ToString(Pattern, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function N(Text As String) As Double
            Dim v As Double
            Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, v)
            Return v
        End Function

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do
                Dim Line = TakeLine(Received, 10)
                If Line Is Nothing Then Exit Do
                Dim i = Line.IndexOf("("c)
                If i < 0 Then Continue Do
                Dim Value = Line.Substring(0, i).Trim(), Command = Line.Substring(i + 1).Trim()
                Dim Fields As String()
                Select Case Command
                    Case "v"
                        Fields = {"OP " & If(PowerOn, 1, 0), "MD" & Mode, "DC".PadRight(15) & CloseNum Mod 10, "DT".PadRight(15) & OpenNum Mod 10,
                            "ONT".PadRight(7) & F(OnTime, "0000.00"), "Cyc".PadRight(7) & F(Cycle, "0000.00"), "GPC".PadRight(7) & F(DispenseCount, "0000"),
                            "Ds".PadRight(15) & F(Stroke, "0000"), "VCR".PadRight(15) & F(CloseRamp, "0000.00"), "VOR".PadRight(15) & F(OpenRamp, "0000.00"),
                            "VOC".PadRight(15) & F(CloseVoltage, "000"), "Oc".PadRight(15) & F(ShotsCount, "0000000000")}
                    Case "TE"
                        Fields = {"TEO " & If(HeaterOn, 1, 0), "TD".PadRight(6) & F(TemperatureSV, "000.0"), "TC".PadRight(6) & F(Temperature, "000.0"), "TH".PadRight(8) & F(StackTemperature, "000.0")}
                    Case "ALARM" : Fields = {Alarm}
                    Case "md" : Mode = CInt(N(Value)) : Fields = {"MD" & Mode}
                    Case "gpc" : DispenseCount = CInt(N(Value)) : Fields = {"GPC " & Value}
                    Case "ont" : OnTime = N(Value) : Fields = {"ONT " & Value}
                    Case "cyc" : Cycle = N(Value) : Fields = {"CYC " & Value}
                    Case "ef"
                        ValveOn = Value = "1"
                        If ValveOn Then ShotsCount += 1
                        Fields = {"EF " & Value}
                    Case "ope" : PowerOn = Value = "1" : Fields = {"OPE " & Value}
                    Case "te" : HeaterOn = Value = "1" : Fields = {"TE " & Value}
                    Case "td" : TemperatureSV = N(Value) : Fields = {"TD " & Value}
                    Case "ds" : Stroke = CInt(N(Value)) : Fields = {"DS " & Value}
                    Case "VCR" : CloseVoltage = CInt(N(Value)) : Fields = {"VCR " & Value}
                    Case "DcR" : OpenRamp = N(Value) : Fields = {"DCR " & Value}
                    Case "DoR" : CloseRamp = N(Value) : Fields = {"DOR " & Value}
                    Case Else : Fields = {"NG"}
                End Select
                Send("( " & String.Join("~72", Fields) & "~72" & vbLf)
            Loop
        End Sub
    End Class
End Namespace
