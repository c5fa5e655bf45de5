' Lays out a fixed byte map of PLC data areas, device blocks and system flags on a shared memory
' region inherited from PLCAP.SharedMemory, and persists that region to a file under the startup
' folder. Each region's start constant follows on from the one before, and SaveNum is the total
' length. When PLC.Master is set, the constructor loads the file into memory, Save copies memory
' back to the file, and CloseAll clears state bits and releases the streams.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class SaveBase
    Inherits PLCAP.SharedMemory

    ''' <summary>
    ''' These four are created only in the constructor's master branch and stay Nothing otherwise,
    ''' which is why CloseAll tests each one.
    ''' </summary>
    Private ReadOnly Buffer As BufferedStream
    Private ReadOnly myFile As FileStream
    Private ReadOnly br As BinaryReader
    Private ReadOnly bw As BinaryWriter

#Region "地址分布编号"
    '公共区域,长度不要超过2的31次方
    Public Const WX_Count As Integer = 250
    Public Const WY_Count As Integer = 250
    Public Const WR_Count As Integer = 1000
    Public Const WHR_Count As Integer = 250
    Public Const WS_Count As Integer = 250
    Public Const WL_Count As Integer = 512
    Public Const DT_Count As UShort = 65535
    Public Const LW_Count As UShort = 65535
    Public Const T_Count As Integer = 4000 '1个4字节
    Public Const C_Count As Integer = 4000    '1个16字节
    Public Const Max_Count As UShort = 65535
    Public Const Min_Count As UShort = 65535
    '设备
    Public Const Axis_Count As Integer = 128
    Public Const Encoder_Count As Integer = 20
    Public Const Dis_Count As Integer = 20
    Public Const Camera_Count As Integer = 20
    Public Const UnitObj_Count As Integer = 300
    Public Const Other_Count As Integer = 100


    '设备个体点位
    Public Const Axis_AddrCount As Integer = 400
    Public Const Dis_AddrCount As Integer = 100
    Public Const Camera_AddrCount As Integer = 10000
    Public Const UnitObject_AddrCount As Integer = 20000




    Public Const WX_No As Integer = 0
    ''' <summary>
    ''' Each start is the previous start plus its count times the bytes per entry, e.g. WY_No = 0 +
    ''' 250*2 = 500 and WR_No = 500 + 250*2 = 1000.
    ''' </summary>
    Public Const WY_No As Integer = WX_No + WX_Count * 2
    Public Const WR_No As Integer = WY_No + WY_Count * 2
    Public Const WHR_No As Integer = WR_No + WR_Count * 2
    Public Const WS_No As Integer = WHR_No + WHR_Count * 2
    Public Const WL_No As Integer = WS_No + WS_Count * 2

    Public Const DT_No As Integer = WL_No + WL_Count * 2
    Public Const LW_No As Integer = DT_No + DT_Count * 2
    Public Const T_No As Integer = LW_No + LW_Count * 2
    ''' <summary>
    ''' T reserves 8 bytes per entry, so C_No = 267164 + 32000 = 299164; C reserves 6 per entry,
    ''' giving Max_No = 323164.
    ''' </summary>
    Public Const C_No As Integer = T_No + T_Count * 4 + T_Count * 4
    Public Const Max_No As Integer = C_No + C_Count * 2 + C_Count * 4
    Public Const Min_No As Integer = Max_No + Max_Count * 8
    Public Const Axis_No As Integer = Min_No + Min_Count * 8
    Public Const Encoder_No As Integer = Axis_No + Axis_Count * Axis_AddrCount
    Public Const Dis_No As Integer = Encoder_No + Encoder_Count * 8
    Public Const Camera_No As Integer = Dis_No + Dis_Count * Dis_AddrCount
    Public Const UnitObj_No As Integer = Camera_No + Camera_Count * Camera_AddrCount

    ''' <summary>
    ''' Adds 20000*300 = 6,000,000 bytes of unit-object space plus 4, which puts Bit_No at
    ''' 7,625,088.
    ''' </summary>
    Public Const Bit_No As Integer = UnitObj_No + UnitObject_AddrCount * UnitObj_Count + 4


    Public Const RunState As Integer = Bit_No + 2
    Public Const Yield_MaxNum As Integer = RunState + 1
    Public Const User As Integer = Yield_MaxNum + 4
    Public Const Language_No As Integer = User + 88
    Public Const CloseProgram_No As Integer = Language_No + 1
    Public Const State_No As Integer = CloseProgram_No + 2
    ''' <summary>
    ''' The total length, 7,625,188 with the counts above, is the end of the two-byte state area and
    ''' sizes the shared region, the file and the stream buffer.
    ''' </summary>
    Public Const SaveNum As Integer = State_No + 2

#End Region

#Region "地址分布"

    Public Sub New()
        MyBase.New()

        ' A Master result from the inherited Open is required in the master process and rejected
        ' in any other.
        Dim Result As ReturnType = Open("\Soft\Supervise.pb", SaveNum)
        If PLC.Master Then
            If Result = ReturnType.Master Then
                myFile = New FileStream(Application.StartupPath & "\Soft\Supervise.pb", FileMode.OpenOrCreate, FileAccess.ReadWrite)
                ' Forcing the length to SaveNum pads a new or short file, so ReadBytes below
                ' returns a full image.
                If (myFile.Length <> SaveNum) Then myFile.SetLength(SaveNum)
                Buffer = New BufferedStream(myFile, SaveNum)
                bw = New BinaryWriter(Buffer)
                br = New BinaryReader(Buffer)
                ' Copies the whole file into shared memory at offset 0, so the region starts from
                ' the last saved image.
                Write(0, br.ReadBytes(SaveNum))
            Else
                Throw New ArgumentException("PLC保存文件打开失败")
            End If
        Else
            If Result = ReturnType.Master Then Throw New ArgumentException("PLC保存文件不存在，分配空间失败")
        End If
    End Sub

#Region "状态"

    Default Public Property State(ByVal No As Integer) As Boolean
        Get
            ' Flag No is read from address State_No + No \ 16 at bit No Mod 16, e.g. No = 20 reads
            ' bit 4 at State_No + 1.
            Return ReadBoolean(State_No + No \ 16, CByte(No Mod 16))
        End Get
        Set(ByVal value As Boolean)
            Write(State_No + No \ 16, CByte(No Mod 16), value)
        End Set
    End Property

#End Region

#Region "系统位运行状态"
    Friend Enum AddrBitEnum
        ProduceLogUpdata
        AlarmInit
        ProductUpdata
        AlarmLogUpdata
    End Enum

    Property ProduceLogUpdata As Boolean
        Get
            ' The four flags are bits 0 to 3 of the value at Bit_No, in AddrBitEnum order.
            Return ReadBoolean(Bit_No, CInt(AddrBitEnum.ProduceLogUpdata))
        End Get
        Set(ByVal value As Boolean)
            Write(Bit_No, CByte(AddrBitEnum.ProduceLogUpdata), value)
        End Set
    End Property

    Property AlarmInit As Boolean
        Get
            Return ReadBoolean(Bit_No, CInt(AddrBitEnum.AlarmInit))
        End Get
        Set(ByVal value As Boolean)
            Write(Bit_No, CByte(AddrBitEnum.AlarmInit), value)
        End Set
    End Property

    Property ProductUpdata As Boolean
        Get
            Return ReadBoolean(Bit_No, CInt(AddrBitEnum.ProductUpdata))
        End Get
        Set(ByVal value As Boolean)
            Write(Bit_No, CByte(AddrBitEnum.ProductUpdata), value)
        End Set
    End Property

    Property AlarmLogUpdata As Boolean
        Get
            Return ReadBoolean(Bit_No, CInt(AddrBitEnum.AlarmLogUpdata))
        End Get
        Set(ByVal value As Boolean)
            Write(Bit_No, CByte(AddrBitEnum.AlarmLogUpdata), value)
        End Set
    End Property

    '运行状态
    ''' <summary>
    ''' 良品最大数
    ''' </summary>
    ''' <returns></returns>
    Public Property YieldMaxNum As Integer
        Get
            Dim len = ReadInt32(Yield_MaxNum)
            ' A stored value below 1 is written back as 1 before it is returned, so the getter
            ' never yields less than 1; the setter clamps the same way.
            If len < 1 Then
                Write(Yield_MaxNum, 1)
                Return ReadInt32(Yield_MaxNum)
            Else
                Return len
            End If
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then
                Write(Yield_MaxNum, 1)
            Else
                Write(Yield_MaxNum, value)
            End If
        End Set
    End Property
#End Region

    Public Sub CloseAll()
        If PLC.Master Then
            ' Clears state flags 0 to 9, then closes the inherited region and each stream the
            ' constructor opened.
            For i = 0 To 9
                State(i) = False
            Next
            Close()
            If Not IsNothing(bw) Then bw.Close()
            If Not IsNothing(br) Then br.Close()
            If Not IsNothing(Buffer) Then Buffer.Close()
            If Not IsNothing(myFile) Then myFile.Close()
        End If
    End Sub
#End Region

#Region "工具"
    Public Sub Save()
        If PLC.Master Then
            Dim Bytes As Byte() = ReadBytes(0, SaveNum)
            ' Fills the array with SaveNum bytes taken from 4 bytes past SharePoint, then writes
            ' them over the start of the file through the buffered writer.
            Marshal.Copy(New IntPtr(SharePoint.ToInt64 + 4L), Bytes, 0, Bytes.Length)
            bw.BaseStream.Position = 0
            bw.Write(Bytes, 0, SaveNum)
        End If
    End Sub
#End Region

End Class
