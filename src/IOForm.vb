' Designer-generated partial form, derived from PLCForm, holding a card number and an axis number
' for each instance.
Imports System.ComponentModel
Imports halcon
Imports NationalInstruments.Vision.Common
Imports PLCAP.IOForm

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class IOForm
    Inherits PLCForm

    'Required by Designer
    Private components As System.ComponentModel.IContainer

    Friend CardNum As Integer
    Friend AxisNum As Short
    ''' <summary>
    ''' Shared, so every IOForm instance reads and writes this one value.
    ''' </summary>
    Friend Shared DataUpdate As Boolean
End Class
