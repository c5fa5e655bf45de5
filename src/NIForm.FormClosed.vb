' Declares part of a PLCForm-derived form and attaches a handler to its inherited FormClosed
' event.
Imports NationalInstruments
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Common
Partial Public Class NIForm
    Inherits PLCForm

    ''' <summary>
    ''' Runs once the form has closed, after the FormClosing stage.
    ''' </summary>
    Private Sub NIForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub
End Class
