' Stand-in for National Instruments Vision for .NET (NationalInstruments.Vision.Analysis): the option, descriptor
' and report types the program passes to and reads from the analysis functions, and their enumerations.
Imports System.Collections.ObjectModel

Namespace NationalInstruments.Vision.Analysis

    Public Enum MatchingAlgorithm
        MatchGrayValuePyramid = 1
        MatchGradientsPyramid = 2
        MatchGrayValuePyramidRobust = 3
    End Enum
    Public Enum LearnSetupOption
        LearningMode = 100
        LowThreshold = 101
        PixelXOffset = 102
        PixelYOffset = 103
        PyramidLevel = 104
        ExtractionMode = 105
    End Enum
    Public Enum ExtractionMode
        NormalImage = 0
        UniformRegions = 1
    End Enum
    Public Enum EdgeFilterSize
        Fine = 0
        Normal = 1
        ContourTracing = 2
    End Enum
    Public Enum ThresholdMethod
        Clustering = 0
        Entropy = 1
        Metric = 2
        Moments = 3
        InterClass = 4
    End Enum
    Public Enum ComparisonFunction
        ClearLess = 0
        ClearLessOrEqual = 1
        ClearEqual = 2
        ClearGreaterOrEqual = 3
        ClearGreater = 4
    End Enum
    Public Enum InterpolationMethod
        ZeroOrder = 0
        Bilinear = 1
        Quadratic = 2
        CubicSpline = 3
    End Enum
    Public Enum ColumnProcessingMode
        Average = 0
        Median = 1
    End Enum
    Public Enum EdgePolaritySearchMode
        All = 0
        Rising = 1
        Falling = 2
    End Enum
    Public Enum RakeDirection
        LeftToRight = 0
        RightToLeft = 1
        TopToBottom = 2
        BottomToTop = 3
    End Enum
    Public Enum SpokeDirection
        OutsideToInside = 0
        InsideToOutside = 1
    End Enum
    Public Enum RakeProcessType
        GetFirstEdges = 0
        GetFirstAndLastEdges = 1
        GetAllEdges = 2
        GetBestEdges = 3
    End Enum
    Public Enum StraightEdgeSearchMode
        FirstRakeEdges = 0
        BestRakeEdges = 1
        HoughEdgeRake = 2
        ProjectionEdge = 3
    End Enum
    Public Enum EdgeProcess
        First = 0
        FirstAndLast = 1
        All = 2
        Best = 3
    End Enum
    Public Enum ExtractContourDirection
        RectLeftRight = 0
        RectRightLeft = 1
        RectTopBottom = 2
        RectBottomTop = 3
        AnnulusInnerOuter = 4
        AnnulusOuterInner = 5
    End Enum
    Public Enum ExtractContourSelection
        Closest = 0
        Longest = 1
        Strongest = 2
    End Enum
    Public Enum ConnectionConstraintType
        DistanceConstraint = 0
        AngleConstraint = 1
        ConnectivityConstraint = 2
        GradientConstraint = 3
    End Enum
    <Flags>
    Public Enum GeometricMatchModes
        ShiftInvariant = 0
        RotationInvariant = 1
        ScaleInvariant = 2
        OcclusionInvariant = 4
    End Enum
    Public Enum StructuringElementShape
        Square = 0
        Hexagon = 1
    End Enum
    Public Enum SymmetryOperation
        Horizontal = 0
        Vertical = 1
        CentralSymmetry = 2
        FirstDiagonal = 3
        SecondDiagonal = 4
    End Enum
    Public Enum MorphologyMethod
        AutoM = 0
        Close = 1
        Dilate = 2
        Erode = 3
        Gradient = 4
        GradientOut = 5
        GradientIn = 6
        Open = 7
        PClose = 8
        POpen = 9
        Thick = 10
        Thin = 11
        TopHat = 12
        BlackTopHat = 13
    End Enum
    Public Enum MathLookupOperator
        Linear = 0
        Logarithmic = 1
        Exponential = 2
        Square = 3
        SquareRoot = 4
        PowerX = 5
        PowerXInverse = 6
    End Enum
    Public Enum BarcodeTypes
        Codabar = 1
        Code39 = 2
        Code93 = 4
        Code128 = 8
        Ean8 = 16
        Ean13 = 32
        I2Of5 = 64
        Msi = 128
        Upca = 256
    End Enum
    Public Enum OcrThresholdMode
        FixedRange = 0
        ComputedUniform = 1
        ComputedLinear = 2
        ComputedNonlinear = 3
    End Enum
    Public Enum OcrReadMode
        Low = 0
        Medium = 1
        High = 2
    End Enum
    Public Enum Pdf417SearchMode
        Normal = 0
        Exhaustive = 1
    End Enum
    Public Enum QRPolarity
        AutoDetect = -2
        BlackOnWhite = 0
        WhiteOnBlack = 1
    End Enum
    Public Enum QRDimension
        AutoDetect = 0
        Size21x21 = 21
        Size25x25 = 25
        Size29x29 = 29
    End Enum
    Public Enum QRModelType
        AutoDetect = 0
        Micro = 1
        Model1 = 2
        Model2 = 3
    End Enum
    Public Enum QRMirrorMode
        Automatic = 0
        Mirrored = 1
        Normal = 2
    End Enum
    Public Enum QRCellFilterMode
        Automatic = 0
        Average = 1
    End Enum
    Public Enum QRCellSampleSize
        Automatic = 0
    End Enum
    Public Enum QRDemodulationMode
        Automatic = 0
    End Enum
    Public Enum QRRotationMode
        Unlimited = 0
    End Enum
    Public Enum DataMatrixGradingMode
        None = 0
        PrepareForAim = 1
    End Enum
    Public Enum DataMatrixCellFillMode
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixCellFilterMode
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixCellSampleSize
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixDemodulationMode
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixEcc
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixMirrorMode
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixPolarity
        AutoDetect = -2
    End Enum
    Public Enum DataMatrixRotationMode
        Unlimited = 0
    End Enum
    Public Enum DataMatrixAdvancedProcessing
        Opening = 0
        VariableAmbiguity = 1
        Scanning = 2
        Perspective = 3
        ExpandSize = 4
    End Enum

    ' ---- pattern matching ----

    Public Class RotationAngleRange
        Public Property Lower As Double
        Public Property Upper As Double
        Public Sub New()
        End Sub
        Public Sub New(lower As Double, upper As Double)
            Me.Lower = lower : Me.Upper = upper
        End Sub
    End Class

    Public Class PMLearnAdvancedSetupDataOption
        Public Property [Option] As LearnSetupOption
        Public Property Value As Double
        Public Sub New(setupOption As LearnSetupOption, value As Double)
            [Option] = setupOption : Me.Value = value
        End Sub
    End Class

    Public Class PMMatchAdvancedSetupDataOption
        Public Property [Option] As Integer
        Public Property Value As Double
        Public Sub New(setupOption As Integer, value As Double)
            [Option] = setupOption : Me.Value = value
        End Sub
    End Class

    Public Class PyramidMatchInfo
        Public Property MaxPyramidLevel As Integer
        Public Property OptimalPyramidLevel As Integer
        Public Property MaxPyramidLevelToStoreData As Integer
    End Class

    Public Class MatchOffsetInfo
        Public Property MatchOffsetX As Double
        Public Property MatchOffsetY As Double
    End Class

    Public Class PatternMatchTemplateInfo
        Public Property PyramidMatchInfo As New PyramidMatchInfo
        Public Property MatchOffsetInfo As New MatchOffsetInfo
    End Class

    Public Class PatternMatchReport
        Public Property Position As New PointContour
        Public Property Rotation As Double
        Public Property Scale As Double = 1
        Public Property Score As Double
        Public Property Corners As New Collection(Of PointContour)
    End Class

    Public Class GeometricEdgeBasedPatternMatch
        Public Property Position As New PointContour
        Public Property Rotation As Double
        Public Property Scale As Double = 100
        Public Property Score As Double
        Public Property CorrelationScore As Double
        Public Property Corners As New Collection(Of PointContour)
    End Class

    Public Class GeometricFeatureBasedPatternMatch
        Inherits GeometricEdgeBasedPatternMatch
    End Class

    Public Class LearnGeometricPatternEdgeBasedAdvancedOptions
    End Class

    Public Class MatchGeometricPatternEdgeBasedOptions
        Public Property MinimumMatchScore As Double = 800
        Public Property NumberOfMatchesRequested As Integer = 1
    End Class

    Public Class MatchGeometricPatternFeatureBasedOptions
        Inherits MatchGeometricPatternEdgeBasedOptions
    End Class

    Public Class CurveOptions
        Public Property ExtractionMode As ExtractionMode
        Public Property FilterSize As EdgeFilterSize = EdgeFilterSize.Normal
        Public Property MaximumEndPointGap As Integer = 10
        Public Property Threshold As Double = 75
        Public Property MinimumLength As Integer = 25
        Public Property RowStepSize As Integer = 15
        Public Property ColumnStepSize As Integer = 15
    End Class

    ' ---- edges and shapes ----

    Public Class EdgeOptions
        Public Property ColumnProcessingMode As ColumnProcessingMode
        Public Property InterpolationType As InterpolationMethod = InterpolationMethod.Bilinear
        Public Property KernelSize As Integer = 3
        Public Property MinimumThreshold As Double = 10
        Public Property Polarity As EdgePolaritySearchMode
        Public Property Width As Integer = 3
    End Class

    Public Class StraightEdgeOptions
        Public Property AngleRange As Double = 45
        Public Property AngleTolerance As Double = 1
        Public Property HoughIterations As Integer = 5
        Public Property MinimumCoverage As Double = 25
        Public Property MinimumSignalToNoiseRatio As Double
        Public Property NumberOfLines As Integer = 1
        Public Property Orientation As Double
        Public Property ScoreRange As New Range(0, 1000)
        Public Property StepSize As Integer = 10
        Public Property SearchMode As StraightEdgeSearchMode
    End Class

    Public Class EdgeInfo
        Public Property Position As New PointContour
    End Class

    Public Class EdgeReport
        Public Property Edges As New Collection(Of EdgeInfo)
    End Class

    Public Class SearchLineInfo
        Public Property Line As New LineContour
        Public Property EdgeReport As New EdgeReport
    End Class

    Public Class RakeReport
        Public Property SearchLines As New Collection(Of SearchLineInfo)
        Public Property FirstEdges As New Collection(Of EdgeInfo)
        Public Property LastEdges As New Collection(Of EdgeInfo)
    End Class

    Public Class StraightEdge
        Public Property StraightEdge As New LineContour
        Public Property Angle As Double
        Public Property Score As Double
        Public Property Straightness As Double
        Public Property EdgesUsed As New Collection(Of EdgeInfo)
    End Class

    Public Class StraightEdgeReport
        Public Property StraightEdges As New Collection(Of StraightEdge)
        Public Property SearchLines As New Collection(Of SearchLineInfo)
    End Class

    Public Class FindCircularEdgeOptions
        Public Property Direction As SpokeDirection
        Public Property EdgeOptions As New EdgeOptions
        Public Sub New()
        End Sub
        Public Sub New(direction As SpokeDirection)
            Me.Direction = direction
        End Sub
    End Class

    Public Class CircularEdgeFitOptions
        Public Property ProcessType As RakeProcessType
        Public Property StepSize As Integer = 10
        Public Property MaxPixelRadius As Double = 3
    End Class

    Public Class FindCircularEdgeReport
        Public Property CircleFound As Boolean
        Public Property Center As New PointContour
        Public Property Radius As Double
        Public Property Roundness As Double
    End Class

    Public Class ShapeDetectionOptions
        Public Property MinimumMatchScore As Double = 800
        Public Property Mode As GeometricMatchModes
        Public Property RotationAngleRanges As New Collection(Of Range)
        Public Property ScaleRange As New Range(75, 125)
    End Class

    Public Class CircleDescriptor
        Public Property MinimumRadius As Double
        Public Property MaximumRadius As Double
        Public Sub New(minimumRadius As Double, maximumRadius As Double)
            Me.MinimumRadius = minimumRadius : Me.MaximumRadius = maximumRadius
        End Sub
    End Class

    Public Class EllipseDescriptor
        Public Property MajorRadius As Range
        Public Property MinorRadius As Range
        Public Sub New(majorRadius As Range, minorRadius As Range)
            Me.MajorRadius = majorRadius : Me.MinorRadius = minorRadius
        End Sub
    End Class

    Public Class RectangleDescriptor
        Public Property Width As Range
        Public Property Height As Range
        Public Sub New(width As Range, height As Range)
            Me.Width = width : Me.Height = height
        End Sub
    End Class

    Public Class LineDescriptor
        Public Property MinimumLength As Double
        Public Property MaximumLength As Double
        Public Sub New(minimumLength As Double, maximumLength As Double)
            Me.MinimumLength = minimumLength : Me.MaximumLength = maximumLength
        End Sub
    End Class

    Public Class CircleMatch
        Public Property Center As New PointContour
        Public Property Radius As Double
        Public Property Score As Double
    End Class

    Public Class EllipseMatch
        Public Property Center As New PointContour
        Public Property MajorRadius As Double
        Public Property MinorRadius As Double
        Public Property Rotation As Double
        Public Property Score As Double
    End Class

    Public Class RectangleMatch
        Public Property Corners As New Collection(Of PointContour)
        Public Property Rotation As Double
        Public Property Score As Double
    End Class

    Public Class LineMatch
        Public Property Line As New LineContour
        Public Property Rotation As Double
        Public Property Score As Double
    End Class

    Public Class CurveParameters
        Public Property ExtractionMode As ExtractionMode
        Public Property Threshold As Double = 75
        Public Property FilterSize As EdgeFilterSize = EdgeFilterSize.Normal
        Public Property MinimumLength As Integer = 25
        Public Property SearchStep As Integer = 15
        Public Property MaximumEndPointGap As Integer = 10
    End Class

    Public Class ConnectionConstraint
        Public Property ConstraintType As ConnectionConstraintType
        Public Property Range As New Range
        Public Sub New()
        End Sub
        Public Sub New(constraintType As ConnectionConstraintType, range As Range)
            Me.ConstraintType = constraintType : Me.Range = range
        End Sub
    End Class

    Public Class ExtractContourReport
        Public Property ContourPoints As New Collection(Of PointContour)
        Public Property SourcePoints As New Collection(Of PointContour)
    End Class

    Public Class CurveReport
        Public Property Points As New Collection(Of PointContour)
    End Class

    Public Class SimpleEdgeOptions
    End Class

    Public Class RoiProfileReport
        Public Property Pixels As New Collection(Of PointContour)
    End Class

    ' ---- image processing ----

    Public Class ThresholdData
        Public Property Range As New Range
    End Class

    Public Class HistogramReport
        Public Property Histogram As Integer() = New Integer() {}
    End Class

    Public Class StructuringElement
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Shape As StructuringElementShape
        Friend Kernel As Integer()
        Public Sub New(width As Integer, height As Integer, kernel As Integer())
            Me.Width = width : Me.Height = height : Me.Kernel = kernel
        End Sub
    End Class

    Public Class BcgOptions
        Public Property Brightness As Double = 128
        Public Property Contrast As Double = 45
        Public Property Gamma As Double = 1
        Public Sub New(brightness As Double, contrast As Double, gamma As Double)
            Me.Brightness = brightness : Me.Contrast = contrast : Me.Gamma = gamma
        End Sub
    End Class

    ' ---- OCR and codes ----

    Public Class OcrProcessingOptions
        Public Property Mode As OcrThresholdMode
        Public Property DarkCharacters As Boolean
        Public Property ErosionCount As Integer
    End Class

    Public Class ReadTextOptions
        Public Property AcceptanceLevel As Integer = 700
    End Class

    Public Class OcrSpacingOptions
        Public Property MinimumCharSpacing As Integer = 1
    End Class

    Public Class CharacterStatistics
        Public Property BoundingRectangle As New RectangleContour
    End Class

    Public Class CharacterReport2
        Public Property CharacterValue As String = ""
        Public Property ClassificationScore As Double
        Public Property CharacterStatistics As New CharacterStatistics
    End Class

    Public Class ReadTextReport2
        Public Property CharacterReports As New Collection(Of CharacterReport2)
    End Class

    ''' <summary>An OCR session with a character set file; it has no trained characters here and reads none.</summary>
    Public Class OcrSession
        Implements IDisposable
        Public ReadOnly Property ProcessingOptions As New OcrProcessingOptions
        Public ReadOnly Property ReadTextOptions As New ReadTextOptions
        Public ReadOnly Property SpacingOptions As New OcrSpacingOptions
        Public ReadOnly Property CharacterSetFile As String
        Public Sub New(characterSetFile As String, readMode As OcrReadMode)
            Me.CharacterSetFile = characterSetFile
        End Sub
        ''' <summary>
        ''' image, numberOfLines and roi are all ignored, so every call returns an empty report with
        ''' no character reports, whereas the library reads text from the image inside the roi.
        ''' </summary>
        Public Function ReadText2(image As VisionImage, numberOfLines As Integer, roi As Roi) As ReadTextReport2
            Return New ReadTextReport2
        End Function
        ''' <summary>
        ''' The body is empty, so disposing releases nothing, unlike the library session, which
        ''' frees the resources it holds.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class BarcodeReport
        Public Property BarcodeType As BarcodeTypes
        Public Property ConfidenceLevel As Double
        Public Property Text As String = ""
    End Class

    Public Class DataMatrixDescriptionOptions
        Public Property AspectRatio As Double
        Public Property CellFill As DataMatrixCellFillMode
        Public Property Columns As Integer
        Public Property Ecc As DataMatrixEcc
        Public Property MinimumBorderIntegrity As Double
        Public Property MirrorMode As DataMatrixMirrorMode
        Public Property Polarity As DataMatrixPolarity
        Public Property Rectangle As Boolean
        Public Property Rows As Integer
    End Class

    Public Class DataMatrixSizeOptions
        Public Property MaximumSize As Integer
        Public Property MinimumSize As Integer
        Public Property QuietZoneWidth As Integer
    End Class

    Public Class DataMatrixSearchOptions
        Public Property CellFilterMode As DataMatrixCellFilterMode
        Public Property CellSampleSize As DataMatrixCellSampleSize
        Public Property DemodulationMode As DataMatrixDemodulationMode
        Public Property EdgeThreshold As Integer
        Public Property InitialSearchVectorWidth As Integer
        Public Property MaximumIterations As Integer
        Public Property RotationMode As DataMatrixRotationMode
        Public Property SkewDegreesAllowed As Integer
        Public Property SkipLocation As Boolean
    End Class

    Public Class DataMatrixAdvancedOptions
        Public Property Processing As DataMatrixAdvancedProcessing
        Public Property Value As Integer
        Public Sub New(processing As DataMatrixAdvancedProcessing, value As Integer)
            Me.Processing = processing : Me.Value = value
        End Sub
    End Class

    Public Class DataMatrixReport
        Public Property Found As Boolean
        Public Property StringData As String = ""
        Public Property Corners As New Collection(Of PointContour)
    End Class

    Public Class QRDescriptionOptions
        Public Property Dimensions As QRDimension
        Public Property MirrorMode As QRMirrorMode
        Public Property ModelType As QRModelType
        Public Property Polarity As QRPolarity
    End Class

    Public Class QRSizeOptions
        Public Property MinimumSize As Integer
        Public Property MaximumSize As Integer
        Public Sub New(minimumSize As Integer, maximumSize As Integer)
            Me.MinimumSize = minimumSize : Me.MaximumSize = maximumSize
        End Sub
    End Class

    Public Class QRSearchOptions
        Public Property CellFilterMode As QRCellFilterMode
        Public Property CellSampleSize As QRCellSampleSize
        Public Property DemodulationMode As QRDemodulationMode
        Public Property EdgeThreshold As Integer
        Public Property RotationMode As QRRotationMode
        Public Property SkewDegreesAllowed As Integer
        Public Property SkipLocation As Boolean
    End Class

    Public Class QRReport
        Private _data As Byte() = New Byte() {}
        Public Property Found As Boolean
        Public Property Corners As New Collection(Of PointContour)
        ''' <summary>
        ''' GetData always returns an empty array here because nothing ever sets _data, whereas the
        ''' library gives the decoded bytes of a QR code that was found.
        ''' </summary>
        Public Function GetData() As Byte()
            Return _data
        End Function
    End Class

    Public Class Pdf417Report
        Public Property StringData As String = ""
        Public Property Corners As New Collection(Of PointContour)
    End Class

End Namespace
