' Stand-in for the string table cpp.CsCnCHhpp (exception messages used by XTControler.LineMove.vb);
' the texts are those given in the comments at the call sites.
Namespace cpp
    Public Class CsCnCHhpp
        Public Const strCHJ_XTJOGYDSD As String = "XT的运动速度必须设定大于零"
        Public Const strCHJ_XTYDSDSDDYL As String = "运动速度必须设定大于零"
        Public Const strCHJ_XTZXCBYD As String = "XT的运动速度必须设定大于零"
    End Class
End Namespace
