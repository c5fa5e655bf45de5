' Stand-in for National Instruments Vision Acquisition (NationalInstruments.Vision.Acquisition.Imaqdx): camera
' sessions without cameras. A camera is whatever ImaqdxSystem.AddCamera registers; its frames come from the image
' files given there, or from the image a caller puts in ImaqdxSession.Frame. Attributes live in the session, so
' a value set reads back. Names are matched without regard to case.
Imports System.Globalization
Imports System.IO

Namespace NationalInstruments.Vision.Acquisition.Imaqdx

    Public Class ImaqdxException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ImaqdxAttribute
        Private _value As Object
        Public ReadOnly Property Name As String
        Public Property Readable As Boolean = True
        Public Property Writable As Boolean = True

        Public Sub New(name As String, value As Object, Optional writable As Boolean = True)
            Me.Name = name
            _value = value
            Me.Writable = writable
        End Sub

        Public Overridable Function GetValue() As Object
            If Not Readable Then Throw New ImaqdxException("Attribute " & Name & " is not readable.")
            Return _value
        End Function

        ''' <summary>Stores the value, converted to the type the attribute already holds.</summary>
        Public Overridable Sub SetValue(value As Object)
            If Not Writable Then Throw New ImaqdxException("Attribute " & Name & " is not writable.")
            Store(value)
        End Sub

        Friend Sub Store(value As Object)
            If _value IsNot Nothing AndAlso value IsNot Nothing AndAlso TypeOf value Is IConvertible Then
                _value = Convert.ChangeType(value, _value.GetType(), CultureInfo.InvariantCulture)
            Else
                _value = value
            End If
        End Sub

        Friend Overridable Function Text() As String
            Return Convert.ToString(_value, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class ImaqdxEnumAttributeItem
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Integer
        Public Sub New(name As String, value As Integer)
            Me.Name = name
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class ImaqdxEnumAttribute
        Inherits ImaqdxAttribute
        Private ReadOnly _items As ImaqdxEnumAttributeItem()
        Private _current As ImaqdxEnumAttributeItem

        ''' <summary>Items are named in order with values 0, 1, 2 …; the first is current.</summary>
        Public Sub New(name As String, ParamArray itemNames As String())
            MyBase.New(name, Nothing)
            _items = itemNames.Select(Function(n, i) New ImaqdxEnumAttributeItem(n, i)).ToArray()
            _current = _items(0)
        End Sub

        Public ReadOnly Property Value As ImaqdxEnumAttributeItem
            Get
                Return _current
            End Get
        End Property

        Public Function GetSupportedValues() As ImaqdxEnumAttributeItem()
            Return DirectCast(_items.Clone(), ImaqdxEnumAttributeItem())
        End Function

        Public Overrides Function GetValue() As Object
            If Not Readable Then Throw New ImaqdxException("Attribute " & Name & " is not readable.")
            Return _current
        End Function

        ''' <summary>Takes an item, an item name or an item value.</summary>
        Public Overrides Sub SetValue(value As Object)
            If Not Writable Then Throw New ImaqdxException("Attribute " & Name & " is not writable.")
            Dim item As ImaqdxEnumAttributeItem
            If TypeOf value Is ImaqdxEnumAttributeItem Then
                item = _items.FirstOrDefault(Function(i) i.Value = DirectCast(value, ImaqdxEnumAttributeItem).Value)
            ElseIf TypeOf value Is String Then
                item = _items.FirstOrDefault(Function(i) String.Equals(i.Name, CStr(value), StringComparison.OrdinalIgnoreCase))
            Else
                item = _items.FirstOrDefault(Function(i) i.Value = Convert.ToInt32(value, CultureInfo.InvariantCulture))
            End If
            If item Is Nothing Then Throw New ImaqdxException("Value " & CStr(value) & " is not supported by " & Name & ".")
            _current = item
        End Sub

        Friend Overrides Function Text() As String
            Return _current.Name
        End Function
    End Class

    Public Class ImaqdxCommandAttribute
        Inherits ImaqdxAttribute
        Friend Event Executed As EventHandler
        Public Sub New(name As String)
            MyBase.New(name, Nothing)
        End Sub
        Public Sub Execute()
            If Not Writable Then Throw New ImaqdxException("Command " & Name & " is not writable.")
            RaiseEvent Executed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Names of the standard attributes.</summary>
    Public NotInheritable Class ImaqdxStandardAttribute
        Public Const VendorName As String = "DeviceVendorName"
        Public Const ModelName As String = "DeviceModelName"
        Public Const BusType As String = "BusType"
        Private Sub New()
        End Sub
    End Class

    Public Class ImaqdxAttributeCollection
        Private ReadOnly _list As New List(Of ImaqdxAttribute)

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ImaqdxAttribute
            Get
                If index < 0 OrElse index >= _list.Count Then Throw New ImaqdxException("Attribute not found.")
                Return _list(index)
            End Get
        End Property

        ''' <summary>The position of the attribute with this name (or last "::" part of it), -1 if none.</summary>
        Public Function IndexOf(name As String) As Integer
            Dim n = If(name, "")
            If n.Contains("::") Then n = n.Substring(n.LastIndexOf("::", StringComparison.Ordinal) + 2)
            Return _list.FindIndex(Function(a) String.Equals(a.Name, n, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds an attribute, replacing one of the same name.</summary>
        Public Sub Add(attribute As ImaqdxAttribute)
            Dim i = IndexOf(attribute.Name)
            If i >= 0 Then _list(i) = attribute Else _list.Add(attribute)
        End Sub

        Public Sub WriteAttributesToFile(fileName As String)
            File.WriteAllLines(fileName, _list.Where(Function(a) Not TypeOf a Is ImaqdxCommandAttribute).Select(Function(a) a.Name & " = " & a.Text()))
        End Sub
    End Class

    Public Class ImaqdxGrabEventArgs
        Inherits EventArgs
        Public ReadOnly Property BufferNumber As UInteger
        Public Sub New(bufferNumber As UInteger)
            Me.BufferNumber = bufferNumber
        End Sub
    End Class

    Public Enum ImaqdxAcquisitionType
        SingleShot = 0
        Continuous = 1
    End Enum

    Public Class ImaqdxAcquisition
        Private ReadOnly _session As ImaqdxSession
        Friend Sub New(session As ImaqdxSession)
            _session = session
        End Sub
        Public Sub Configure(acquisitionType As ImaqdxAcquisitionType, bufferCount As Integer)
            ' Both arguments are ignored in this stub: no buffers are allocated, and SingleShot
            ' acquires the same way as Continuous. The NI class sets up an acquisition of that
            ' type with that many buffers.
            _session.Configured = True
        End Sub
        Public Sub Start()
            If Not _session.Configured Then Throw New ImaqdxException("Acquisition is not configured.")
            _session.Running = True
        End Sub
        Public Sub [Stop]()
            _session.Running = False
        End Sub
        Public Sub Unconfigure()
            _session.Running = False
            _session.Configured = False
        End Sub
        Public Sub GetNextImage(image As VisionImage, ByRef bufferNumber As UInteger)
            _session.CheckRunning()
            bufferNumber = _session.NextFrame(image)
        End Sub
        ''' <summary>Frame number <paramref name="index"/> of the source.</summary>
        Public Sub GetImageAt(image As VisionImage, index As Integer, ByRef actualBufferNumber As UInteger)
            _session.CheckRunning()
            _session.FrameAt(image, index)
            actualBufferNumber = CUInt(Math.Max(0, index))
        End Sub
        Public Sub GetLastImage(image As VisionImage, ByRef bufferNumber As UInteger)
            _session.CheckRunning()
            bufferNumber = _session.LastFrame(image)
        End Sub
    End Class

    Public Class ImaqdxCameraInformation
        Public ReadOnly Property Name As String
        Public ReadOnly Property Vendor As String
        Public ReadOnly Property Model As String
        Public ReadOnly Property SerialNumber As String
        Friend ReadOnly Files As New List(Of String)
        Friend Sub New(name As String)
            ' Vendor is fixed text, and model and serial number both repeat the camera name,
            ' whereas the NI class reports what the device itself gives.
            Me.Name = name : Vendor = "Stand-in" : Model = name : SerialNumber = name
        End Sub
    End Class

    ''' <summary>The cameras there are: those registered with AddCamera.</summary>
    Public NotInheritable Class ImaqdxSystem
        Private Shared ReadOnly _cameras As New List(Of ImaqdxCameraInformation)
        Private Sub New()
        End Sub

        ''' <summary>Registers (or re-registers) a camera whose frames are read from these image files in turn.</summary>
        Public Shared Sub AddCamera(name As String, ParamArray imageFiles As String())
            SyncLock _cameras
                _cameras.RemoveAll(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                Dim c As New ImaqdxCameraInformation(name)
                c.Files.AddRange(imageFiles)
                _cameras.Add(c)
            End SyncLock
        End Sub

        ''' <summary>
        ''' connectedOnly is ignored, so every registered camera is returned; IMAQdx lists only
        ''' connected cameras when it is true.
        ''' </summary>
        Public Shared Function GetCameraInformation(connectedOnly As Boolean) As ImaqdxCameraInformation()
            SyncLock _cameras
                Return _cameras.ToArray()
            End SyncLock
        End Function

        Friend Shared Function Find(name As String) As ImaqdxCameraInformation
            SyncLock _cameras
                Return _cameras.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
            End SyncLock
        End Function
    End Class

    Public Class ImaqdxSession
        Implements IDisposable

        Private ReadOnly _camera As ImaqdxCameraInformation
        Private _frameIndex As Integer = -1
        Private _buffer As UInteger
        Private ReadOnly _last As New VisionImage
        Private _hasLast As Boolean
        Private _configured As Boolean
        Private _closed As Boolean

        Public ReadOnly Property Name As String
        Public ReadOnly Property Attributes As New ImaqdxAttributeCollection
        Public ReadOnly Property Acquisition As ImaqdxAcquisition
        ''' <summary>When set, every frame is a copy of this image instead of the camera's files.</summary>
        Public Property Frame As VisionImage

        Public Sub New(cameraName As String)
            _camera = ImaqdxSystem.Find(cameraName)
            If _camera Is Nothing Then Throw New ImaqdxException("Camera " & cameraName & " not found.")
            Name = _camera.Name
            Acquisition = New ImaqdxAcquisition(Me)
            ' Every session gets this same fixed attribute set whatever the camera, whereas an NI
            ' session lists the attributes the device itself exposes.
            Dim a = Attributes
            a.Add(New ImaqdxAttribute(ImaqdxStandardAttribute.VendorName, _camera.Vendor, False))
            a.Add(New ImaqdxAttribute(ImaqdxStandardAttribute.ModelName, _camera.Model, False))
            a.Add(New ImaqdxAttribute("DeviceID", _camera.SerialNumber, False))
            a.Add(New ImaqdxEnumAttribute(ImaqdxStandardAttribute.BusType, "Ethernet", "USB3Vision") With {.Writable = False})
            a.Add(New ImaqdxAttribute("AcquisitionInProgress", False, False))
            a.Add(New ImaqdxEnumAttribute("TriggerMode", "Off", "On"))
            a.Add(New ImaqdxEnumAttribute("TriggerSource", "Software", "Line1", "ExtIn0"))
            a.Add(New ImaqdxCommandAttribute("TriggerSoftware"))
            a.Add(New ImaqdxEnumAttribute("ExposureAuto", "Off", "Once", "Continuous"))
            a.Add(New ImaqdxAttribute("ExposureTime", 10000.0))
            a.Add(New ImaqdxAttribute("ExposureTimeAbs", 10000.0))
            a.Add(New ImaqdxAttribute("Gain", 0.0))
            a.Add(New ImaqdxAttribute("GainRaw", 0))
            a.Add(New ImaqdxAttribute("Gamma", 1.0))
            a.Add(New ImaqdxAttribute("AcquisitionFrameRate", 30.0))
            a.Add(New ImaqdxAttribute("AcquisitionFrameRateAbs", 30.0))
            a.Add(New ImaqdxAttribute("CurrentIPAddress", 0L, False))
            a.Add(New ImaqdxAttribute("CurrentSubnetmask", 0L, False))
            a.Add(New ImaqdxAttribute("Width", 640))
            a.Add(New ImaqdxAttribute("Height", 480))
        End Sub

        Friend Property Configured As Boolean
            Get
                Return _configured
            End Get
            Set(value As Boolean)
                _configured = value
            End Set
        End Property

        Friend Property Running As Boolean
            Get
                Return CBool(Attributes(Attributes.IndexOf("AcquisitionInProgress")).GetValue())
            End Get
            Set(value As Boolean)
                Attributes(Attributes.IndexOf("AcquisitionInProgress")).Store(value)
            End Set
        End Property

        Friend Sub CheckRunning()
            If _closed Then Throw New ImaqdxException("Session is closed.")
            If Not Running Then Throw New ImaqdxException("Acquisition is not in progress.")
        End Sub

        ''' <summary>Configures and starts a continuous acquisition.</summary>
        Public Sub ConfigureGrab()
            Acquisition.Configure(ImaqdxAcquisitionType.Continuous, 5)
            Acquisition.Start()
        End Sub

        Public Sub Grab(image As VisionImage, waitForNextBuffer As Boolean, ByRef bufferNumber As UInteger)
            CheckRunning()
            bufferNumber = If(waitForNextBuffer OrElse Not _hasLast, NextFrame(image), LastFrame(image))
        End Sub

        ''' <summary>Acquires one frame without a running acquisition.</summary>
        Public Sub Snap(image As VisionImage)
            If _closed Then Throw New ImaqdxException("Session is closed.")
            NextFrame(image)
        End Sub

        Friend Function NextFrame(image As VisionImage) As UInteger
            _frameIndex += 1
            FrameAt(image, _frameIndex)
            _last.CopyFrom(image)
            _hasLast = True
            _buffer += 1UI
            Return _buffer
        End Function

        Friend Function LastFrame(image As VisionImage) As UInteger
            If Not _hasLast Then Return NextFrame(image)
            image.CopyFrom(_last)
            Return _buffer
        End Function

        ''' <summary>The set Frame, else file number index (in turn), else a black image of Width x Height.</summary>
        Friend Sub FrameAt(image As VisionImage, index As Integer)
            If Frame IsNot Nothing Then
                image.CopyFrom(Frame)
            ElseIf _camera.Files.Count > 0 Then
                image.ReadFile(_camera.Files(Math.Abs(index) Mod _camera.Files.Count))
            Else
                image.SetSize(CInt(Attributes(Attributes.IndexOf("Width")).GetValue()), CInt(Attributes(Attributes.IndexOf("Height")).GetValue()))
            End If
        End Sub

        Public Sub Close()
            Running = False
            _configured = False
            _closed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
