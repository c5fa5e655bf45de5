''' <summary>
''' The dispensing tables of the machine (PLC.Dis), made from the [DISPENSING] and [DISPENSING#n]
''' sections of the settings file. Axes are numbers of XTControler.Card.Axis, outputs and inputs
''' are "node.channel" of the card's I/O nodes; lists are comma separated.
''' </summary>
Partial Public Class PLC
    Public Shared Dis() As Dispensing = {}

    ''' <summary>
    ''' Creates PLC.Dis(0 .. COUNT-1); Dis(n) runs on interpolation thread n. Called by the start
    ''' after the motion controller (InitMotion) and the recipes (Product1) are up.
    ''' </summary>
    Public Shared Sub InitDispensing()
        Dim Count As Integer = CInt(Val(GetINI("DISPENSING", "COUNT", "1", ConfigPath)))
        ' Val reads leading digits only, so a missing or non-numeric COUNT yields 0, and a zero or
        ' negative count resizes Dis to an empty array; COUNT 3 gives Dis(0) to Dis(2).
        ReDim Dis(Math.Max(Count, 0) - 1)
        For n = 0 To Dis.Length - 1
            Dim S As String = "DISPENSING#" & n
            Dim D As New Dispensing(n)
            D.Name = GetINI(S, "NAME", "Dis" & n, ConfigPath)
            D.ProgramNum = CInt(Val(GetINI(S, "PROGRAM", CStr(n), ConfigPath)))
            D.Mode = CShort(Val(GetINI(S, "MODE", CStr(Dispensing.TableMode.XYZ), ConfigPath)))
            ' Only table 0 gets default axes 0, 1 and 2 and the default valve "1.0"; every other
            ' table has empty lists unless its section names them.
            AddAxes(D.AxisX, GetINI(S, "AXIS_X", If(n = 0, "0", ""), ConfigPath))
            AddAxes(D.AxisY, GetINI(S, "AXIS_Y", If(n = 0, "1", ""), ConfigPath))
            AddAxes(D.AxisZ, GetINI(S, "AXIS_Z", If(n = 0, "2", ""), ConfigPath))
            AddAxes(D.AxisC, GetINI(S, "AXIS_C", "", ConfigPath))
            AddAxes(D.AxisA, GetINI(S, "AXIS_A", "", ConfigPath))
            AddAxes(D.AxisR, GetINI(S, "AXIS_R", "", ConfigPath))
            AddAxes(D.AxisExt, GetINI(S, "AXIS_EXT", "", ConfigPath))
            For Each V In Outputs(GetINI(S, "VALVE", If(n = 0, "1.0", ""), ConfigPath))
                D.Valve.Add(V)
            Next
            D.YOut.AddRange(Outputs(GetINI(S, "YOUT", "", ConfigPath)))
            ' Inputs are parsed inline rather than through Outputs because they come from the
            ' node's X array, checked with Input True.
            For Each Item In Split(GetINI(S, "XIN", "", ConfigPath), ",")
                Dim P = Split(Item.Trim, ".")
                If P.Length = 2 AndAlso IoChannel(P(0), P(1), True) Then D.XIn.Add(XTControler.Card.IoNode(CInt(P(0))).X(CInt(P(1))))
            Next
            ' Val returns 0 for a missing or malformed key, so unset positions and offsets sit at
            ' zero.
            D.WaitPos_Z = Val(GetINI(S, "WAIT_Z", "0", ConfigPath))
            D.DisPos_Z = Val(GetINI(S, "DIS_Z", "0", ConfigPath))
            D.Valve_offset.X = Val(GetINI(S, "VALVE_OFFSET_X", "0", ConfigPath))
            D.Valve_offset.Y = Val(GetINI(S, "VALVE_OFFSET_Y", "0", ConfigPath))
            D.Altimetry_offset.X = Val(GetINI(S, "ALTIMETRY_OFFSET_X", "0", ConfigPath))
            D.Altimetry_offset.Y = Val(GetINI(S, "ALTIMETRY_OFFSET_Y", "0", ConfigPath))
            D.OriginPos.X = Val(GetINI(S, "ORIGIN_X", "0", ConfigPath))
            D.OriginPos.Y = Val(GetINI(S, "ORIGIN_Y", "0", ConfigPath))
            D.OriginPos.Z = Val(GetINI(S, "ORIGIN_Z", "0", ConfigPath))
            Dis(n) = D
        Next
    End Sub

    Private Shared Sub AddAxes(List As List(Of XT_Axis), Numbers As String)
        ' Without a card every axis list stays empty.
        If XTControler.Card Is Nothing Then Exit Sub
        For Each Item In Split(Numbers, ",")
            Dim Num As Integer
            ' Blank, non-integer or out-of-range entries are skipped without error, and repeated
            ' numbers are added twice; "0, 3,x" with AxisCount 4 adds axes 0 and 3.
            If Integer.TryParse(Item.Trim, Num) AndAlso Num >= 0 AndAlso Num < XTControler.Card.AxisCount Then List.Add(XTControler.Card.Axis(Num))
        Next
    End Sub

    Private Shared Function Outputs(Channels As String) As List(Of XT_Y_Unit)
        Dim List As New List(Of XT_Y_Unit)
        For Each Item In Split(Channels, ",")
            ' Each entry must split into exactly two parts: "1.0" gives node 1, channel 0, while
            ' "1" or "1.0.2" is skipped.
            Dim P = Split(Item.Trim, ".")
            If P.Length = 2 AndAlso IoChannel(P(0), P(1), False) Then List.Add(XTControler.Card.IoNode(CInt(P(0))).Y(CInt(P(1))))
        Next
        Return List
    End Function

    ''' <summary>True when node.channel names an existing input (Input) or output of an I/O node.</summary>
    Private Shared Function IoChannel(Node As String, Channel As String, Input As Boolean) As Boolean
        Dim N, C As Integer
        ' Returning False when no card exists is what leaves Outputs and the XIn list empty in
        ' that case.
        If XTControler.Card Is Nothing OrElse Not Integer.TryParse(Node, N) OrElse Not Integer.TryParse(Channel, C) Then Return False
        If N < 0 OrElse N >= XTControler.Card.NodeCount Then Return False
        Dim Units As Array
        Try
            ' Both the X and Y arrays are held as Array so one bounds test below serves inputs and
            ' outputs; an ArgumentException from the node lookup counts as no channel.
            Units = If(Input, CType(XTControler.Card.IoNode(N).X, Array), XTControler.Card.IoNode(N).Y)
        Catch ex As ArgumentException
            Return False
        End Try
        ' A node whose chosen array is Nothing has no valid channels.
        Return Units IsNot Nothing AndAlso C >= 0 AndAlso C < Units.Length
    End Function
End Class
