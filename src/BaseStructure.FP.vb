''' <summary>
''' The frame constants FP_Server uses: device letters as they stand in its frames (X, Y, R, T, C,
''' D for DT, W plus X/Y/R for word areas), carriage return as the frame end, one received byte as
''' the receive-event threshold. FP_Type_Mix (the head of an MRC reply) has no known text and is
''' left empty.
''' </summary>
Partial Public Module BaseStructure
    Public Const Type_X As String = "X", Type_Y As String = "Y", Type_R As String = "R"
    Public Const Type_T As String = "T", Type_C As String = "C", Type_DT As String = "D"
    Public Const Type_W As String = "W", Type_WX As String = "WX", Type_WY As String = "WY", Type_WR As String = "WR"
    Public Const FP_Head As Integer = 1
    Public Const FP_End As String = vbCr
    Public Const FP_Type_Mix As String = ""
End Module
