' Defines the line-crossover measurement steps of NiCamera. Each crossover structure keeps its
' settings, saves and restores them as one tab-separated text line through GetString and SetObj,
' and measures a corner point in Run. NI_LineCrossover grabs an image, runs geometric line
' matching inside a fixed search rectangle and lets Camera.Fixed judge the matches.
' NI_LineCrossover1 instead looks up two stored straight-edge templates by number, finds one edge
' with each and intersects the two edges. Both Run methods report through Camera.CCD_Result, which
' is cleared on every failing path and holds a single XY_Score on success. NI_OCRSession holds
' only OCR and acquisition settings.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis

Partial Public Class NiCamera
    Inherits UserControl
#Region "对象结构"
    ''' <summary>
    ''' NI_LineCrossover 线交点
    ''' </summary>
    Partial Public Structure NI_LineCrossover
        ''' <summary>
        ''' Parses a line made by GetString. Each field is found by its position, not by its key,
        ''' and drops a fixed-length prefix: for example, Remove(0, 9) strips the nine characters of
        ''' "MinScore:". GetString's field order and key spelling must therefore match this list
        ''' exactly. A wrong header or a field count other than 21 returns False and leaves every
        ''' field unchanged. A non-numeric value makes CDbl or CInt throw, and because nothing here
        ''' catches it, the fields assigned before the bad one keep their new values.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean   '设置参数
            Dim MyStrs() As String
            MyStrs = Split(Str, vbTab)
            Dim UBarrstrs As Integer = MyStrs.Count
            If UBarrstrs > 0 Then
                Select Case MyStrs(0)
                    Case "NI_LineCrossover"        '头部匹配
                        ' 21 is the header plus twenty key:value fields, so one extra or missing
                        ' tab rejects the whole line.
                        If UBarrstrs = 21 Then    '字段解析正确 

                            MinScore = CDbl(MyStrs(1).Remove(0, 9))
                            RotationAngleRange = CDbl(MyStrs(2).Remove(0, 19))
                            Threshold = CDbl(MyStrs(3).Remove(0, 10))
                            MinLength = CDbl(MyStrs(4).Remove(0, 10))
                            Size = CDbl(MyStrs(5).Remove(0, 5))
                            MaxGap = CDbl(MyStrs(6).Remove(0, 7))
                            Max = CDbl(MyStrs(7).Remove(0, 4))
                            Min = CDbl(MyStrs(8).Remove(0, 4))
                            Mode = CDbl(MyStrs(9).Remove(0, 5))
                            IncludedAngleErr = CDbl(MyStrs(10).Remove(0, 17))
                            Search_Top = CInt(MyStrs(11).Remove(0, 11))
                            Search_Left = CInt(MyStrs(12).Remove(0, 12))
                            Search_Width = CInt(MyStrs(13).Remove(0, 13))
                            Search_High = CInt(MyStrs(14).Remove(0, 12))
                            Exposure = CDbl(MyStrs(15).Remove(0, 9))
                            Gamma = CDbl(MyStrs(16).Remove(0, 6))
                            Gain = CInt(MyStrs(17).Remove(0, 5))
                            ErEN = CInt(MyStrs(18).Remove(0, 5))
                            MorphologyEN = CInt(MyStrs(19).Remove(0, 13))
                            DefaultEN = CInt(MyStrs(20).Remove(0, 10))
                            Return True
                        End If
                End Select
            End If
            Return False
        End Function
        ''' <summary>
        ''' Writes all twenty settings, after the "NI_LineCrossover" header, in the order SetObj
        ''' reads them. The three enable flags go through Math.Abs(CInt(...)). If they are Boolean,
        ''' True, which CInt turns into -1, is stored as 1 and reads back as True.
        ''' </summary>
        Public Function GetString() As String
            Return ("NI_LineCrossover" & vbTab &
                    "MinScore:" & MinScore & vbTab &   '最小得分
                    "RotationAngleRange:" & RotationAngleRange & vbTab &    '角度范围
                    "Threshold:" & Threshold & vbTab &             '阈值
                    "MinLength:" & MinLength & vbTab &             '最小长度
                    "Size:" & Size & vbTab &                  '卡尺间隔大小
                    "MaxGap:" & MaxGap & vbTab &                '最大间隙
                    "Max:" & Max & vbTab &                   '最大值
                    "Min:" & Min & vbTab &                   '最小值
                    "Mode:" & Mode & vbTab &                  '模式
                    "IncludedAngleErr:" & IncludedAngleErr & vbTab &      '两线夹角误差
                    "Search_Top:" & Search_Top & vbTab &            '搜索框上边界
                    "Search_Left:" & Search_Left & vbTab &           '搜索框左边界
                    "Search_Width:" & Search_Width & vbTab &          '搜索框宽度
                    "Search_High:" & Search_High & vbTab &           '搜索框高度
                    "Exposure:" & Exposure & vbTab &
                    "Gamma:" & Gamma & vbTab &
                    "Gain:" & Gain & vbTab &
                    "ErEN:" & Math.Abs(CInt(ErEN)) & vbTab &
                    "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & vbTab &
                    "DefaultEN:" & Math.Abs(CInt(DefaultEN)))
        End Function
        ''' <summary>
        ''' Runs one line-match measurement for step Num. It drops any pending template image, grabs
        ''' a frame, matches lines inside the search rectangle and lets Camera.Fixed judge the
        ''' matches. It returns OK with one entry in Camera.CCD_Result, NG when Fixed rejects the
        ''' matches, or ERR on any exception.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR    '所属相机执行业务  
            Dim Results As New CrossoverResults
            Dim KK As Double
            Dim P(3) As Double
            Dim image = New VisionImage
            '用于搜索的样板
            Dim ROI_search As New Roi
            Dim Frame As RectangleContour
            Try
                ' When this number's FillImageTemplate flag is set, the flag is reset and the
                ' stored template image is disposed, so only the first run after the flag was
                ' raised does this.
                If Camera.FillImageTemplate(Num) Then   '像机标定
                    Camera.FillImageTemplate(Num) = False
                    If Not IsNothing(Camera.ImageTemplate(Num)) Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If
                ' Every search below works on the image handed to GrabWith together with ErEN and
                ' MorphologyEN.
                Camera.GrabWith(ErEN, MorphologyEN, image)
                '匹配''''''''''''''''''''''''''''
                Dim Min_Rot(2) As Double
                Dim Max_Rot(2) As Double
                ' Min and Max become the bounds of the line descriptor that serves as the shape to
                ' find.
                Dim OptionsL As New NationalInstruments.Vision.Analysis.LineDescriptor(Min, Max)
                Dim CurveOptions As New NationalInstruments.Vision.Analysis.CurveOptions()
                ' The rectangle is built as left, top, width, height straight from the stored
                ' Search_* values. The same contour goes into Camera.SearchFrame and into
                ' ShapeFind.
                Frame = New NationalInstruments.Vision.RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)

                Camera.SearchFrame.Add(Frame)
                ' Size sets both the column and the row step of curve extraction, so the two
                ' directions are sampled at the same spacing.
                CurveOptions.ColumnStepSize = Size
                '曲线提取模式
                CurveOptions.ExtractionMode = ExtractionMode.NormalImage
                '钢化过滤器
                CurveOptions.FilterSize = EdgeFilterSize.Normal
                '线段最大间隙
                CurveOptions.MaximumEndPointGap = MaxGap
                '最小长度
                CurveOptions.MinimumLength = MinLength
                '行步长
                CurveOptions.RowStepSize = Size
                '阈值
                CurveOptions.Threshold = Threshold
                Dim ShapeOptions As New NationalInstruments.Vision.Analysis.ShapeDetectionOptions
                '最小得分 （0-1000）
                ShapeOptions.MinimumMatchScore = MinScore * 10


                ShapeOptions.Mode = GeometricMatchModes.RotationInvariant
                ' Rotation is searched as two ranges because angles wrap at 360. With
                ' RotationAngleRange 20 the ranges are 0-20 and 340-360, that is ±20 degrees. A
                ' value of 5 or less, zero and negatives included, falls back to ±5 degrees, so
                ' the window is never narrower than that.
                If RotationAngleRange > 5 Then
                    '0-RotationAngleRange
                    Min_Rot(0) = 0
                    Max_Rot(0) = RotationAngleRange
                    Min_Rot(1) = 360 - RotationAngleRange
                    Max_Rot(1) = 360
                Else
                    '前后5度
                    Min_Rot(0) = 0
                    Max_Rot(0) = 5
                    Min_Rot(1) = 355
                    Max_Rot(1) = 360
                End If
                ' Index 2 of the angle arrays is reused for the scale range, fixed at 50 to 200.
                Min_Rot(2) = 50     '线缩放范围
                Max_Rot(2) = 200
                ShapeOptions.RotationAngleRanges.Add(New NationalInstruments.Vision.Range(Min_Rot(0), Max_Rot(0)))
                ShapeOptions.RotationAngleRanges.Add(New NationalInstruments.Vision.Range(Min_Rot(1), Max_Rot(1)))
                ShapeOptions.ScaleRange = New NationalInstruments.Vision.Range(Min_Rot(2), Max_Rot(2))
                ' The matches land in Results.vaLineMatches, which is what Camera.Fixed evaluates
                ' next.
                NI_ShapeFind.ShapeFind(image, ShapeType.直线, Frame, OptionsL, CurveOptions, ShapeOptions, Results.vaLineMatches)
                '释放''''''''''''''''''''''''''''''
                Min_Rot = Nothing
                Max_Rot = Nothing
                OptionsL = Nothing
                CurveOptions = Nothing

                ' Fixed decides pass or fail from the matches, Mode, the camera's AngleErr and
                ' IncludedAngleErr. The code below reads Results.Point, Angle and Scale once Fixed
                ' returns True.
                If Camera.Fixed(Results, Mode, Camera.AngleErr, IncludedAngleErr) Then '校正结果 
                    '传入目标中心
                    Camera.Results = Results
                    Camera.CCD_Result.Clear()
                    ' Offsets are measured from the camera's interior origin and then multiplied
                    ' by Ratio. A point at 700, 500 with origin 640, 480 and Ratio 0.05 reports 3
                    ' and 1.
                    P(0) = (Results.Point.X - Camera.InteriorValue.Org_x)
                    P(1) = (Results.Point.Y - Camera.InteriorValue.Org_y)
                    '角度
                    If Results.Angle > 180 Then
                        Results.Angle -= 360
                    End If
                    ' With IncludedAngleErr zero, the scale from Fixed is replaced by 1.
                    If IncludedAngleErr = 0 Then    '只有一条线 中心到中心距离放大1倍
                        Results.Scale = 1
                    End If
                    ' The score is always 100; the match score itself is not passed on.
                    Camera.CCD_Result.Add(New XY_Score(NI_Type.LineCrossover, Num, P(0) * Camera.InteriorValue.Ratio, P(1) * Camera.InteriorValue.Ratio,
                                                                            100, Results.Angle, Results.Scale, ""))
                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
            Catch ex As Exception
                ' Only users at level Tec or above see the exception text; everyone else just gets
                ' ERR and an empty result list.
                If PLC.User >= UserLever.Tec Then MsgBox(ex.ToString)
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                ' Runs on every return inside Try, including the OK and NG returns.
                image.Dispose()
                ROI_search.Dispose()
            End Try
        End Function
    End Structure
    ''' <summary>
    ''' NI_LineCrossover 线交点
    ''' </summary>
    Public Structure NI_LineCrossover1
        ''' <summary>
        ''' Num1 and Num2 are the step numbers given to Camera.GetTemplateInfo. Each must resolve to
        ''' an NI_FindStraightEdge, whose region and edge settings are reused here.
        ''' </summary>
        Public Num1 As Integer          '标定1
        Public Num2 As Integer          '标定2
        ''' <summary>
        ''' Allowed deviation in degrees from a right angle between the two edges. Zero turns the
        ''' check off and fixes the reported scale at 1.
        ''' </summary>
        Public IncludedAngleErr As Integer      '两线夹角误差
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean
        ''' <summary>
        ''' Uses the same positional parsing as NI_LineCrossover.SetObj, with 10 fields. Num1 and
        ''' Num2 are read with CDbl into Integer fields, so a fractional value is rounded. The flags
        ''' are read with CInt, and any nonzero value becomes True.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean   '设置参数
            Dim MyStrs() As String
            MyStrs = Split(Str, vbTab)
            Dim UBarrstrs As Integer = MyStrs.Count
            If UBarrstrs > 0 Then
                Select Case MyStrs(0)
                    Case "NI_LineCrossover1"        '头部匹配
                        If UBarrstrs = 10 Then    '字段解析正确 
                            Num1 = CDbl(MyStrs(1).Remove(0, 5))
                            Num2 = CDbl(MyStrs(2).Remove(0, 5))
                            IncludedAngleErr = CDbl(MyStrs(3).Remove(0, 17))
                            Exposure = CDbl(MyStrs(4).Remove(0, 9))
                            Gamma = CDbl(MyStrs(5).Remove(0, 6))
                            Gain = CInt(MyStrs(6).Remove(0, 5))
                            ErEN = CInt(MyStrs(7).Remove(0, 5))
                            MorphologyEN = CInt(MyStrs(8).Remove(0, 13))
                            DefaultEN = CInt(MyStrs(9).Remove(0, 10))
                            Return True
                        End If
                End Select
            End If
            Return False
        End Function
        ''' <summary>
        ''' Writes the nine settings in SetObj's order; the Boolean flags come out as 1 or 0.
        ''' </summary>
        Public Function GetString() As String
            Return ("NI_LineCrossover1" & vbTab &
                    "Num1:" & Num1 & vbTab &          '标定1
                    "Num2:" & Num2 & vbTab &          '标定2
                    "IncludedAngleErr:" & IncludedAngleErr & vbTab &      '两线夹角误差
                    "Exposure:" & Exposure & vbTab &
                    "Gamma:" & Gamma & vbTab &
                    "Gain:" & Gain & vbTab &
                    "ErEN:" & Math.Abs(CInt(ErEN)) & vbTab &
                    "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & vbTab &
                    "DefaultEN:" & Math.Abs(CInt(DefaultEN)))
        End Function
        ''' <summary>
        ''' Measures a corner as the crossing of two straight edges, each searched with a stored
        ''' template's region and settings. The first edge must pass before the second is searched,
        ''' and any missing template, missing edge or out-of-range angle ends the run at once with
        ''' NG and an empty CCD_Result.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR    '所属相机执行业务 
            Dim Results As New CrossoverResults1
            Dim FindResult As StraightEdgeReport
            Dim CamParameter As New NationalInstruments.Vision.RotatedRectangleContour
            Dim EdgeOptions As New NationalInstruments.Vision.Analysis.StraightEdgeOptions
            Dim Edge As New NationalInstruments.Vision.Analysis.EdgeOptions
            Dim Template1 As NI_FindStraightEdge
            Dim Template2 As NI_FindStraightEdge
            Dim ROI_Edge As New Roi
            Dim P(3) As Double
            Dim KK As Double
            Dim X As Object

            Dim image = New VisionImage
            Try
                If Camera.FillImageTemplate(Num) Then   '像机标定
                    Camera.FillImageTemplate(Num) = False
                    If Not IsNothing(Camera.ImageTemplate(Num)) Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If
                Camera.GrabWith(ErEN, MorphologyEN, image)

                '第一定位'''''''''''''''''''''''''''''''
                X = Camera.GetTemplateInfo(Num1)
                If TypeOf (X) Is NiCamera.NI_FindStraightEdge Then  '模板正确

                    Template1 = X
                    X = Nothing

                    '构建ROI及搜索表'''''''

                    '角度转到正负±180
                    CamParameter.Center.X = Template1.X
                    CamParameter.Center.Y = Template1.Y
                    CamParameter.Width = Template1.Width
                    CamParameter.Height = Template1.Height
                    ' A positive template angle a becomes 360 - a and any other becomes -a. So 30
                    ' turns into 330 and -30 into 30: the angle is negated and kept non-negative
                    ' before the rotated rectangle uses it.
                    If Template1.Angle > 0.0000 Then
                        Template1.Angle = 360 - Template1.Angle
                    Else
                        Template1.Angle = -Template1.Angle
                    End If
                    CamParameter.Angle = Template1.Angle

                    ROI_Edge.Clear()
                    ROI_Edge.Add(CamParameter)
                    Camera.SearchFrame.Add(CamParameter)
                    ' The edge detection settings come from the template. The line-fit options
                    ' below are fixed (one line, a 45-degree angle range, coverage 25, no
                    ' signal-to-noise minimum, the full 0-1000 score range); only StepSize and
                    ' SearchMode come from the template.
                    Edge.ColumnProcessingMode = ColumnProcessingMode.Average
                    Edge.InterpolationType = InterpolationMethod.Bilinear
                    Edge.KernelSize = Template1.KernelSize
                    Edge.MinimumThreshold = Template1.Threshold
                    Edge.Polarity = Template1.Polarity
                    Edge.Width = Template1.ProjectionWidth

                    EdgeOptions.AngleRange = 45
                    EdgeOptions.AngleTolerance = 1
                    EdgeOptions.HoughIterations = 5
                    EdgeOptions.MinimumCoverage = 25
                    EdgeOptions.MinimumSignalToNoiseRatio = 0
                    EdgeOptions.NumberOfLines = 1
                    EdgeOptions.Orientation = 0
                    EdgeOptions.ScoreRange = New NationalInstruments.Vision.Range(0, 1000)
                    EdgeOptions.StepSize = Template1.StepSize
                    EdgeOptions.SearchMode = Template1.SearchMode

                    FindResult = NationalInstruments.Vision.Analysis.Algorithms.StraightEdge2(image, ROI_Edge,
                    Template1.Direction, Edge, EdgeOptions, True)
                    If FindResult.StraightEdges.Count > 0 Then  '寻找到直线
                        ' Only the first reported edge is checked, and its absolute angle must not
                        ' exceed Camera.AngleErr. With AngleErr 3, an edge at -2.5 passes and one
                        ' at 4 gives NG.
                        If Math.Abs(FindResult.StraightEdges(0).Angle) <= Camera.AngleErr Then '角度在范围内
                            ' A fresh report collects only accepted edges, so index 0 is the first
                            ' template's edge and index 1 the second's.
                            Results.EdgeReport = New NationalInstruments.Vision.Analysis.StraightEdgeReport
                            Results.EdgeReport.StraightEdges.Add(FindResult.StraightEdges(0))
                            GoTo EdgeOK1
                        End If
                    End If
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
                '第二次用第二边'''''''''''''''''''''''
EdgeOK1:
                ' Every path above either returns or jumps here, so the report holds exactly one
                ' edge at this point.
                If Results.EdgeReport.StraightEdges.Count > 0 Then
                    X = Camera.GetTemplateInfo(Num2)
                    If TypeOf (X) Is NiCamera.NI_FindStraightEdge Then   '模板正确
                        Template2 = X
                        X = Nothing
                        '构建ROI及搜索表'''''''

                        '角度转到正负±180
                        CamParameter.Center.X = Template2.X
                        CamParameter.Center.Y = Template2.Y
                        CamParameter.Width = Template2.Width
                        CamParameter.Height = Template2.Height
                        If Template2.Angle > 0.0000 Then
                            Template2.Angle = 360 - Template2.Angle
                        Else
                            Template2.Angle = -Template2.Angle
                        End If
                        CamParameter.Angle = Template2.Angle

                        ' The ROI and the same contour object are refilled with the second
                        ' template's geometry, and every edge option is set again field by field.
                        ROI_Edge.Clear()
                        ROI_Edge.Add(CamParameter)
                        Camera.SearchFrame.Add(CamParameter)
                        Edge.ColumnProcessingMode = ColumnProcessingMode.Average
                        Edge.InterpolationType = InterpolationMethod.Bilinear
                        Edge.KernelSize = Template2.KernelSize
                        Edge.MinimumThreshold = Template2.Threshold
                        Edge.Polarity = Template2.Polarity
                        Edge.Width = Template2.ProjectionWidth

                        EdgeOptions.AngleRange = 45
                        EdgeOptions.AngleTolerance = 1
                        EdgeOptions.HoughIterations = 5
                        EdgeOptions.MinimumCoverage = 25
                        EdgeOptions.MinimumSignalToNoiseRatio = 0
                        EdgeOptions.NumberOfLines = 1
                        EdgeOptions.Orientation = 0
                        EdgeOptions.ScoreRange = New NationalInstruments.Vision.Range(0, 1000)
                        EdgeOptions.StepSize = Template2.StepSize
                        EdgeOptions.SearchMode = Template2.SearchMode

                        FindResult = NationalInstruments.Vision.Analysis.Algorithms.StraightEdge2(image, ROI_Edge,
                    Template2.Direction, Edge, EdgeOptions, True)
                        If FindResult.StraightEdges.Count > 0 Then  '寻找到直线
                            If Math.Abs(FindResult.StraightEdges(0).Angle) <= Camera.AngleErr Then '角度在范围内
                                Results.EdgeReport.StraightEdges.Add(FindResult.StraightEdges(0))
                                GoTo EdgeOK2
                            End If
                        End If
                        Camera.CCD_Result.Clear()
                        Return NICamera_ERR.NG
                    Else
                        Camera.CCD_Result.Clear()
                        Return NICamera_ERR.NG
                    End If
                End If

EdgeOK2:
                ' KK is the included angle multiplied by 180/π to give degrees. A count other than
                ' two gives NG.
                If Results.EdgeReport.StraightEdges.Count = 2 Then  '双边包夹
                    KK = IncludedAngle(Results.EdgeReport.StraightEdges(0).StraightEdge,
                    Results.EdgeReport.StraightEdges(1).StraightEdge) * 57.29577951308232          '计算夹角
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If

                '计算夹角
                If Results.EdgeReport.StraightEdges.Count = 2 And
                ((KK <= (90 + IncludedAngleErr) And KK >= (90 - IncludedAngleErr)) Or IncludedAngleErr = 0) Then

                    ' The reported point is where the two fitted edge lines cross.
                    Results.Point = Algorithms.FindIntersectionPoint(Results.EdgeReport.StraightEdges(0).StraightEdge,
                    Results.EdgeReport.StraightEdges(1).StraightEdge)
                    '传入目标中心
                    Camera.Results = Results
                    Camera.CCD_Result.Clear()
                    P(0) = (Results.Point.X - Camera.InteriorValue.Org_x)
                    P(1) = (Results.Point.Y - Camera.InteriorValue.Org_y)
                    '角度
                    If Results.EdgeReport.StraightEdges(0).Angle > 180 Then
                        Results.EdgeReport.StraightEdges(0).Angle = Results.EdgeReport.StraightEdges(0).Angle - 360
                    End If
                    ' The scale is 1 at exactly 90 degrees and falls off evenly on both sides: KK
                    ' of 80 or 100 both give 80/90, about 0.889.
                    If IncludedAngleErr = 0 Then    '只有一条线 中心到中心距离放大1倍
                        P(2) = 1
                    ElseIf KK > 90 Then
                        P(2) = (180 - KK) / 90
                    Else
                        P(2) = (KK) / 90
                    End If

                    Camera.CCD_Result.Add(New XY_Score(NI_Type.LineCrossover1, Num, P(0) * Camera.InteriorValue.Ratio, P(1) * Camera.InteriorValue.Ratio,
                                                        100, Results.EdgeReport.StraightEdges(0).Angle, P(2), ""))
                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
            Catch ex As Exception
                ' Shows the exception text only to users at level Tec or above, then returns ERR
                ' with the result list cleared.
                If PLC.User >= UserLever.Tec Then MsgBox(ex.ToString)
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                image.Dispose()
                ROI_Edge.Dispose()
            End Try
        End Function
    End Structure
    Partial Public Structure NI_OCRSession
        ''' <summary>
        ''' The last six fields carry the same acquisition settings that the line-crossover steps
        ''' store.
        ''' </summary>
        Public LineNum As Integer               '行数
        Public AcceptanceLevel As Integer       ' 字符接受等级  ( 0-1000)
        Public Mode As OcrThresholdMode         ' 阈值模式
        Public DarkCharacters As Integer        ' 深色字体
        Public ErosionCount As Integer          ' 腐蚀
        Public MinimumCharSpacing As Integer    '最小间隔
        Public Horizontal As Integer            '字符水平大小
        Public Vertical As Integer              '字符垂直大小
        Public Search_Top As Integer            '搜索框上边界
        Public Search_Left As Integer           '搜索框左边界
        Public Search_Width As Integer          '搜索框宽度
        ''' <summary>
        ''' Height of the search rectangle described by Search_Top, Search_Left and Search_Width.
        ''' </summary>
        Public Search_High As Integer

        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean
    End Structure
#End Region
End Class
