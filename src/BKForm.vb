' Declares the designer half of a form derived from PLCForm. It holds public enable flags and
' length and width limits that outside code can read or set, and a constructor that builds the
' controls through InitializeComponent. It also disposes the designer component container and
' declares WithEvents fields for the labels, PLC inputs, combo boxes and group boxes.
Imports BaseStructure
Imports KTCOM
Imports Garretor.App.Vision
Imports KTLOG.LogUtil

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class BKForm : Inherits PLCForm
    ''' <summary>
    ''' These flags default to False, except LRCenPos_EN, which defaults to True.
    ''' </summary>
    Public Vision_EN As Boolean
    Public Ag_EN As Boolean
    Public IC_EN As Boolean
    Public FPC_EN As Boolean
    Public LRCenPos_EN As Boolean = True '左右中心位置
    Public UDCenPos_EN As Boolean
    Public UDNegative_EN As Boolean
    Private CenPos As XYPosition
    ''' <summary>
    ''' Both limits default to 200; as public fields they can be changed from outside the form.
    ''' </summary>
    Public Max_L As Double = 200 '最大长度
    Public Max_W As Double = 200 '最大宽度

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the container throws, and the
        ' container is disposed only when disposing is True.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these controls, and the binding moves
    ''' automatically when a field is reassigned.
    ''' </summary>
    Friend WithEvents Label26 As Label
    Friend WithEvents PlcNumInput19 As PLCNumInput
    Friend WithEvents Label45 As Label
    Friend WithEvents PlcNumInput16 As PLCNumInput
    Friend WithEvents Label22 As Label
    Friend WithEvents MyComboBox3 As MyComboBox
    Friend WithEvents FPC As GroupBox
    Friend WithEvents TableLayoutPanel10 As TableLayoutPanel
    Friend WithEvents Label47 As Label
    Friend WithEvents PlcNumInput20 As PLCNumInput
    Friend WithEvents Label46 As Label
    Friend WithEvents ITO As GroupBox
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel12 As TableLayoutPanel
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label51 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents PlcNumInput21 As PLCNumInput
    Friend WithEvents Label52 As Label
    Friend WithEvents Label54 As Label
    Friend WithEvents PlcComboBox1 As PLCComboBox
    Friend WithEvents Label55 As Label
    Friend WithEvents PlcComboBox2 As PLCComboBox
    Friend WithEvents Label56 As Label
    Friend WithEvents PlcComboBox5 As PLCComboBox
    Friend WithEvents ToolTip1 As ToolTip
End Class
