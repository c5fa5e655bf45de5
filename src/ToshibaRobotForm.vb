' Designer-side part of a form that derives from PLCForm; it declares three radio buttons, six
' 64-slot RadioButton arrays, two servo enable flags and a ToshibaRobot array, builds its controls
' in the constructor, and frees its component container on disposal.
Imports PLCAP.PLC

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ToshibaRobotForm
    Inherits PLCForm

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton

    Public ToshibaRobot As ToshibaRobot()
    Public MyLoad As Boolean = False
    Dim SVON_EN As Boolean = False
    Dim SVOFF_EN As Boolean = False
    ''' <summary>
    ''' VB array bounds are inclusive, so each of these six arrays has 64 slots, indexed 0 to 63.
    ''' </summary>
    Dim X1(63) As RadioButton
    Dim X101(63) As RadioButton
    Dim X201(63) As RadioButton
    Dim Y1(63) As RadioButton
    Dim Y101(63) As RadioButton
    Dim Y201(63) As RadioButton
    Dim Z As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is still disposed if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
