' Defines the shared vocabulary of the NiCamera user control. It declares callback signatures for
' completed executions and acquired images, and enumerations for camera brand, trigger source,
' status codes, vision tool kind, geometric-matching options, image operators and multi-camera
' layout. It also declares value structures that carry National Instruments Vision results such as
' line intersections, VeriCode reads and clamp measurements. Everything here is declaration only,
' with no shared state and no required call order.
Option Explicit On
Option Infer Off
Option Strict On
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handlers receive the template number as an Integer and the found position as two Doubles, X
    ''' first, then Y.
    ''' </summary>
    Public Delegate Sub ExecuteCompleteEventHandler(TemplateNum As Integer, X As Double, Y As Double)

    ''' <summary>
    ''' Takes the same parameters as an IMAQdx grab event handler: a sender plus
    ''' ImaqdxGrabEventArgs.
    ''' </summary>
    Public Delegate Sub ImageAcquiredEventHandler(sender As Object, e As ImaqdxGrabEventArgs)

    ''' <summary>
    ''' 相机品牌
    ''' </summary>
    Public Enum [Type] As Byte
        Basler = 0
        CSRAY = 1
        Daheng_Imavision = 2
        MindVision = 3
        Hikvision = 4
        HK_VM = 5
        ''' <summary>
        ''' Auto and Simulation sit at the top of the Byte range, which leaves 6 through 253 free
        ''' for further brand values without any clash.
        ''' </summary>
        Auto = 254
        Simulation = 255
    End Enum

    Public Enum TriggerSourceType As Short
        ''' <summary>
        ''' The enum is Short rather than Byte so that Null can be -1, outside the valid trigger
        ''' values.
        ''' </summary>
        Null = -1
        Software = 0
        Line = 1
    End Enum

    Public Enum NICamera_ERR As Short
        OK = 0
        NG = 1
        ERR = 2
        Busy = 3
        Idle = 4
        EN_Invalid = 5
    End Enum

    Public Enum NI_Type As Byte
        无 = 0
        图形匹配 = 1
        几何匹配 = 2
        特征匹配 = 3
        边缘定位 = 4
        边缘轮廓 = 5
        宽度检测 = 6
        形状查找 = 7
        寻找直线 = 8
        寻找圆 = 9
        直线交点 = 10
        直线交点1 = 11
        识别字符 = 12
        读取条形码 = 13
        读取DM = 14
        读取QR = 15
        读取PDF417 = 16
        读取VeriCode = 17
        多个 = 18
        手动 = 100
        ''' <summary>
        ''' These aliases share values with earlier members, so comparisons treat them as equal. For
        ''' example, Pattern is 100 like 手动, and Model is 1 like 图形匹配. Converting such a value back
        ''' to a name may return either member.
        ''' </summary>
        Pattern = 手动
        Model = 图形匹配
        直线 = 寻找直线
        查找直线 = 寻找直线
        圆 = 寻找圆
        LineCrossover = 直线交点
        LineCrossover1 = 直线交点1
        OCR = 识别字符
        Barcode = 读取条形码
        NI_Matrix = 读取DM
        NI_QR = 读取QR
        NI_PDF417 = 读取PDF417
        VeriCode = 读取VeriCode
    End Enum

    Public Enum Geometric_Contrast As Integer
        原始 = 0
        取反 = 1
        两者 = 2
    End Enum

    Public Enum Geometric_Strategy As Integer
        保守 = 0
        平稳 = 1
        进取 = 2
    End Enum

    ''' <summary>
    ''' Because vaLineMatches is a reference type, copying this structure copies only the reference,
    ''' so both copies see the same collection. The field is Nothing until it is assigned.
    ''' </summary>
    Public Structure CrossoverResults
        ''' <summary>
        ''' 直线交点
        ''' </summary>
        Public Point As PointContour
        ''' <summary>
        ''' 直线匹配的角度
        ''' </summary>
        Public Angle As Double
        ''' <summary>
        ''' 直线匹配的比例
        ''' </summary>
        Public Scale As Double
        ''' <summary>
        ''' 直线匹配中的多个对象集合
        ''' </summary>
        Public vaLineMatches As Collections.ObjectModel.Collection(Of Analysis.LineMatch)
    End Structure

    Public Structure CrossoverResults1
        ''' <summary>
        ''' 直线交点
        ''' </summary>
        Public Point As PointContour
        Public EdgeReport As Analysis.StraightEdgeReport
    End Structure

    Public Structure VeriCodeReport
        Public Corners As Collections.ObjectModel.Collection(Of PointContour)
        Public CodeQuality As Integer
        Public Msg As String
    End Structure

    Public Enum ShapeType
        圆 = 0
        椭圆 = 1
        矩形 = 2
        直线 = 3
    End Enum

    Public Enum ClampType As Integer
        垂直外径 = 0
        垂直内径 = 1
        水平外径 = 2
        水平内径 = 3
    End Enum

    Public Structure ClampReport
        ''' <summary>
        ''' 最大内切夹具垂直线方向上的第一个角卡点
        ''' </summary>
        Public firstPerpendicularLine As LineContour
        ''' <summary>
        ''' 最大内切夹具垂直线方向上的最后一个角卡点
        ''' </summary>
        Public lastPerpendicularLine As LineContour
        ''' <summary>
        ''' 最大内切夹具 垂直线方向 上的第一个角 相关边缘特征
        ''' </summary>
        Public firstEdge As PointContour
        ''' <summary>
        ''' 最大内切夹具 垂直线方向 上的最后一个角 相关边缘特征
        ''' </summary>
        Public lastEdge As PointContour
        ''' <summary>
        ''' 沿着 矩形边方向 的 Rake 搜索报告
        ''' </summary>
        Public vaRakeReport As Analysis.RakeReport
        ''' <summary>
        ''' 卡度
        ''' </summary>
        Public Distance As Double
    End Structure
#Region "图形匹配相关"
    Public Enum OperatorsType As Short
        Source_Image = 0
        Add = 1
        Subtract = 2
        Multiply = 3
        Divide = 4
        Modulo = 5
        Absolute_Difference = 6
        And_ = 7
        Not_And = 8
        Or_ = 9
        Not_Or = 10
        Exdusive_Or = 11
        Not_Exdusive_Or = 12
        Logical_Difference = 13
        Average = 14
        Min = 15
        Max = 16
        Clear_LT = 17
        Clear_LE = 18
        Clear_QE = 19
        Clear_GE = 20
        Clear_GT = 21
        ''' <summary>
        ''' A1 through C5 are short aliases that hold the same values as the named operators above.
        ''' For example, A2 equals Subtract at 2, and C3 equals Clear_QE at 19.
        ''' </summary>
        A1 = Add
        A2 = Subtract
        A3 = Multiply
        A4 = Divide
        A5 = Modulo
        A6 = Absolute_Difference
        LG1 = And_
        LG2 = Not_And
        LG3 = Or_
        LG4 = Not_Or
        LG5 = Exdusive_Or
        LG6 = Not_Exdusive_Or
        LG7 = Logical_Difference
        M1 = Average
        M2 = Min
        M3 = Max
        C1 = Clear_LT
        C2 = Clear_LE
        C3 = Clear_QE
        C4 = Clear_GE
        C5 = Clear_GT
    End Enum

    Public Enum MultiCameraType As Short
        上下 = 0
        左右 = 1
    End Enum
#End Region
End Class
