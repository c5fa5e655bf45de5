' Partial form holding 16-slot arrays of lamp, numeric-input and label controls; the constructor
' builds the designer layout.
Partial Public Class IOForm
    Inherits PLCForm
    Public Adjust_X As New List(Of AdjustData)()
    Public Adjust_Y As New List(Of AdjustData)()

    ''' <summary>
    ''' VB array bounds are inclusive, so 15 gives indexes 0 through 15.
    ''' </summary>
    Private BitLamp(15) As PLCLamp1
    Private TC_(15) As PLCLamp1

    Private TCS_Lamp(15) As PLCNumInput
    Private TCE_Lamp(15) As PLCNumInput
    Private DT_(15) As Windows.Forms.Label
    Private DT_Lamp(15) As PLCNumInput

    Private Bit_Remarks(15) As Windows.Forms.Label
    Private TC_Remarks(15) As Windows.Forms.Label
    Private DT_Remarks(15) As Windows.Forms.Label

    ''' <summary>
    ''' NumSave is 3 by 8.
    ''' </summary>
    Dim NumSave(2, 7) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally runs the base Dispose even if the container's Dispose throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項

End Class
