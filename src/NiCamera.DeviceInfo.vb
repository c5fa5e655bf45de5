' Wraps an NI IMAQdx camera session in a Windows Forms user control and reports the device's frame
' rate, vendor, model, serial number and bus type from the session's attributes. Each reading is
' cached in a *_Temp field, so the last known value is returned whenever no session is open, the
' camera type is not handled, or an attribute read throws. The AngleErr, Busy and ERR properties
' guard their backing fields with the same Enter(gotLock)/Exit pattern, so other threads can read
' and write them. Colse shuts the session down in a fixed order. Errors are routed to
' DisplayError, which can also drop the session.
Imports System.Threading
Imports CSharp_DotNet.AutoSuspensionIcon
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision

Partial Public Class NiCamera
    Inherits UserControl

    Private actualBufferNumber_Temp As Long = -1 '实际图像数
    Private CamBufferCount_Temp As Integer = 1
    ''' <summary>
    ''' Public frame-rate ceiling: the FPS getter clamps Hikvision and MindVision rates to this
    ''' value, and the FPS setter writes it to Hikvision cameras.
    ''' </summary>
    Public MB_Count As Integer = 16

    Public FindCircularLine, FindCircularPoint As New List(Of ResultsAidedClass)
    Public FindCircularWidth As New List(Of CircularWidth)

    Private Add As Short = -1

    Private Man_Template As Integer = -1
    Private Man_AxisX As Integer = -1
    Private Man_AxisY As Integer = -1
    Private Man_AxisX_Negate As Boolean = False
    Private Man_AxisY_Negate As Boolean = False



    Private DistanceErr_Temp As Double = 0.5
    Private AngleErr_Temp As Double = 5
    Private ReadOnly St As New Stopwatch

    Public Cycle As Integer = 1

    Private ImageUpdate_Temp As Boolean = True
    Private NeedleSize_Temp As Double = 1
    Private MaxDeviation_Temp As Double = 4

    Friend SearchFrame As New Roi


    Public SplicerCamera As New List(Of NiCamera)
    Private ErrMsg_Temp As String = ""

    ''' <summary>
    ''' Delegate of type PLC.Work bound to ListView1Refresh, kept so the same delegate instance can
    ''' be handed on.
    ''' </summary>
    Private ReadOnly ListView1RefreshWork As PLC.Work = AddressOf ListView1Refresh


    Public Max_FPS As UInt16 = 10

    ''' <summary>
    ''' Value FPS returns before any session read succeeds, for example for a Basler camera with no
    ''' open session.
    ''' </summary>
    Private FPS_Temp As Double = 92.5
    Private VendorName_Temp As String = ""
    Private ModelName_Temp As String = ""
    Private SerialNumber_Temp As String = ""
    Private BusType_Temp As String = ""
    Protected Friend TestImage As New List(Of String)
    ''' <summary>
    ''' Starts as Idle and is read and written only through the locked ERR property.
    ''' </summary>
    Private ERR_Temp As NICamera_ERR = NICamera_ERR.Idle

    Public CCD_Result As New List(Of XY_Score)
    Private updatingControls As Boolean = False
    Public Delay As Integer = 20

    Private ImageBuffer As New VisionImage()

    Private CCDForm As New CCDForm

    ''' <summary>
    ''' 相机角度误差
    ''' </summary>

    Public Property AngleErr As Double
        Get
            ' gotLock is set by Enter only when the lock is actually taken, so Finally releases it
            ' only in that case. If Enter throws, the Catch still returns the field, read without
            ' the lock.
            Dim gotLock As Boolean = False
            Try
                AngleErr_sl.Enter(gotLock)
                Return AngleErr_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Return AngleErr_Temp
            Finally
                If gotLock Then AngleErr_sl.Exit()
            End Try
        End Get
        Set(value As Double)
            Dim gotLock As Boolean = False
            Try
                AngleErr_sl.Enter(gotLock)
                AngleErr_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
            Finally
                If gotLock Then AngleErr_sl.Exit()
            End Try
        End Set
    End Property

    Public ReadOnly Property CCD_Width As Integer
        Get
            ' Falls back to 640 when the image has no width yet, which keeps SplitterDistanceFit
            ' from dividing by zero.
            If ImageViewer1.Image.Width > 0 Then
                Return ImageViewer1.Image.Width
            Else
                Return 640
            End If
        End Get
    End Property

    Public ReadOnly Property CCD_Height As Integer
        Get
            ' Falls back to 480 when the image has no height yet, matching the 640 fallback width.
            If ImageViewer1.Image.Height > 0 Then
                Return ImageViewer1.Image.Height
            Else
                Return 480
            End If
        End Get
    End Property


    ''' <summary>
    ''' The getter picks a source by CameraType. Basler and Hikvision read the live attribute, while
    ''' CSRAY, Daheng and MindVision derive the rate from InteriorValue.Exposure. Any exception, or
    ''' any other type, ends at the final Return of the cached FPS_Temp.
    ''' </summary>
    Public Property FPS As Double
        Get
            Try
                Select Case CameraType
                    Case Type.Basler
                        If IsNothing(session) Then
                            Return FPS_Temp
                        Else
                            FPS_Temp = session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRateAbs")).GetValue
                            ' Rounds to three decimals: 29.99967 × 1000 = 29999.67, CInt gives
                            ' 30000, and dividing by 1000 gives 30.
                            Return CInt(FPS_Temp * 1000) / 1000
                        End If
                    Case Type.Hikvision
                        If IsNothing(session) Then
                            Return FPS_Temp
                        Else
                            FPS_Temp = session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).GetValue
                            ' When the camera reports more than Max_FPS, the cap is written if the
                            ' attribute is writable. The rate is then read back, so the returned
                            ' value is what the camera accepted rather than the requested cap.
                            If FPS_Temp > Max_FPS Then
                                If session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).Writable Then
                                    session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).SetValue(CDbl(Max_FPS))
                                End If
                                FPS_Temp = session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).GetValue
                            End If
                            Return CInt(FPS_Temp * 1000) / 1000
                        End If
                    Case Type.CSRAY, Type.Daheng_Imavision
                        ' Takes the last dash-separated segment of ModelName and keeps only its
                        ' digits as the rate limit, so a segment "60GM" yields 60. With no digits,
                        ' Result stays empty, the assignment to Temp throws, and the Catch returns
                        ' the previous FPS_Temp.
                        Dim ModelName_ As String() = ModelName.Split("-")
                        Dim Temp As Double, Result As String = ""
                        For i = 0 To ModelName_(ModelName_.Length - 1).Length - 1
                            If IsNumeric(ModelName_(ModelName_.Length - 1).Substring(i, 1)) Then Result &= ModelName_(ModelName_.Length - 1).Substring(i, 1)
                        Next
                        Temp = Result
                        ' With Exposure 20, 1000 / 20 = 50, so 50 is returned when the model limit
                        ' is 60. An Exposure of 0 gives Infinity, CInt then throws, and the cached
                        ' value is returned.
                        FPS_Temp = CInt(1000 / InteriorValue.Exposure * 1000) / 1000
                        If FPS_Temp > Temp Then
                            Return Temp
                        Else
                            Return FPS_Temp
                        End If
                    Case Type.MindVision
                        ' Same exposure-based rate as the CSRAY branch, but capped by Max_FPS
                        ' (default 10) instead of a limit taken from the model name.
                        FPS_Temp = CInt(1000 / InteriorValue.Exposure * 1000) / 1000
                        If FPS_Temp > Max_FPS Then
                            Return Max_FPS
                        Else
                            Return FPS_Temp
                        End If
                    Case Else

                End Select
            Catch ex As Exception
            End Try
            Return FPS_Temp
        End Get

        Set(value As Double)
            ' Acts only for Hikvision cameras. The test uses the cached FPS_Temp, not value: if
            ' the last reading exceeded Max_FPS, the cap is written whatever value was requested.
            ' The value is not cached here, so the next FPS read fetches it again.
            Select Case CameraType

                Case Type.Hikvision
                    If FPS_Temp > Max_FPS Then
                        If session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).Writable Then
                            session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).SetValue(CDbl(Max_FPS))
                        End If
                    Else
                        If session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).Writable Then
                            session.Attributes.Item(session.Attributes.IndexOf("AcquisitionFrameRate")).SetValue(value)
                        End If
                    End If
                Case Else

            End Select

        End Set
    End Property


    Public ReadOnly Property VendorName As String

        Get
            Select Case CameraType
                ' Type.Auto is included here, unlike in the other device-info properties. Unlisted
                ' types report "NONE" instead of a cached value.
                Case Type.Basler, Type.Hikvision, Type.CSRAY, Type.Daheng_Imavision, Type.MindVision, Type.Auto
                    If IsNothing(session) Then
                        Return VendorName_Temp
                    Else

                        Try
                            VendorName_Temp = session.Attributes.Item(session.Attributes.IndexOf(ImaqdxStandardAttribute.VendorName)).GetValue
                            Return VendorName_Temp
                        Catch ex As Exception
                            Return VendorName_Temp
                        End Try
                    End If
                Case Else
                    Return "NONE"
            End Select
        End Get
    End Property

    Public ReadOnly Property ModelName As String

        Get
            Select Case CameraType
                ' Auto and other unlisted types return the cached ModelName_Temp. The FPS getter
                ' relies on this value for CSRAY and Daheng cameras.
                Case Type.Basler, Type.Hikvision, Type.CSRAY, Type.Daheng_Imavision, Type.MindVision
                    If IsNothing(session) Then
                        Return ModelName_Temp
                    Else
                        Try
                            ModelName_Temp = session.Attributes.Item(session.Attributes.IndexOf(ImaqdxStandardAttribute.ModelName)).GetValue
                            Return ModelName_Temp
                        Catch ex As Exception
                            Return ModelName_Temp
                        End Try
                    End If
                Case Else
                    Return ModelName_Temp
            End Select
        End Get

    End Property

    Public ReadOnly Property SerialNumber As String
        Get
            Dim U As BaseStructure.Bit64_Base
            Try
                Select Case CameraType
                    Case Type.Basler
                        If IsNothing(session) Then
                            Return SerialNumber_Temp
                        Else
                            ' Basler, CSRAY and Daheng use the DeviceID attribute directly as the
                            ' serial number.
                            SerialNumber_Temp = session.Attributes.Item(session.Attributes.IndexOf("DeviceID")).GetValue
                            Return SerialNumber_Temp
                        End If

                    Case Type.MindVision, Type.Hikvision
                        If IsNothing(session) Then
                            Return SerialNumber_Temp
                        Else
                            ' For MindVision and Hikvision, no serial attribute is read. Instead,
                            ' the current IP address and subnet mask are stored in U.D(0) and
                            ' U.D(1), and the identifier is built from U.ULng.
                            U.D(0) = session.Attributes.Item(session.Attributes.IndexOf("CurrentIPAddress")).GetValue
                            U.D(1) = session.Attributes.Item(session.Attributes.IndexOf("CurrentSubnetmask")).GetValue
                            ' Hex gives uppercase digits without leading zeros, and a literal "3"
                            ' is prepended.
                            SerialNumber_Temp = "3" & Hex(U.ULng)
                            Return SerialNumber_Temp
                        End If

                    Case Type.CSRAY, Type.Daheng_Imavision

                        If IsNothing(session) Then
                            Return SerialNumber_Temp
                        Else
                            SerialNumber_Temp = session.Attributes.Item(session.Attributes.IndexOf("DeviceID")).GetValue
                            Return SerialNumber_Temp
                        End If

                    Case Else
                        Return SerialNumber_Temp
                End Select
            Catch ex As Exception
                Return SerialNumber_Temp
            End Try


        End Get
    End Property


    Public ReadOnly Property BusType As String
        Get
            Select Case CameraType
                Case Type.Basler, Type.Hikvision, Type.CSRAY, Type.Daheng_Imavision, Type.MindVision
                    If IsNothing(session) Then
                        Return BusType_Temp
                    Else
                        Try
                            ' The bus type attribute yields an enumeration item, and only its Name
                            ' is kept. A failed lookup or cast is caught, and the cached name is
                            ' returned.
                            Dim Temp As ImaqdxEnumAttributeItem = session.Attributes.Item(session.Attributes.IndexOf(ImaqdxStandardAttribute.BusType)).GetValue
                            BusType_Temp = Temp.Name
                            Return BusType_Temp
                        Catch ex As Exception
                            Return BusType_Temp
                        End Try
                    End If

                Case Else
                    Return BusType_Temp
            End Select
        End Get
    End Property


    Public Property Busy As Boolean
        Get
            Dim gotLock As Boolean = False
            Try
                ' Same lock pattern as AngleErr, so Busy can be polled from another thread while
                ' acquisition code sets it.
                Busy_sl.Enter(gotLock)
                Return Busy_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Return Busy_Temp
            Finally
                If gotLock Then Busy_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim gotLock As Boolean = False
            Try
                Busy_sl.Enter(gotLock)
                Busy_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
            Finally
                If gotLock Then Busy_sl.Exit()
            End Try
        End Set
    End Property


    Public Property ERR As NICamera_ERR
        Get
            Dim gotLock As Boolean = False
            Try
                ' Same locked access as Busy and AngleErr, so error states written on one thread
                ' can be read on another.
                ERR_sl.Enter(gotLock)
                Return ERR_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Return ERR_Temp
            Finally
                If gotLock Then ERR_sl.Exit()
            End Try

        End Get
        Set(value As NICamera_ERR)
            Dim gotLock As Boolean = False
            Try
                ERR_sl.Enter(gotLock)
                ERR_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
            Finally
                If gotLock Then ERR_sl.Exit()
            End Try

        End Set
    End Property

    Public ReadOnly Property Runing As Boolean
        Get
            ' When DoWork is Nothing, the null-conditional yields Nothing, which is returned as
            ' False.
            Return DoWork?.IsAlive
        End Get
    End Property


    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' The parameterless constructor leaves ShowStr unset, unlike the numbered one.
        CameraNum = 0
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Width = 640
        ' These sizes only apply until the control is parented, because DockStyle.Fill then sizes
        ' it to its container.
        Me.Height = 480 + 12 + 160
        Anchor = AnchorStyles.None
        Me.TabStop = False
        Me.Dock = DockStyle.Fill
    End Sub
    Public Sub New(Num As UInt16)
        InitializeComponent()
        CameraNum = Num
        ' A camera numbered 2 gets the label "CCD2".
        ShowStr = "CCD" & CStr(CameraNum)
        Me.Width = 640
        Me.Height = 480 + 12 + 160
        Anchor = AnchorStyles.None
        Me.TabStop = False
        Me.Dock = DockStyle.Fill
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Public Sub Attach(ByRef Viewer As NationalInstruments.Vision.WindowsForms.ImageViewer)
        ' Lets another ImageViewer display this control's image object.
        Viewer.Attach(ImageViewer1.Image)
    End Sub

    Public Sub SetSplitterDistance(Height As Integer)
        ' The splitter is set only while the container is taller than 25 px, for example not while
        ' it is minimised, since a distance beyond its size may be rejected.
        If SplitContainer1.Height > 25 Then
            SplitContainer1.SplitterDistance = Height
        End If

    End Sub

    Public Sub SplitterDistanceFit()
        ' Sizes the image panel to the image's aspect ratio at the current control width, plus the
        ' button and 2 px. A 640 px-wide control showing a 1280×1024 image with a 23 px button
        ' gives 640 × 1024 / 1280 + 23 + 2 = 537.
        SetSplitterDistance(Me.Width * CCD_Height / CCD_Width + Button1.Height + 2)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Toggles the report panel and then sets the caption to match the new state, in English or
        ' Chinese according to Language.SysLanguage.
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文
                If SplitContainer1.Panel2Collapsed Then
                    Button1.Text = "Show Report"
                Else
                    Button1.Text = "Hide Report"
                End If

            Case Else
                If SplitContainer1.Panel2Collapsed Then
                    Button1.Text = "显示报表"
                Else
                    Button1.Text = "隐藏报表"
                End If
        End Select

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SplitterDistanceFit()
    End Sub
    Private Sub NiCamera_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Attached on Load, so the handlers run whenever Product1 finishes saving or loading.
        AddHandler PLC.Product1.SaveAsComplete, AddressOf SaveAsComplete
        AddHandler PLC.Product1.LoadComplete, AddressOf LoadComplete




        ' The list starts in Details view with no columns, so it shows nothing until columns are
        ' added.
        ListView1.View = View.Details
        ListView1.GridLines = False
        ' 清空 ListView 的列
        ListView1.Columns.Clear()
        ListView1.Refresh()

    End Sub
    Public Sub Colse()

        Try
            If Not IsNothing(session) Then
                ' Acquisition is stopped before it is unconfigured, and only then is the session
                ' closed and disposed. Setting it to Nothing makes the device-info properties
                ' return their cached values. If any step throws, the remaining steps, including
                ' closing myShareData, are skipped.
                session.Acquisition.Stop()
                session.Acquisition.Unconfigure()
                session.Close()
                session.Dispose()
                session = Nothing

            End If
            If Not IsNothing(myShareData) Then
                myShareData.Close()
            End If
        Catch ex As Exception
            ' Messages containing a specific encoded substring are reported with ErrEn True, which
            ' makes DisplayError also discard the session. Other messages are only recorded.
            If ex.Message.Contains(VariableReposition.Decode("^0^QZsZZH")) Then
                DisplayError(ex.Message, True)
            Else
                DisplayError(ex.Message)
            End If
        End Try
    End Sub

    Private Sub DisplayError(errorMessage As String, Optional ErrEn As Boolean = False)

        ' Prefixes the message with a decoded label and sets CameraERR to ErrEn, so a False call
        ' also clears an earlier error flag.
        ErrMsg = VariableReposition.Decode("S`ecfacezc") & errorMessage
        CameraERR = ErrEn
        ' The session is torn down only for flagged errors. It is set to Nothing even when Close
        ' or Dispose throws, so later calls never reuse a half-closed session.
        If Not IsNothing(session) And ErrEn Then
            Try
                session.Close()
                session.Dispose()
                session = Nothing
            Catch ex As Exception
                session = Nothing
            End Try
        End If
    End Sub
End Class
