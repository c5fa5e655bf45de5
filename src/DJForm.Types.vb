' Declares the data, settings and enumeration types DJForm works with, and routes viewer zoom
' events to a shared zoom handler. My_Default bundles spacing values, dispensing velocity, pulse
' width and offsets with a Dispensing.DataInit_Type, while Auto_Work types routines that act on a
' Dispensing object and report success.
Imports System.Drawing.Point
Imports NationalInstruments
Imports NationalInstruments.Vision.Analysis
Imports PLCAP.DJForm
Imports PLCAP.My.Resources

Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    Private Sub ImageViewer1_ImageZoomed(ByVal sender As Object, ByVal zoom As Double) Handles ImageViewer1.ImageZoomed
        ' The sender is cast to Vision.ImageViewer so the zoom routine gets the viewer itself;
        ' CType throws if an incompatible object raises the event.
        ImageViewer1_ZoomChange(CType(sender, Vision.ImageViewer), zoom)
    End Sub

    Private Structure DJData
        Dim ID As Integer
        Dim 参数 As String
    End Structure

    Private Structure Table
        ''' <summary>
        ''' Rows stays Nothing until an array is assigned, so readers must check it before indexing.
        ''' </summary>
        Dim Rows() As DJData
    End Structure

    Private Structure GroupLINE
        Dim Count As Integer
        Dim START_X As Double
        Dim START_Y As Double
        Dim END_X As Double
        Dim END_Y As Double
    End Structure

    Structure My_Default
        Dim DotMaxWidth As Double
        Dim DotMaxWidthFailover As Double
        Dim LeftRight_Spare As Double
        Dim TV_Spare As Double
        Dim TV_Space As Double
        Dim UV_Extend As Double
        Dim Up_Spare As Double
        Dim Down_Spare As Double
        Dim IC_LeftRight_Spare As Double
        Dim IC_UpDown_Spare As Double
        Dim Extend As Double
        Dim Shift As Double
        Dim Ag_Time As Integer

        Dim DispensingVel As Double
        Dim PulseWidth As Double

        Dim R_X_Offset As Double
        Dim R_Y_Offset As Double
        Dim R_R_Offset As Double

        Dim DataInti As Dispensing.DataInit_Type
    End Structure


    Public Enum DirType As UShort
        上 = 0
        下 = 1
        左 = 2
        右 = 3
    End Enum

    ''' <summary>
    ''' Null = 0 is the value any unassigned Type variable or field holds.
    ''' </summary>
    Enum Type As Integer
        Null = 0
        Vision = 1
        IC_PicoDot = 2
        IC_Pin = 3

        FPC_PicoDot = 4
        FPC_Pin = 5

        Ag_Dot = 6
        Ag_LineUP = 7
        Ag_LineDown = 8
        Ag_Line = 9
        TV = 10
        Eexternal = 11

    End Enum


    Public Delegate Function Auto_Work(ByVal Dis As Dispensing) As Boolean
End Class
