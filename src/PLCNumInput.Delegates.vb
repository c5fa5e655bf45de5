' Declares three delegate signatures nested in the TextBox-derived PLCNumInput class: one passes a
' Double, one returns a Boolean, one passes a sender.
Imports System.Drawing
Imports VeriCodeDotNet
Imports System.Collections.Concurrent
Imports Garretor.FreeSQL.NI.PLC
Imports Nito.AsyncEx.Synchronous
Imports Garretor.Repository.FreeSQL
Imports Garretor.Repository.Entity.NI.PLC
Imports Garretor.Repository.Entity.NI
Imports Garretor.FreeSQL
Imports Garretor.Repository.FreeSQL.NI.PLC
Imports System.Windows.Forms
Imports Garretor.DataOperations.EntityAggregates
Imports Garretor.Repository.Entity
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Zip.ZipInputStream
Imports System.Collections.Specialized.BitVector32
Imports ICSharpCode.SharpZipLib
Partial Public Class PLCNumInput
    Inherits TextBox

#Region "Events"


    ''' <summary>
    ''' Carries only the new value as a Double, with no sender argument.
    ''' </summary>
    Public Delegate Sub DataUpdateEventHandler(NewValue As Double)
    ''' <summary>
    ''' If several handlers are combined, invoking it returns only the last handler's result.
    ''' </summary>
    Public Delegate Function Affirm() As Boolean
    ''' <summary>
    ''' Passes the sender alone, with no event data.
    ''' </summary>
    Public Delegate Sub UpdateRemarksEventHandler(sender As Object)
#End Region


End Class
