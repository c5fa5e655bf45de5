' Stand-in for the maker's in-house Kintai.Logging library: a logger factory whose loggers write to Trace.
Imports System.Diagnostics
Imports Microsoft.Extensions.Logging

Namespace Kintai.Logging
    Public Class LoggerFactory
        Public Shared ReadOnly Property Instance As New LoggerFactory()

        Public Function CreateLogger(Of T)() As ILogger
            Return New TraceLogger(GetType(T).FullName)
        End Function
    End Class

    Friend Class TraceLogger
        Implements ILogger
        Private ReadOnly _category As String

        Public Sub New(category As String)
            _category = category
        End Sub

        Public Function BeginScope(Of TState)(state As TState) As IDisposable Implements ILogger.BeginScope
            Return Nothing
        End Function

        Public Function IsEnabled(logLevel As LogLevel) As Boolean Implements ILogger.IsEnabled
            Return logLevel <> LogLevel.None
        End Function

        Public Sub Log(Of TState)(logLevel As LogLevel, eventId As EventId, state As TState, exception As Exception, formatter As Func(Of TState, Exception, String)) Implements ILogger.Log
            If Not IsEnabled(logLevel) Then Return
            Dim text = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {logLevel} {_category}: {formatter(state, exception)}"
            If exception IsNot Nothing Then text &= Environment.NewLine & exception.ToString()
            Trace.WriteLine(text)
        End Sub
    End Class
End Namespace
