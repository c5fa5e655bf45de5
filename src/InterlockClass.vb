''' <summary>
''' PLCメモリ内データ
''' </summary>
Public Class InterlockClass
    '    Reserved_R0  ,0
    '[ R0000 = R0007 :受給インターロック ]
    '    Receivable_R ,1
    '    Receive_Handling_R ,2
    '    Refuse_R ,3
    '    Reserved_R4 ,4
    '    Request_Left_R ,5
    '    Request_Right_R ,6
    '    Reserved_R7 ,7
    '[ R0008 = R000F :受給インターロック ]
    '    Receive_Ready_R ,8
    '    Receive_Cancel_R ,9
    '    Reserved_RA ,A
    '    Reserved_RB ,B
    '    Reserved_RC ,C
    '    Reserved_RD ,D
    '    R_Transfer_Interlock_R ,E
    '    R_Stage_Interlock_R ,F

    '    Reserved_S0 ,0
    '[ S0000 = S0007 :受給インターロック ]
    '    Sendable_S ,1
    '    Send_Handling_S ,2
    '    Reserved_S3 ,3
    '    Reserved_S4 ,4
    '    Supply_Left_S ,5
    '    Supply_Right_S ,6
    '    Production_End_S ,7
    '[ S0008 = S000F :受給インターロック ]
    '    Left_Panel_NG_S ,8
    '    Right_Panel_NG_S ,9
    '    Send_Ready_S ,A
    '    Send_Cancel_S ,B
    '    Reserved_SC_S ,C
    '    Reserved_SD_S ,D
    '    S_Transfer_Interlock ,E
    '    S_Stage_Interlock ,F


    Public Reserved_R0 As Boolean

    Public Receivable_R As Boolean
    Public Receive_Handling_R As Boolean
    Public Refuse_R As Boolean
    Public Reserved_R4 As Boolean
    Public Request_Left_R As Boolean
    Public Request_Right_R As Boolean
    ''' <summary>
    ''' Receive_Ready_R and Receive_Cancel_R are bits 8 and 9 of the receive word in the map above.
    ''' </summary>
    Public Receive_Ready_R As Boolean
    Public Receive_Cancel_R As Boolean
    Public Reserved_RC As Boolean
    Public Reserved_RD As Boolean
    ''' <summary>
    ''' Transfer and stage interlocks are bits E and F of the receive word.
    ''' </summary>
    Public R_Transfer_Interlock_R As Boolean
    Public R_Stage_Interlock_R As Boolean
    Public Reserved_S0 As Boolean

    Public Sendable_S As Boolean
    Public Send_Handling_S As Boolean
    Public Reserved_S3 As Boolean
    Public Reserved_S4 As Boolean
    Public Supply_Left_S As Boolean
    Public Supply_Right_S As Boolean
    Public Production_End_S As Boolean
    ''' <summary>
    ''' The two panel NG flags are bits 8 and 9 of the send word, right after Production_End_S at
    ''' bit 7.
    ''' </summary>
    Public Left_Panel_NG_S As Boolean
    Public Right_Panel_NG_S As Boolean
    Public Send_Ready_S As Boolean
    Public Send_Cancel_S As Boolean
    Public Reserved_SC_S As Boolean
    Public Reserved_SD_S As Boolean
    ''' <summary>
    ''' These send-side interlocks are bits E and F despite having no _S suffix.
    ''' </summary>
    Public S_Transfer_Interlock As Boolean
    Public S_Stage_Interlock As Boolean

End Class
