' Designer half of a Windows Forms user control that holds a National Instruments IMAQdx
' acquisition session and the state for vision processing of its images. Dispose releases the
' designer components, the session and the search frame, then the base control. The many private
' fields come in pairs, a "_Temp" value beside an "_sl" SpinLock, and the public fields carry
' camera identity, image orientation flags and result limits.
Imports System.Threading
Imports NationalInstruments
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports PLC
Imports System.Drawing.Imaging
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.Pattern.Learning

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base control's Dispose run even if releasing the designer
        ' container, session or search frame throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' The session and search frame are released whenever they exist, whether Dispose was
            ' called explicitly or from finalization.
            If session IsNot Nothing Then
                session.Dispose()
            End If
            If SearchFrame IsNot Nothing Then
                SearchFrame.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Shared, so one SpinLock value is common to every NiCamera instance rather than one per
    ''' control.
    ''' </summary>
    Private Shared ImageSL As Threading.SpinLock
    Private Lock As Threading.Mutex
    Public Event ImageAcquired As ImageAcquiredEventHandler

    Public ProgramNum As Integer
    Private actualBufferNumber_sl As SpinLock
    Private BufferCount_Temp As Int32
    ''' <summary>
    ''' WithEvents lets methods in this class handle the session's events with Handles clauses.
    ''' </summary>
    Public WithEvents session As ImaqdxSession
    ''' <summary>
    ''' Shared across all instances and starts at 1 before any control changes it.
    ''' </summary>
    Public Shared CameraCount As UShort = 1

    Public CameraType As Type
    Public CameraName As String
    Public ShowStr As String
    Public Event ExecuteComplete As ExecuteCompleteEventHandler
    Private ImageUpdate_sl As SpinLock
    Public TempleteRotated As Boolean
    Public BCG As BCG_Type
    Private ErEN_Temp As Boolean
    Private ErEN_sl As SpinLock

    Private MorphologyEN_Temp As Boolean
    Private MorphologyEN_sl As SpinLock


    Private Iterance_Temp As UShort
    Private Iterance_sl As SpinLock

    Private NeedleSize_sl As SpinLock
    Private NeedleShow_Temp As Boolean
    Private NeedleShow_sl As SpinLock

    Private MaxDeviation_sl As SpinLock


    Private GrayValue_Temp As Single
    Private GrayValue_sl As SpinLock

    Friend NI_Template As Object

    Private ImageComplete_Temp As Boolean
    Private ImageComplete_sl As SpinLock
    Public SplicerArea As RectangleContour
    Public SplicerMode As MultiCameraType
    Private CameraERR_Temp As Boolean
    Private CameraERR_sl As SpinLock

    Private ErrMsg_sl As SpinLock

    Private T_Num As Int32
    ''' <summary>
    ''' ReadOnly, so it can only be set by an initializer or a constructor of this class.
    ''' </summary>
    Public ReadOnly CameraNum As Integer


    Private NIRunTime As Integer

    Private Results_Temp As Object
    Private Results_sl As SpinLock

    Public MaxLine As Double
    Public MinLine As Double


    Private CCD_Busy_Temp As Boolean
    Private CCD_Busy_sl As SpinLock
    Private One_Frame_Temp As Boolean
    Private One_Frame_sl As SpinLock
    Private Man_Str As String
    Private Man_GetImage As Boolean
    Private Man_Temp As Boolean

    ''' <summary>
    ''' Orientation flags for image coordinates, kept as independent booleans so swapping X and Y
    ''' can combine with reversing either axis.
    ''' </summary>
    Public InterchangeXY As Boolean
    Public ReverseX As Boolean
    Public ReverseY As Boolean

    Private DistanceErr_sl As SpinLock

    Private AngleErr_sl As SpinLock

    Private SaveEN As Boolean


    Friend InteriorValue As InteriorType
    Private RotateValue As Double

    Friend myShareData As SharedMemory

    '------属性相关-----


    Private Busy_Temp As Boolean
    Private Busy_sl As SpinLock


    Private ReverseMode As Int32


    Public vaEdgeReport As EdgeReport

    Protected Friend TestImageID As UInteger
    Protected Friend ImageTemplate() As VisionImage
    Protected Friend FillImageTemplate() As Boolean
    Private ERR_sl As SpinLock

    Private Lod As Boolean
    Private ClrEN As Boolean
End Class
