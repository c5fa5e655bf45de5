' The camera's start (settings read back, IMAQdx session or simulation images), the acquisition
' start and stop, and the members the other slices call that had no declaration.
Imports System.IO
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis

Partial Public Class NiCamera
    Inherits UserControl

    ''' <summary>Section prefix of this camera's settings (ConfigPath) and of its tool strings (NI.ini).</summary>
    Friend Const camera As String = "相机"
    Private Const StrTrigger As String = "Trigger"
    Private Const StrSoftware As String = "Software"
    ''' <summary>Serializes GetImage across every camera (SyncLock needs a reference, ImageSL is a SpinLock).</summary>
    Private Shared ReadOnly ImageLock As New Object
    ''' <summary>Flips on every overlay redraw (DrawRedStr).</summary>
    Private hr As Boolean

    Friend NotInheritable Class CameraAttributes
        Public Const AcquisitionInProgress As String = "AcquisitionInProgress"
        Private Sub New()
        End Sub
    End Class

    ''' <summary>Folder of the simulation images: AppDataPath\Images.</summary>
    Public Shared ReadOnly Property SimulationFolder As String
        Get
            Return PLC.AppDataPath & "Images"
        End Get
    End Property

    ''' <summary>
    ''' Opens the camera: reads its settings back from ConfigPath and opens the IMAQdx session of the
    ''' camera named Name. A Simulation camera takes its frames from the images in SimulationFolder
    ''' instead. A camera that does not open is marked with CameraERR.
    ''' </summary>
    Public Sub Open(ByVal CamType As Type, ByVal Name As String)
        CameraType = CamType
        CameraName = Name
        ReDim ImageTemplate(MB_Count - 1)
        ReDim FillImageTemplate(MB_Count - 1)
        Lod = False
        BCG.Brightness = 128 : BCG.Contrast = 45 : BCG.Gamma = 1
        模板编号.Items.Clear()
        For i = 0 To MB_Count - 1
            模板编号.Items.Add(CStr(i))
        Next
        模板编号.SelectedIndex = 0
        LoadSettings()
        CameraERR = False
        ErrMsg = ""
        Try
            If CameraType = Type.Simulation Then
                TestImage.Clear()
                If Directory.Exists(SimulationFolder) Then
                    TestImage.AddRange(Directory.GetFiles(SimulationFolder).Where(Function(f) {".png", ".bmp", ".jpg", ".tif"}.Contains(Path.GetExtension(f).ToLowerInvariant)).OrderBy(Function(f) f))
                End If
                If TestImage.Count = 0 Then Throw New FileNotFoundException("No simulation images in " & SimulationFolder)
                TestImageID = 0
                ImageViewer1.Image.ReadFile(TestImage(0))
            Else
                session = New ImaqdxSession(Name)
                session.Acquisition.Configure(ImaqdxAcquisitionType.Continuous, Math.Max(CamBufferCount, 1))
                InteriorValue.Gain = CInt(ReadAttribute(If(CameraType = Type.Basler, "GainRaw", "Gain"), InteriorValue.Gain))
                InteriorValue.Exposure = CDbl(ReadAttribute(If(CameraType = Type.Basler, "ExposureTimeAbs", "ExposureTime"), InteriorValue.Exposure * 1000)) / 1000
                InteriorValue.Gamma = CDbl(ReadAttribute("Gamma", InteriorValue.Gamma))
                LoadAttributes()
                Dim first As New VisionImage
                session.Snap(first)
                Algorithms.Copy(first, ImageViewer1.Image)
                first.Dispose()
            End If
            SetControl(Gain__, InteriorValue.Gain)
            SetControl(Exposure__, InteriorValue.Exposure)
            SetControl(Gamma__, InteriorValue.Gamma)
        Catch ex As Exception
            DisplayError(ex.Message, True)
        End Try
        Lod = True
        Checked()
        DrawRedStr(ImageViewer1.Image)
    End Sub

    ''' <summary>Stops the scan work of Run; Colse then releases the session.</summary>
    Public Sub [Stop]()
        Timer1.Stop()
        If DoWork IsNot Nothing Then DoWork.Stop()
    End Sub

    ''' <summary>Puts the saved settings (sections Image_Position N and 相机 N of ConfigPath) into the controls and InteriorValue.</summary>
    Private Sub LoadSettings()
        Dim Sec = "Image_Position" & CameraNum
        SetControl(MorphologySize, GetINI(Sec, "MorphologySize", CStr(MorphologySize.Value), ConfigPath))
        SetControl(Er, GetINI(Sec, "ER", CStr(Er.Value), ConfigPath))
        SetControl(Intensify, GetINI(Sec, "Intensify", CStr(Intensify.Value), ConfigPath))
        SetControl(Ratio, GetINI(Sec, "Ratio", CStr(Ratio.Value), ConfigPath))
        SetControl(org_x, GetINI(Sec, "Org_X", CStr(org_x.Value), ConfigPath))
        SetControl(org_y, GetINI(Sec, "Org_Y", CStr(org_y.Value), ConfigPath))
        SetControl(QueueEn, GetINI(Sec, "QueueEn", CStr(QueueEn.Value), ConfigPath))
        SetControl(Rotate__, GetINI(camera & CameraNum, "RotateValue", CStr(Rotate__.Value), ConfigPath))
        SetControl(OperatorsValue, GetINI(camera & CameraNum, "InteriorValue.OperatorsValue", CStr(OperatorsValue.Value), ConfigPath))
        SetIndex(MorphologyMode, GetINI(Sec, "MorphologyMode", CStr(Math.Max(MorphologyMode.SelectedIndex, 0)), ConfigPath))
        SetIndex(OperatorsSelect, GetINI(camera & CameraNum, "InteriorValue.OperatorsSelect", "0", ConfigPath))
        SetIndex(镜像, CStr(CInt(GetINI(Sec, "FXJX", "-1", ConfigPath)) + 1))
        InteriorValue.MorphologySize = CInt(MorphologySize.Value)
        InteriorValue.Er = CInt(Er.Value)
        InteriorValue.Intensify = CInt(Intensify.Value)
        InteriorValue.Ratio = CDbl(Ratio.Value)
        InteriorValue.Org_x = CInt(org_x.Value)
        InteriorValue.Org_y = CInt(org_y.Value)
        InteriorValue.QueueEn = CInt(QueueEn.Value)
        InteriorValue.OperatorsValue = CInt(OperatorsValue.Value)
        InteriorValue.OperatorsSelect = CType(Math.Max(OperatorsSelect.SelectedIndex, 0), OperatorsType)
        InteriorValue.MorphologyMode = CType(Math.Max(MorphologyMode.SelectedIndex, 0), MorphologyMethod)
        RotateValue = CDbl(Rotate__.Value)
        ReverseMode = 镜像.SelectedIndex - 1
    End Sub

    Private Shared Sub SetControl(Box As NumericUpDown, Value As Object)
        Dim v As Decimal
        If Not Decimal.TryParse(CStr(Value), v) Then Return
        Box.Value = Math.Min(Math.Max(v, Box.Minimum), Box.Maximum)
    End Sub

    Private Shared Sub SetIndex(Box As ComboBox, Value As String)
        Dim i As Integer
        If Integer.TryParse(Value, i) AndAlso i >= 0 AndAlso i < Box.Items.Count Then Box.SelectedIndex = i
    End Sub

    Private Function ReadAttribute(Name As String, DefaultValue As Object) As Object
        Dim i = session.Attributes.IndexOf(Name)
        If i < 0 OrElse Not session.Attributes(i).Readable Then Return DefaultValue
        Return session.Attributes(i).GetValue
    End Function

    Private Sub WriteAttribute(Name As String, Value As Object)
        If session Is Nothing Then Return
        Dim i = session.Attributes.IndexOf(Name)
        If i >= 0 AndAlso session.Attributes(i).Writable Then session.Attributes(i).SetValue(Value)
    End Sub

    Private Sub StartAcquisition()
        If session Is Nothing Then Return
        session.Acquisition.Configure(ImaqdxAcquisitionType.Continuous, Math.Max(CamBufferCount, 1))
        session.Acquisition.Start()
    End Sub

    Private Sub StopAcquisition()
        If session Is Nothing Then Return
        session.Acquisition.Stop()
        session.Acquisition.Unconfigure()
    End Sub

    ''' <summary>Exposure time in ms (the camera takes µs).</summary>
    Public Property Exposure As Double
        Get
            Return InteriorValue.Exposure
        End Get
        Set(value As Double)
            WriteAttribute(If(CameraType = Type.Basler, "ExposureTimeAbs", "ExposureTime"), value * 1000)
            InteriorValue.Exposure = value
        End Set
    End Property

    Public Property Gamma As Double
        Get
            Return InteriorValue.Gamma
        End Get
        Set(value As Double)
            WriteAttribute("Gamma", value)
            InteriorValue.Gamma = value
        End Set
    End Property

    Public Function GetOrgX() As Integer
        Return InteriorValue.Org_x
    End Function

    Public Function GetOrgY() As Integer
        Return InteriorValue.Org_y
    End Function

    Public Function GetRatio() As Double
        Return InteriorValue.Ratio
    End Function

    ''' <summary>The request for a manual coordinate entry (the same flag and arguments as Man).</summary>
    Public Property Executing(
                        Optional Str As String = Nothing,
                        Optional GetImage As Boolean = True,
                        Optional Template As Integer = -1,
                        Optional AxisX As Integer = -1,
                        Optional AxisY As Integer = -1,
                        Optional AxisX_Negate As Boolean = False,
                        Optional AxisY_Negate As Boolean = False) As Boolean
        Get
            Return Man(Str, GetImage, Template, AxisX, AxisY, AxisX_Negate, AxisY_Negate)
        End Get
        Set(value As Boolean)
            Man(Str, GetImage, Template, AxisX, AxisY, AxisX_Negate, AxisY_Negate) = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the tool of template Num and leaves its results in CCD_Result. The tool comes from the
    ''' trigger (NI_Template) unless FromSettings is set or none was given; then it is read from the
    ''' product's tool strings. No tool, or a tool that cannot run here, gives EN_Invalid.
    ''' </summary>
    Friend Function Execute(ByVal Num As Integer, ByVal FromSettings As Boolean) As NICamera_ERR
        Dim Tool As Object = If(FromSettings OrElse NI_Template Is Nothing, GetTemplateInfo(Num), NI_Template)
        Select Case True
            Case TypeOf Tool Is NI_Pattern : Return DirectCast(Tool, NI_Pattern).Run(Num, Me)
            Case TypeOf Tool Is NI_ShapeFind : Return DirectCast(Tool, NI_ShapeFind).Run(Num, Me)
            Case TypeOf Tool Is NI_FindStraightEdge : Return DirectCast(Tool, NI_FindStraightEdge).Run(Num, Me)
            Case TypeOf Tool Is NI_FindCircularEdge : Return DirectCast(Tool, NI_FindCircularEdge).Run(Num, Me)
            Case TypeOf Tool Is NI_LineCrossover : Return DirectCast(Tool, NI_LineCrossover).Run(Num, Me)
            Case TypeOf Tool Is NI_LineCrossover1 : Return DirectCast(Tool, NI_LineCrossover1).Run(Num, Me)
            Case TypeOf Tool Is NI_OCRSession : Return DirectCast(Tool, NI_OCRSession).Run(Num, Me)
            Case TypeOf Tool Is NI_Barcode : Return DirectCast(Tool, NI_Barcode).Run(Num, Me)
            Case TypeOf Tool Is NI_MatrixBarcode : Return DirectCast(Tool, NI_MatrixBarcode).Run(Num, Me)
            Case TypeOf Tool Is NI_QRCode : Return DirectCast(Tool, NI_QRCode).Run(Num, Me)
            Case TypeOf Tool Is NI_PDF417Barcode : Return DirectCast(Tool, NI_PDF417Barcode).Run(Num, Me)
            Case TypeOf Tool Is NI_VeriCode : Return DirectCast(Tool, NI_VeriCode).Run(Num, Me)
            Case TypeOf Tool Is NI_Multi : Return DirectCast(Tool, NI_Multi).Run(Num, Me)
            Case Else : Return NICamera_ERR.EN_Invalid
        End Select
    End Function

    ''' <summary>
    ''' Turns the found lines into a position: one line (or IncludedAngleErr 0) gives its middle
    ''' and its angle; two lines must cross at 90° within IncludedAngleErr degrees and give their
    ''' crossing (Mode 0) or the middle between their middles (other Mode), with the angle of the
    ''' first line. An angle beyond ±AngleErr of the nearest axis fails.
    ''' </summary>
    Friend Function Fixed(ByRef Results As CrossoverResults, ByVal Mode As Integer, ByVal AngleErr As Double, ByVal IncludedAngleErr As Integer) As Boolean
        Dim L = Results.vaLineMatches
        If L Is Nothing OrElse L.Count = 0 Then Return False
        Dim a1 = LineAngle(L(0).Line)
        Dim d = a1 Mod 90
        If Math.Min(d, 90 - d) > AngleErr Then Return False
        Results.Angle = a1
        Results.Scale = 1
        If L.Count = 1 OrElse IncludedAngleErr = 0 Then
            Results.Point = Middle(L(0).Line)
            Return True
        End If
        Dim Included = Math.Abs(a1 - LineAngle(L(1).Line)) Mod 180
        If Math.Abs(90 - Included) > IncludedAngleErr Then Return False
        If Mode = 0 Then
            Dim p1 = L(0).Line.Start, p2 = L(0).Line.End, p3 = L(1).Line.Start, p4 = L(1).Line.End
            Dim den = (p1.X - p2.X) * (p3.Y - p4.Y) - (p1.Y - p2.Y) * (p3.X - p4.X)
            If Math.Abs(den) < 0.000001 Then Return False
            Dim t = ((p1.X - p3.X) * (p3.Y - p4.Y) - (p1.Y - p3.Y) * (p3.X - p4.X)) / den
            Results.Point = New PointContour(p1.X + t * (p2.X - p1.X), p1.Y + t * (p2.Y - p1.Y))
        Else
            Dim m1 = Middle(L(0).Line), m2 = Middle(L(1).Line)
            Results.Point = New PointContour((m1.X + m2.X) / 2, (m1.Y + m2.Y) / 2)
        End If
        Return True
    End Function

    ''' <summary>Angle of a line in degrees, 0 to 180, with y growing downward.</summary>
    Private Shared Function LineAngle(Line As LineContour) As Double
        Dim a = Math.Atan2(-(Line.End.Y - Line.Start.Y), Line.End.X - Line.Start.X) * 180 / Math.PI
        If a < 0 Then a += 180
        If a >= 180 Then a -= 180
        Return a
    End Function

    Private Shared Function Middle(Line As LineContour) As PointContour
        Return New PointContour((Line.Start.X + Line.End.X) / 2, (Line.Start.Y + Line.End.Y) / 2)
    End Function

    ''' <summary>
    ''' Keeps only the search area of the shape tool in Image (Invert: clears it instead). The rest
    ''' is filled black, or white for a dark code. DrawEN records the area as a search frame.
    ''' </summary>
    Friend Sub Mask_From_ShapeFind(ByVal Image As VisionImage, ByVal Tool As NI_ShapeFind, ByVal DrawEN As Boolean, ByVal Invert As Boolean, ByVal Dark As Boolean)
        Dim r As New Rectangle(Tool.Search_Left, Tool.Search_Top, Tool.Search_Width, Tool.Search_High)
        Dim a = Image.ImageToArray.U8
        Dim Fill As Byte = If(Dark, CByte(255), CByte(0))
        For y As Integer = 0 To a.GetLength(0) - 1
            For x As Integer = 0 To a.GetLength(1) - 1
                If r.Contains(x, y) = Invert Then a(y, x) = Fill
            Next
        Next
        Image.ArrayToImage(New PixelValue2D(a))
        If DrawEN Then SearchFrame.Add(New RectangleContour(r.Left, r.Top, r.Width, r.Height))
    End Sub
End Class
