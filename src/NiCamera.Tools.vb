' Vision tool settings missing from the NiCamera slices (feature match, edge tool, edge contour,
' width check) and the text form of the shape search settings. Each GetString writes the tool's
' label and "Name:value" fields separated by tabs; SetObj reads them back by position.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis

Partial Public Class NiCamera
    Inherits UserControl

    ''' <summary>Values of "Name:value" fields after the label, or Nothing when the label or the count is wrong.</summary>
    Private Shared Function ToolFields(Str As String, Label As String, Count As Integer) As String()
        ' A Nothing string is rejected before Split. An empty string splits into one empty part,
        ' so it fails the label test below and also returns Nothing.
        If Str Is Nothing Then Return Nothing
        Dim s() As String = Split(Str, vbTab)
        ' Exactly Count fields must follow the label. For example, an edge tool string splits into
        ' 16 parts for Count 15. A trailing tab adds an empty part, so such a string is rejected
        ' rather than read with a blank field.
        If s(0) <> Label OrElse s.Length <> Count + 1 Then Return Nothing
        Dim v(Count - 1) As String
        For i As Integer = 1 To Count
            ' Only the text after the first colon is kept, and the field name before it is not
            ' checked, so values are matched purely by position. A field with no colon gets
            ' IndexOf -1, then 0, and is kept whole. Later colons stay in the value.
            v(i - 1) = s(i).Substring(s(i).IndexOf(":") + 1)
        Next
        Return v
    End Function

    ''' <summary>
    ''' CInt(True) is -1 in Visual Basic, so Abs turns the flags into "1" and "0". SetObj reads them
    ''' back with CBool(CInt(...)), where any nonzero integer gives True.
    ''' </summary>
    Private Shared Function ToolFlag(b As Boolean) As String
        Return CStr(Math.Abs(CInt(b)))
    End Function

    ''' <summary>
    ''' Settings for feature-based geometric matching, stored as 20 fields after the label.
    ''' UpdateTemplete copies Threshold, MinLength and Size into the curve options, and uses
    ''' X_Offset and Y_Offset as the learn point.
    ''' </summary>
    Public Structure NI_Feature
        Public X_Offset As Integer
        Public Y_Offset As Integer
        Public MinScore As Integer
        Public SearchNum As Integer
        Public RotationAngleRange As Integer
        Public ScaleRange As Integer
        Public SubPixelAccuracy As Boolean
        Public Search_Top As Integer
        Public Search_Left As Integer
        Public Search_Width As Integer
        Public Search_High As Integer
        Public Threshold As Integer
        Public MinLength As Integer
        Public Size As Integer
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

        ''' <summary>
        ''' A wrong label or field count returns False and leaves every field unchanged. Past that
        ''' check, a value that does not convert makes CInt or CDbl throw after the earlier fields
        ''' have already been assigned.
        ''' </summary>
        Public Function SetObj(Str As String) As Boolean
            Dim v() As String = ToolFields(Str, "特征匹配", 20)
            If v Is Nothing Then Return False
            ' The indices follow GetString's order. For example, v(6) is the seventh field after
            ' the label, SubPixelAccuracy. Adding a field means shifting the indices here and
            ' changing the count passed to ToolFields.
            X_Offset = CInt(v(0)) : Y_Offset = CInt(v(1)) : MinScore = CInt(v(2)) : SearchNum = CInt(v(3))
            RotationAngleRange = CInt(v(4)) : ScaleRange = CInt(v(5)) : SubPixelAccuracy = CBool(CInt(v(6)))
            Search_Top = CInt(v(7)) : Search_Left = CInt(v(8)) : Search_Width = CInt(v(9)) : Search_High = CInt(v(10))
            Threshold = CInt(v(11)) : MinLength = CInt(v(12)) : Size = CInt(v(13))
            ' Doubles are written and parsed with the current culture's number format, so a string
            ' read back under another culture's decimal separator may not convert.
            Exposure = CDbl(v(14)) : Gamma = CDbl(v(15)) : Gain = CInt(v(16))
            ErEN = CBool(CInt(v(17))) : MorphologyEN = CBool(CInt(v(18))) : DefaultEN = CBool(CInt(v(19)))
            Return True
        End Function

        ''' <summary>
        ''' The names written before each colon are for readability only, since ToolFields ignores
        ''' them. The field order must stay in step with SetObj.
        ''' </summary>
        Public Function GetString() As String
            Return "特征匹配" & vbTab & "X_Offset:" & X_Offset & vbTab & "Y_Offset:" & Y_Offset & vbTab & "MinScore:" & MinScore & vbTab & "SearchNum:" & SearchNum &
                vbTab & "RotationAngleRange:" & RotationAngleRange & vbTab & "ScaleRange:" & ScaleRange & vbTab & "SubPixelAccuracy:" & ToolFlag(SubPixelAccuracy) &
                vbTab & "Search_Top:" & Search_Top & vbTab & "Search_Left:" & Search_Left & vbTab & "Search_Width:" & Search_Width & vbTab & "Search_High:" & Search_High &
                vbTab & "Threshold:" & Threshold & vbTab & "MinLength:" & MinLength & vbTab & "Size:" & Size &
                vbTab & "Exposure:" & Exposure & vbTab & "Gamma:" & Gamma & vbTab & "Gain:" & Gain &
                vbTab & "ErEN:" & ToolFlag(ErEN) & vbTab & "MorphologyEN:" & ToolFlag(MorphologyEN) & vbTab & "DefaultEN:" & ToolFlag(DefaultEN)
        End Function
    End Structure

    ''' <summary>
    ''' Settings for an edge search along a line from (X_Start, Y_Start) to (X_End, Y_End), stored
    ''' as 15 fields. UpdateTemplete only writes this string to the recipe INI and learns nothing
    ''' from the image.
    ''' </summary>
    Public Structure NI_EdgeTool
        Public X_Start As Integer
        Public Y_Start As Integer
        Public X_End As Integer
        Public Y_End As Integer
        Public MinimumThreshold As Integer
        Public KernelSize As Integer
        Public Width As Integer
        Public StepSize As Integer
        Public ProcessType As EdgeProcess
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

        Public Function SetObj(Str As String) As Boolean
            Dim v() As String = ToolFields(Str, "边缘定位", 15)
            If v Is Nothing Then Return False
            X_Start = CInt(v(0)) : Y_Start = CInt(v(1)) : X_End = CInt(v(2)) : Y_End = CInt(v(3))
            MinimumThreshold = CInt(v(4)) : KernelSize = CInt(v(5)) : Width = CInt(v(6)) : StepSize = CInt(v(7))
            ' Enums are stored as their integer values. CType accepts any integer, including one
            ' with no named member.
            ProcessType = CType(CInt(v(8)), EdgeProcess)
            Exposure = CDbl(v(9)) : Gamma = CDbl(v(10)) : Gain = CInt(v(11))
            ErEN = CBool(CInt(v(12))) : MorphologyEN = CBool(CInt(v(13))) : DefaultEN = CBool(CInt(v(14)))
            Return True
        End Function

        Public Function GetString() As String
            ' ProcessType is written as an integer so that SetObj can read it back with CInt.
            Return "边缘定位" & vbTab & "X_Start:" & X_Start & vbTab & "Y_Start:" & Y_Start & vbTab & "X_End:" & X_End & vbTab & "Y_End:" & Y_End &
                vbTab & "MinimumThreshold:" & MinimumThreshold & vbTab & "KernelSize:" & KernelSize & vbTab & "Width:" & Width & vbTab & "StepSize:" & StepSize &
                vbTab & "ProcessType:" & CInt(ProcessType) & vbTab & "Exposure:" & Exposure & vbTab & "Gamma:" & Gamma & vbTab & "Gain:" & Gain &
                vbTab & "ErEN:" & ToolFlag(ErEN) & vbTab & "MorphologyEN:" & ToolFlag(MorphologyEN) & vbTab & "DefaultEN:" & ToolFlag(DefaultEN)
        End Function

        ''' <summary>Finds the edges along the line from StartPoint to EndPoint.</summary>
        Public Shared Sub EdgeTool(image As VisionImage, StartPoint As PointContour, EndPoint As PointContour, Options As EdgeOptions, ByRef Report As EdgeReport, ProcessType As RakeProcessType)
            ' Using disposes the ROI once EdgeTool returns. The report reaches the caller only
            ' through the ByRef Report argument.
            Using roi As New Roi
                roi.Add(New LineContour(StartPoint, EndPoint))
                ' The RakeProcessType argument is converted to EdgeProcess through its integer
                ' value, so the mapping depends on the two enums' numbers, not their names.
                Report = Algorithms.EdgeTool(image, roi, CType(CInt(ProcessType), EdgeProcess), Options)
            End Using
        End Sub
    End Structure

    ''' <summary>
    ''' Settings for contour extraction in a rectangle (X, Y, Width, Height) rotated by Angle,
    ''' stored as 16 fields. Selection and Direction are written as integers.
    ''' </summary>
    Public Structure NI_ExtractContour
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public Angle As Double
        Public Threshold As Integer
        Public MinLength As Integer
        Public Size As Integer
        Public Selection As ExtractContourSelection
        Public Direction As ExtractContourDirection
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

        Public Function SetObj(Str As String) As Boolean
            Dim v() As String = ToolFields(Str, "边缘轮廓", 16)
            If v Is Nothing Then Return False
            ' Angle is the only Double before the exposure group, so it is parsed with CDbl while
            ' its neighbours use CInt.
            X = CInt(v(0)) : Y = CInt(v(1)) : Width = CInt(v(2)) : Height = CInt(v(3)) : Angle = CDbl(v(4))
            Threshold = CInt(v(5)) : MinLength = CInt(v(6)) : Size = CInt(v(7))
            Selection = CType(CInt(v(8)), ExtractContourSelection) : Direction = CType(CInt(v(9)), ExtractContourDirection)
            Exposure = CDbl(v(10)) : Gamma = CDbl(v(11)) : Gain = CInt(v(12))
            ErEN = CBool(CInt(v(13))) : MorphologyEN = CBool(CInt(v(14))) : DefaultEN = CBool(CInt(v(15)))
            Return True
        End Function

        Public Function GetString() As String
            Return "边缘轮廓" & vbTab & "X:" & X & vbTab & "Y:" & Y & vbTab & "Width:" & Width & vbTab & "Height:" & Height & vbTab & "Angle:" & Angle &
                vbTab & "Threshold:" & Threshold & vbTab & "MinLength:" & MinLength & vbTab & "Size:" & Size &
                vbTab & "Selection:" & CInt(Selection) & vbTab & "Direction:" & CInt(Direction) & vbTab & "Exposure:" & Exposure & vbTab & "Gamma:" & Gamma & vbTab & "Gain:" & Gain &
                vbTab & "ErEN:" & ToolFlag(ErEN) & vbTab & "MorphologyEN:" & ToolFlag(MorphologyEN) & vbTab & "DefaultEN:" & ToolFlag(DefaultEN)
        End Function
    End Structure

    ''' <summary>
    ''' Width-check settings with the same 16-field layout as NI_ExtractContour, except that
    ''' KernelSize replaces MinLength in slot 6 and ClampType and RakeDirection replace the contour
    ''' enums. UpdateTemplete has no case for this type.
    ''' </summary>
    Public Structure NI_Clamp
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public Angle As Double
        Public Threshold As Integer
        Public KernelSize As Integer
        Public Size As Integer
        Public Selection As ClampType
        Public Direction As RakeDirection
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

        Public Function SetObj(Str As String) As Boolean
            Dim v() As String = ToolFields(Str, "宽度检测", 16)
            If v Is Nothing Then Return False
            ' Slots 8 and 9 must hold valid ClampType and RakeDirection integers. A string saved
            ' by NI_ExtractContour also has 16 fields, but it fails the label check.
            X = CInt(v(0)) : Y = CInt(v(1)) : Width = CInt(v(2)) : Height = CInt(v(3)) : Angle = CDbl(v(4))
            Threshold = CInt(v(5)) : KernelSize = CInt(v(6)) : Size = CInt(v(7))
            Selection = CType(CInt(v(8)), ClampType) : Direction = CType(CInt(v(9)), RakeDirection)
            Exposure = CDbl(v(10)) : Gamma = CDbl(v(11)) : Gain = CInt(v(12))
            ErEN = CBool(CInt(v(13))) : MorphologyEN = CBool(CInt(v(14))) : DefaultEN = CBool(CInt(v(15)))
            Return True
        End Function

        Public Function GetString() As String
            Return "宽度检测" & vbTab & "X:" & X & vbTab & "Y:" & Y & vbTab & "Width:" & Width & vbTab & "Height:" & Height & vbTab & "Angle:" & Angle &
                vbTab & "Threshold:" & Threshold & vbTab & "KernelSize:" & KernelSize & vbTab & "Size:" & Size &
                vbTab & "Selection:" & CInt(Selection) & vbTab & "Direction:" & CInt(Direction) & vbTab & "Exposure:" & Exposure & vbTab & "Gamma:" & Gamma & vbTab & "Gain:" & Gain &
                vbTab & "ErEN:" & ToolFlag(ErEN) & vbTab & "MorphologyEN:" & ToolFlag(MorphologyEN) & vbTab & "DefaultEN:" & ToolFlag(DefaultEN)
        End Function
    End Structure

    Partial Structure NI_ShapeFind
        ''' <summary>
        ''' Reads 17 fields. Unlike the other tools here, this text carries no exposure, gamma, gain
        ''' or DefaultEN values, so SetObj leaves whatever those members held.
        ''' </summary>
        Public Function SetObj(Str As String) As Boolean
            Dim v() As String = ToolFields(Str, "形状查找", 17)
            If v Is Nothing Then Return False
            ' Shape comes first and is stored as an integer of ShapeType.
            Shape = CType(CInt(v(0)), ShapeType) : MinScore = CInt(v(1)) : RotationAngleRange = CInt(v(2))
            Threshold = CInt(v(3)) : MinLength = CInt(v(4)) : Size = CInt(v(5)) : MaxGap = CInt(v(6))
            ' Within each pair the maximum comes before the minimum, as in GetString, so swapping
            ' the order on one side would silently exchange the limits.
            Max1 = CInt(v(7)) : Min1 = CInt(v(8)) : Max2 = CInt(v(9)) : Min2 = CInt(v(10))
            Search_Top = CInt(v(11)) : Search_Left = CInt(v(12)) : Search_Width = CInt(v(13)) : Search_High = CInt(v(14))
            ErEN = CBool(CInt(v(15))) : MorphologyEN = CBool(CInt(v(16)))
            Return True
        End Function

        Public Function GetString() As String
            ' The string ends with MorphologyEN, so a string from this version has exactly 17
            ' fields after the label, matching SetObj's count.
            Return "形状查找" & vbTab & "Shape:" & CInt(Shape) & vbTab & "MinScore:" & MinScore & vbTab & "RotationAngleRange:" & RotationAngleRange &
                vbTab & "Threshold:" & Threshold & vbTab & "MinLength:" & MinLength & vbTab & "Size:" & Size & vbTab & "MaxGap:" & MaxGap &
                vbTab & "Max1:" & Max1 & vbTab & "Min1:" & Min1 & vbTab & "Max2:" & Max2 & vbTab & "Min2:" & Min2 &
                vbTab & "Search_Top:" & Search_Top & vbTab & "Search_Left:" & Search_Left & vbTab & "Search_Width:" & Search_Width & vbTab & "Search_High:" & Search_High &
                vbTab & "ErEN:" & ToolFlag(ErEN) & vbTab & "MorphologyEN:" & ToolFlag(MorphologyEN)
        End Function
    End Structure
End Class
