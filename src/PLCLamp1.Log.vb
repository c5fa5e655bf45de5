''' <summary>
''' The rest of PLCLamp1: its default address and the pieces of the log line written when a click
''' inverts a bit ("[name]X12.03 的状态由 True 改为 False").
''' </summary>
Partial Class PLCLamp1

    Private Const addr_C As Double = 0
    Private Const Connect_Str As String = "的状态由"
    Private Const Reversal_Str As String = "改为"
    ''' <summary>
    ''' Each area has an opening piece ending in "[" and a closing piece that starts with "]" and
    ''' ends in the area's address prefix, so the name goes between them and the address follows.
    ''' </summary>
    Private Const X_Str As String = "将输入[", X_State As String = "]X"
    Private Const Y_Str As String = "将输出[", Y_State As String = "]Y"
    Private Const R_Str As String = "将内部继电器[", R_State As String = "]R"
    Private Const HR_Str As String = "将保持继电器[", HR_State As String = "]HR"
    Private Const S_Str As String = "将步进继电器[", S_State As String = "]S"
    Private Const L_Str As String = "将连接继电器[", L_State As String = "]L"
    Private Const DT_Str As String = "将数据寄存器位[", DT_State As String = "]DT"
    Private Const LW_Str As String = "将链接寄存器位[", LW_State As String = "]LW"
    Private Const T_Str As String = "将定时器[", T_State As String = "]T"
    Private Const TS_Str As String = "将定时器预设位[", TS_State As String = "]TS"
    ''' <summary>
    ''' The TS1 prefix ends in an underscore, which keeps its address apart from the 1 in the
    ''' prefix.
    ''' </summary>
    Private Const TS1_Str As String = "将定时器预设1位[", TS1_State As String = "]TS1_"
    Private Const TE_Str As String = "将定时器数据位[", TE_State As String = "]TE"
    Private Const CT_Str As String = "将计数器[", CT_State As String = "]C"
    Private Const CS_Str As String = "将计数器预设位[", CS_State As String = "]CS"
    Private Const CE_Str As String = "将计数器数据位[", CE_State As String = "]CE"
    ''' <summary>
    ''' The axis pairs carry a third piece naming the jog direction, and their closing piece ends in
    ''' the axis word instead of an area prefix.
    ''' </summary>
    Private Const AJOG_P_Str As String = "将[", AJOG_P_State As String = "]轴", AJOG_P_State_X As String = "正向点动由"
    Private Const AJOG_N_Str As String = "将[", AJOG_N_State As String = "]轴", AJOG_N_State_X As String = "负向点动由"

End Class
