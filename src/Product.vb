' Declares the designer-side half of the Product user control: its disposal logic, eight grid
' column fields, public state flags, shared ID character strings, four Affirm fields and a set of
' events. Dispose releases the designer component container before handing off to the base
' control.
Imports System.Data.OleDb
Imports System.Windows.Forms.Design

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Product
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally guarantees the base control is disposed even if releasing the component
        ' container throws; when disposing is False, as from a finalizer, the container is left
        ' alone.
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

    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ProductID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 名称DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn

    Public Saveing As Boolean
    Public UDCenPos_EN As Boolean
    Public UDNegative_EN As Boolean
    ''' <summary>
    ''' Shared, so both character strings hold one value for every Product instance and a change to
    ''' either is seen by all of them.
    ''' </summary>
    Public Shared ID_ExcludeChar As String = "/\:*?<>|,"
    Public Shared ID_MaskChar As String = "#"
    Private CenPos As BaseStructure.XYPosition
    Private MessgForm As MessgForm


    Public NewAffirm As Affirm
    Public DeleteAffirm As Affirm
    Public LoadAffirm As Affirm
    Public ChangeAffirm As Affirm

#Region "事件"
    ''' <summary>
    ''' Only SaveAsComplete and LoadComplete are Public; the other seven events are Private, so only
    ''' code inside Product can attach handlers to them.
    ''' </summary>
    Private Event SaveAsStart As SaveAsStartEventHandler
    Public Event SaveAsComplete As SaveAsCompleteEventHandler
    Private Event SaveStart As SaveStartEventHandler
    Private Event SaveComplete As SaveCompleteEventHandler
    Private Event LoadStart As LoadStartEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Private Event DelStart As DelStartEventHandler
    Private Event DelComplete As DelCompleteEventHandler
    Private Event NameChange As NameChangeEventHandler
#End Region

End Class
