' Lets callers read and change camera settings through an NI-IMAQdx session, and mirrors tuning
' values into this control's own input widgets. A gain write goes to the device attribute first,
' then to a per-model INI file, then to the cached InteriorValue, and last to the Gain__ input.
' Each of these steps happens only when the device value differs and the attribute is writable.
' The trigger mode and trigger source setters hold the ImageSL lock while they switch attributes
' and start or stop acquisition, and ExternalImage takes the same lock to copy a frame into
' ImageBuffer, so these three never run at the same time. The Set... helpers pass control updates
' to the form's UI thread through Invoke when they are called from another thread.
Imports System.Threading
Imports NationalInstruments.Vision.Acquisition.Imaqdx

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

#Region "关于相机属性"


    ''' <summary>
    ''' Reading returns the cached InteriorValue.Gain and never queries the camera, so it reflects
    ''' the last value stored in that cache.
    ''' </summary>
    Public Property Gain As Integer
        Get
            Return InteriorValue.Gain
        End Get
        Set(value As Integer) 'RGain
            ' Only the brands listed here get past this point. Inside, only MindVision, Hikvision,
            ' Daheng, Basler and CSRAY reach a write. HK_VM and Auto stop after the session check
            ' without changing anything.
            Select Case CameraType
                Case Type.HK_VM, Type.CSRAY, Type.MindVision, Type.Hikvision, Type.Auto, Type.Basler, Type.Daheng_Imavision
                    If IsNothing(session) Then Return
                    Select Case CameraType
                        ' These types expose gain as an attribute named Gain. The steps run in a
                        ' fixed order. An equal value returns early, so no INI write or UI refresh
                        ' happens. A read-only attribute returns silently. Only after SetValue
                        ' succeeds are the INI file, the cache and Gain__ updated. Example: value
                        ' 12 is saved as "=12=" under key Gain in section .\Config of
                        ' AppDataPath\模板配置\ModelName\CameraName.ini.
                        Case Type.MindVision, Type.Hikvision, Type.Daheng_Imavision
                            ''获取指定属性的 ImaqdxAttribute 
                            If session.Attributes(session.Attributes.IndexOf("Gain")).GetValue = value Then Return '或者其他数据类型的相应属性
                            If Not session.Attributes(session.Attributes.IndexOf("Gain")).Writable Then Return
                            session.Attributes(session.Attributes.IndexOf("Gain")).SetValue(value)
                            SetINI(".\Config", "Gain", "=" & value & "=", AppDataPath & "\模板配置\" & ModelName & "\" & CameraName & ".ini")
                            InteriorValue.Gain = value
                            ' Gain__ may only be touched on its own thread, so a call from a
                            ' worker thread sends the refresh through the hosting form's Invoke.
                            ' If the control has no form, the ?. skips the refresh, even though
                            ' the device and the INI file are already updated.
                            If Gain__.InvokeRequired Then
                                Dim w As New Work(AddressOf GainDelegate)
                                Me.FindForm?.Invoke(w)
                            Else
                                GainDelegate()
                            End If
                        ' Same sequence as above, but this type exposes gain through the GainRaw
                        ' attribute; the INI key stays Gain.
                        Case Type.Basler
                            If session.Attributes(session.Attributes.IndexOf("GainRaw")).GetValue = value Then Return '或者其他数据类型的相应属性
                            If Not session.Attributes(session.Attributes.IndexOf("GainRaw")).Writable Then Return
                            session.Attributes(session.Attributes.IndexOf("GainRaw")).SetValue(value)
                            SetINI(".\Config", "Gain", "=" & value & "=", AppDataPath & "\模板配置\" & ModelName & "\" & CameraName & ".ini")
                            InteriorValue.Gain = value
                            If Gain__.InvokeRequired Then
                                Dim w As New Work(AddressOf GainDelegate)
                                Me.FindForm?.Invoke(w)
                            Else
                                GainDelegate()
                            End If
                        ' For this type the attribute name depends on the VendorName reported for
                        ' the device; a vendor string that matches neither case writes nothing at
                        ' all.
                        Case Type.CSRAY
                            Select Case VendorName
                                Case "Basler"
                                    If session.Attributes(session.Attributes.IndexOf("Gain")).GetValue = value Then Return '或者其他数据类型的相应属性
                                    If Not session.Attributes(session.Attributes.IndexOf("Gain")).Writable Then Return
                                    session.Attributes(session.Attributes.IndexOf("Gain")).SetValue(value)
                                    SetINI(".\Config", "Gain", "=" & value & "=", AppDataPath & "\模板配置\" & ModelName & "\" & CameraName & ".ini")
                                    InteriorValue.Gain = value
                                    If Gain__.InvokeRequired Then
                                        Dim w As New Work(AddressOf GainDelegate)
                                        Me.FindForm?.Invoke(w)
                                    Else
                                        GainDelegate()
                                    End If
                                ' This vendor branch writes GainRaw on the device but saves the
                                ' value under the INI key GainAbs instead of Gain, so the saved
                                ' value is found under that key.
                                Case "Imaging Development Systems GmbH"
                                    If session.Attributes(session.Attributes.IndexOf("GainRaw")).GetValue = value Then Return '或者其他数据类型的相应属性
                                    If Not session.Attributes(session.Attributes.IndexOf("GainRaw")).Writable Then Return
                                    session.Attributes(session.Attributes.IndexOf("GainRaw")).SetValue(value)
                                    SetINI(".\Config", "GainAbs", "=" & value & "=", AppDataPath & "\模板配置\" & ModelName & "\" & CameraName & ".ini")
                                    InteriorValue.Gain = value
                                    If Gain__.InvokeRequired Then
                                        Dim w As New Work(AddressOf GainDelegate)
                                        Me.FindForm?.Invoke(w)
                                    Else
                                        GainDelegate()
                                    End If
                            End Select
                    End Select
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Copies the cached gain into the Gain__ input. It has to run on the UI thread, which is why
    ''' the Gain setter routes it through Invoke when needed.
    ''' </summary>
    Private Sub GainDelegate()
        Gain__.Value = InteriorValue.Gain
    End Sub
    ''' <summary>
    ''' 模板X
    ''' </summary>
    Sub SetOrgX(value As Integer)
        ' All the Set... helpers below follow this pattern. Invoke blocks until the UI thread has
        ' applied the value, and when there is no parent form the update is dropped.
        If org_x.InvokeRequired Then
            Dim w As New Work(Sub()
                                  org_x.Value = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            org_x.Value = value
        End If
    End Sub
    ''' <summary>
    ''' 模板y
    ''' </summary>
    Sub SetOrgY(value As Integer)
        If org_y.InvokeRequired Then
            Dim w As New Work(Sub()
                                  org_y.Value = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            org_y.Value = value
        End If
    End Sub

    Sub SetRatio(value As Double)
        If Ratio.InvokeRequired Then
            Dim w As New Work(Sub()
                                  Ratio.Value = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            Ratio.Value = value
        End If
    End Sub
    ''' <summary>
    ''' 腐蚀大小
    ''' </summary>
    Sub SetER(value As Integer)
        If Er.InvokeRequired Then
            Dim w As New Work(Sub()
                                  Er.Value = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            Er.Value = value
        End If
    End Sub
    ''' <summary>
    ''' 增强倍数
    ''' </summary>
    Sub SetIntensify(value As Double)
        If Intensify.InvokeRequired Then
            Dim w As New Work(Sub()
                                  Intensify.Value = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            Intensify.Value = value
        End If
    End Sub

    Sub SetMorphologySize(value As Integer)
        If MorphologySize.InvokeRequired Then
            Dim w As New Work(Sub()
                                  MorphologySize.Value = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            MorphologySize.Value = value
        End If
    End Sub

    ''' <summary>
    ''' Sets the selected index rather than a value, so value is a zero-based position in
    ''' MorphologyMode's item list.
    ''' </summary>
    Sub SetMorphologyMode(value As Integer)
        If MorphologyMode.InvokeRequired Then
            Dim w As New Work(Sub()
                                  MorphologyMode.SelectedIndex = value
                              End Sub)
            Me.FindForm?.Invoke(w)
        Else
            MorphologyMode.SelectedIndex = value
        End If
    End Sub
#End Region
    ''' <param name="Num">第几个模板</param>
    Public Function GetTemplateInfo(Num As Integer)
        ' Looks up key Num in section camera & CameraNum of an NI.ini file. The file's folder
        ' comes from PLC.DT(PLC.Product1.Addr).S, and the default is empty when the key is
        ' missing. The result is whatever NI_SetStr makes of that text. With no As clause, callers
        ' receive Object. Example: CameraNum 1 and Num 3 read key 3 from the section named camera
        ' followed by 1.
        Return NI_SetStr(GetINI(camera & CameraNum, Num, "", AppDataPath & "\" & PLC.DT(PLC.Product1.Addr).S & "\NI.ini"))
    End Function

    Public Property TriggerMode As Boolean
        Get
            ' Only an enum entry named exactly On gives True. Trigger mode Off, an unreadable
            ' attribute, no session, an unsupported camera type and any exception while reading
            ' all give False.
            Try
                Select Case CameraType
                    Case Type.HK_VM, Type.CSRAY, Type.MindVision, Type.Daheng_Imavision, Type.Basler
                        If IsNothing(session) Then Return False
                        If session.Attributes(session.Attributes.IndexOf("triggerMode")).Readable Then
                            If DirectCast(session.Attributes(session.Attributes.IndexOf("triggerMode")), ImaqdxEnumAttribute).Value.Name = "On" Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Case Else
                        Return False
                End Select
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            ' sl records whether ImageSL was actually taken, so the Finally block releases it only
            ' in that case. The lock keeps this switch from overlapping the trigger source setter
            ' and ExternalImage.
            Dim sl As Boolean = False
            Try
                ImageSL.Enter(sl)
                Select Case CameraType
                    Case Type.HK_VM, Type.CSRAY, Type.MindVision, Type.Daheng_Imavision, Type.Basler
                        If IsNothing(session) Then Return
                        ' BufferCount is cleared before the comparison, so even a call that leaves
                        ' the mode unchanged resets it.
                        BufferCount = 0
                        ' Compares against the device's current state through the getter. Because
                        ' the getter returns False on any read failure, asking for False in that
                        ' situation returns here without writing.
                        If value = TriggerMode Then Return
                        ' Turning trigger mode on first stops a running acquisition. It then
                        ' switches the attribute while the camera is idle and restarts acquisition
                        ' afterwards.
                        If value Then
                            If session.Attributes(session.Attributes.IndexOf("triggerMode")).Writable Then
                                If session.Attributes(session.Attributes.IndexOf("acquisitionInProgress")).GetValue Then StopAcquisition()
                                session.Attributes(session.Attributes.IndexOf("triggerMode")).SetValue("On")
                                DrawRedStr(ImageViewer1.Image)
                                If Not session.Attributes(session.Attributes.IndexOf("acquisitionInProgress")).GetValue Then StartAcquisition()
                            End If
                        Else
                            If session.Attributes(session.Attributes.IndexOf("triggerMode")).Writable Then
                                session.Attributes(session.Attributes.IndexOf("triggerMode")).SetValue("Off")
                                DrawRedStr(ImageViewer1.Image)
                                If session.Attributes(session.Attributes.IndexOf("acquisitionInProgress")).GetValue Then StopAcquisition()
                            End If
                        End If
                End Select
            Catch ex As Exception
                ' Failures reach the caller unchanged, and the Finally block still releases the
                ' lock.
                Throw
            Finally
                If sl Then
                    ImageSL.Exit()
                End If
            End Try
        End Set
    End Property

    Public Property TriggerSource As TriggerSourceType
        Get
            ' With no session the getter reports Software. An unreadable attribute, an unsupported
            ' type or any exception reports Null.
            Try
                Select Case CameraType
                    Case Type.HK_VM, Type.CSRAY, Type.MindVision
                        If IsNothing(session) Then Return TriggerSourceType.Software
                        If session.Attributes(session.Attributes.IndexOf("TriggerSource")).Readable Then
                            ' Only the enum entry's numeric value is checked: 0 maps to Software
                            ' and every other value maps to Line, so for example 2 gives Line.
                            Select Case DirectCast(session.Attributes(session.Attributes.IndexOf("TriggerSource")), ImaqdxEnumAttribute).Value.Value
                                Case 0
                                    Return TriggerSourceType.Software
                                Case Else
                                    Return TriggerSourceType.Line
                            End Select
                        Else
                            Return TriggerSourceType.Null
                        End If
                    Case Type.Daheng_Imavision, Type.Basler
                        If IsNothing(session) Then Return TriggerSourceType.Software
                        If session.Attributes(session.Attributes.IndexOf("TriggerSource")).Readable Then
                            ' For these types the value read as Software is 7 instead of 0. Any
                            ' other value, including 0, is reported as Line.
                            Select Case DirectCast(session.Attributes(session.Attributes.IndexOf("TriggerSource")), ImaqdxEnumAttribute).Value.Value
                                Case 7
                                    Return TriggerSourceType.Software
                                Case Else
                                    Return TriggerSourceType.Line
                            End Select
                        Else
                            Return TriggerSourceType.Null
                        End If
                    Case Else
                        Return TriggerSourceType.Null
                End Select
            Catch ex As Exception
                Return TriggerSourceType.Null
            End Try
        End Get
        Set(value As TriggerSourceType)
            ' Holds the same ImageSL lock as the TriggerMode setter. Unlike that setter, this one
            ' discards every exception, so a failed switch returns normally. The caller can only
            ' detect the failure by reading TriggerSource again.
            Dim sl As Boolean = False
            Try
                ImageSL.Enter(sl)
                Select Case CameraType
                    Case Type.HK_VM
                        If IsNothing(session) Then Return
                        ' The current source is read back first, so requesting the source already
                        ' in use does nothing. Passing Null matches neither inner case and changes
                        ' nothing.
                        If value <> TriggerSource Then
                            Select Case value
                                Case TriggerSourceType.Software
                                    If session.Attributes(session.Attributes.IndexOf("TriggerSource")).Writable Then
                                        session.Attributes(session.Attributes.IndexOf("TriggerSource")).SetValue("Software")
                                        DrawRedStr(ImageViewer1.Image)
                                        BufferCount = 0
                                    End If
                                Case TriggerSourceType.Line
                                    ' For an external line, acquisition is started before the
                                    ' source is switched. It stays started even when the attribute
                                    ' turns out not to be writable.
                                    If Not session.Attributes(session.Attributes.IndexOf("acquisitionInProgress")).GetValue Then StartAcquisition()
                                    If session.Attributes(session.Attributes.IndexOf("TriggerSource")).Writable Then
                                        ' HK_VM takes the entry name ExtIn0 for its line input,
                                        ' while the types in the next branch use Line1.
                                        session.Attributes(session.Attributes.IndexOf("TriggerSource")).SetValue("ExtIn0")
                                        DrawRedStr(ImageViewer1.Image)
                                        BufferCount = 0
                                    End If
                            End Select
                        End If
                    Case Type.CSRAY, Type.MindVision, Type.Daheng_Imavision, Type.Basler
                        If IsNothing(session) Then Return
                        If value <> TriggerSource Then
                            Select Case value
                                Case TriggerSourceType.Software
                                    If session.Attributes(session.Attributes.IndexOf("TriggerSource")).Writable Then
                                        session.Attributes(session.Attributes.IndexOf("TriggerSource")).SetValue("Software")
                                        DrawRedStr(ImageViewer1.Image)
                                        BufferCount = 0
                                    End If
                                Case TriggerSourceType.Line
                                    If Not session.Attributes(session.Attributes.IndexOf("acquisitionInProgress")).GetValue Then StartAcquisition()
                                    If session.Attributes(session.Attributes.IndexOf("TriggerSource")).Writable Then
                                        session.Attributes(session.Attributes.IndexOf("TriggerSource")).SetValue("Line1")
                                        DrawRedStr(ImageViewer1.Image)
                                        BufferCount = 0
                                    End If
                            End Select
                        End If
                End Select
            Catch ex As Exception
            Finally
                If sl Then
                    ImageSL.Exit()
                End If
            End Try
        End Set
    End Property

    Public Function ExternalImage(ImageBuffer As NationalInstruments.Vision.VisionImage) As Boolean
        Dim sl As Boolean = False
        Try
            ImageSL.Enter(sl)
            ' Copies the caller's image into this control's ImageBuffer while holding ImageSL, so
            ' the copy cannot interleave with the trigger setters. True means the copy completed,
            ' and any exception, including one from taking the lock, returns False.
            NationalInstruments.Vision.Analysis.Algorithms.Copy(ImageBuffer, Me.ImageBuffer)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If sl Then
                ImageSL.Exit()
            End If
        End Try
    End Function
End Class
