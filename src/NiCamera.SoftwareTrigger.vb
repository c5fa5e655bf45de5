' Fires a software trigger on the open IMAQdx session by finding the command attribute named
' StrTrigger joined with StrSoftware and executing it, returning True only when the command ran.
Imports Kintai.Core
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Common
Imports System.Drawing.Imaging
Imports NationalInstruments
Partial Public Class NiCamera : Inherits UserControl
    
    Private Function ExecuteTrigger() As Boolean
        If Not IsNothing(session) Then
            Dim command As ImaqdxCommandAttribute
            Dim index = session.Attributes.IndexOf(StrTrigger & StrSoftware)
            ' A negative index means the session exposes no attribute with that name.
            If index < 0 Then Return False
            command = session.Attributes(index)
            Try
                ' A command that is not currently writable is not executed.
                If command.Writable Then
                    command.Execute()
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End If
        ' Also reached when no session is open.
        Return False
    End Function

End Class
