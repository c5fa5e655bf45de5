Imports XT_Controler = XT_MotionControler_Client_Lib.XT_Controler

''' <summary>The controller's start check, its error report and the axis units.</summary>
Partial Public Class XTControler
    Private Shared ReadOnly Units As String() = {"mm", "deg", "pulse"}

    ''' <summary>Axis unit Index: 0 mm, 1 deg, 2 pulse.</summary>
    Public Shared Function UnitStr(Index As Integer) As String
        Return Units(Index)
    End Function

    ''' <summary>Cards found: 1 once Init has reached the card, else 0.</summary>
    Public Shared ReadOnly Property CardCount As Integer
        Get
            Return If(Card Is Nothing, 0, 1)
        End Get
    End Property

    ''' <summary>Starts the communication with the card: true when it reports its version.</summary>
    Private Shared Function StartPCIE() As Boolean
        Dim Server, Slaver As ULong
        Return XT_Controler.GetControlServerVersionNum(Server, Slaver)
    End Function

    ''' <summary>The controller's error report goes to the log.</summary>
    Private Shared Sub ErrorMsg(nErrorCode As Integer, strErrorMsg As String)
        PLC.AddLog("XT " & nErrorCode & ": " & strErrorMsg, Log_db.LogType.Program0)
    End Sub

    ''' <summary>Hidden-string lookup left in the code: it decodes nothing.</summary>
    Private Shared Function VB1(Id As Integer) As String
        Return ""
    End Function

    ''' <summary>A rotary axis's position folded into its range (RotationMinPos to RotationMaxPos).</summary>
    Private Shared Function GetCircularValue(Axis As XT_Axis, Value As Double) As Double
        Return Cal_Ring_Range(Value, Axis.RotationMinPos, Axis.RotationMaxPos)
    End Function
End Class
