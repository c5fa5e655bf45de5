''' <summary>
''' The remaining members of the program editor: the job options its creator sets, the drawing
''' scale, the array end list, the circle of three points and the message texts.
''' </summary>
Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    ''' <summary>Job options of the automatic path (Auto), set by the creator like Vision_EN.</summary>
    Public AOI_EN, UDNegative_EN, IC_EN, FPC_EN As Boolean
    Public DefaultValue As My_Default
    ''' <summary>Builds the table of an external job (Type.Eexternal).</summary>
    Public AutoWork As Auto_Work

    Private ReadOnly DJ_ArrayEnd As New List(Of Dispensing.DJ_ArrayEnd)
    Private Shared ReadOnly ThePanle As New Panle

    ''' <summary>Column of DotTable that holds the step text.</summary>
    Private Const 注释 As String = "参数"

    Private Const C_Init_frmDJ_002_MsgBoxClick_004_X As String = "Generate the path automatically? The table is replaced."
    Private Const C_Init_frmDJ_002_MsgBoxClick_004_Z As String = "自动生成路径？当前程序将被替换。"
    Private Const C_Init_frmDJ_002_MsgBoxClick_004_X1 As String = "Path generated."
    Private Const C_Init_frmDJ_002_MsgBoxClick_004_Z1 As String = "路径已生成。"
    Private Const C_Init_frmDJ_002_批量修改速度_Click_004_X As String = "Speed changed."
    Private Const C_Init_frmDJ_002_批量修改速度_Click_004_Z As String = "速度修改成功!"
    Private Const C_Init_F_ModbusTCP_004_X As String = "Confirm"
    Private Const C_Init_F_ModbusTCP_004_Z As String = "确认"
    Private Const C_Init_F_ModbusTCP_004_X1 As String = "Information"
    Private Const C_Init_F_ModbusTCP_004_Z1 As String = "提示"

    ''' <summary>The panel the program is drawn on (all Shared members).</summary>
    Private ReadOnly Property Panle As Panle
        Get
            Return ThePanle
        End Get
    End Property

    ''' <summary>Pixels per mm of the drawing: the longer panel side is 1000 pixels (te, DJForm_Load).</summary>
    Private ReadOnly Property SimulationImageScale As Double
        Get
            Return te
        End Get
    End Property
    ''' <summary>Pixels per mm, to turn a point of the drawing back into program mm.</summary>
    Private ReadOnly Property Multiple As Double
        Get
            Return te
        End Get
    End Property
    ''' <summary>Program origin on the drawing (the drawing adds jz to every point).</summary>
    Private ReadOnly Property Origin As BaseStructure.XYPosition
        Get
            Return jz
        End Get
    End Property

    ''' <summary>
    ''' The circle through P1, P2 and P3: its centre and radius, and its direction from P1 over P2
    ''' to P3. False when two points coincide or the three lie on one line.
    ''' </summary>
    Private Function GetCenter(P1 As BaseStructure.XYPosition, P2 As BaseStructure.XYPosition, P3 As BaseStructure.XYPosition, ByRef Arc As BaseStructure.ArcPass) As Boolean
        Dim D As Double = 2 * ((P2.X - P1.X) * (P3.Y - P1.Y) - (P2.Y - P1.Y) * (P3.X - P1.X))
        If Math.Abs(D) < 0.000001 Then Return False
        Dim A As Double = (P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2
        Dim B As Double = (P3.X - P1.X) ^ 2 + (P3.Y - P1.Y) ^ 2
        Dim M As New BaseStructure.XYPosition(P1.X + ((P3.Y - P1.Y) * A - (P2.Y - P1.Y) * B) / D, P1.Y + ((P2.X - P1.X) * B - (P3.X - P1.X) * A) / D)
        Arc.middle = M
        Arc.R = Math.Sqrt((P1.X - M.X) ^ 2 + (P1.Y - M.Y) ^ 2)
        Arc.Arc_Dir = If(D > 0, Arc_Dir.逆时针, Arc_Dir.顺时针)
        Return True
    End Function
End Class
