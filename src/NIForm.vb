' A designer-generated partial form, derived from PLCForm, that declares the WithEvents controls,
' a NiCamera reference, a MessgForm, a selection index and one field per NiCamera nested tool
' type. The constructor builds the controls through InitializeComponent, and Dispose releases the
' designer's component container before handing off to the base class.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.WindowsForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NIForm
    Inherits PLCForm

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls through Handles clauses; each stays
    ''' Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents Strategy As MyComboBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents Label13 As Label
    Friend WithEvents N13 As MyNumericUpDown
    Friend WithEvents 触发 As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents 保存 As ToolStripButton
    Friend WithEvents 设置 As TabPage
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents N20 As MyNumericUpDown
    Friend WithEvents Label20 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents N21 As MyNumericUpDown
    Friend WithEvents N22 As MyNumericUpDown
    Friend WithEvents N23 As MyNumericUpDown
    Friend WithEvents ER As MyCheckBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Morphology As MyCheckBox
    Friend WithEvents 二值化 As ToolStripButton
    Friend WithEvents 规整图像 As ToolStripButton
    Friend WithEvents MyButton1 As MyButton
    Friend WithEvents 编辑 As ToolStripButton
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents GrayLabel As ToolStripStatusLabel
    Friend WithEvents 清屏 As ToolStripButton
    Friend WithEvents ToolLabel As ToolStripStatusLabel
    Friend WithEvents XLabel As ToolStripStatusLabel
    Friend WithEvents YLabel As ToolStripStatusLabel

    ''' <summary>
    ''' Public and starting at 0, so code outside the form can read or set it.
    ''' </summary>
    Public Num As Integer = 0
    Private Lod As Boolean = False

    ''' <summary>
    ''' Protected Friend makes this visible to derived forms and to the rest of the assembly.
    ''' </summary>
    Protected Friend NiCamera As NiCamera
    Private MessgForm As MessgForm

    Private SelectedIndex As Integer


    '定义变量
    Private NI_Pattern As NiCamera.NI_Pattern
    ''' <summary>
    ''' Reference fields start as Nothing in Visual Basic, so each tool field needs assigning before
    ''' its members are used.
    ''' </summary>
    Private NI_Geometric As NiCamera.NI_Geometric
    Private NI_Feature As NiCamera.NI_Feature
    Private NI_EdgeTool As NiCamera.NI_EdgeTool
    Private NI_ExtractContour As NiCamera.NI_ExtractContour
    Private NI_Clamp As NiCamera.NI_Clamp
    Private NI_ShapeFind As NiCamera.NI_ShapeFind
    Private NI_FindStraightEdge As NiCamera.NI_FindStraightEdge
    Private NI_FindCircularEdge As NiCamera.NI_FindCircularEdge
    Private NI_LineCrossover As NiCamera.NI_LineCrossover
    Private NI_LineCrossover1 As NiCamera.NI_LineCrossover1
    Private NI_OCRSession As NiCamera.NI_OCRSession
    Private NI_Barcode As NiCamera.NI_Barcode
    Private NI_MatrixBarcode As NiCamera.NI_MatrixBarcode
    Private NI_QRCode As NiCamera.NI_QRCode
    Private NI_PDF417Barcode As NiCamera.NI_PDF417Barcode

    Private NI_VeriCode As NiCamera.NI_VeriCode

    Private NI_Multi As NiCamera.NI_Multi

    ''' <summary>
    ''' InitializeComponent must run first, since every control field is Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if disposing the components
        ' throws.
        Try
            ' When disposing is False, managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
