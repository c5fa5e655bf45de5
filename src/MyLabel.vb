' Label carrying an extra Headlinet string; Localizable lets the designer store its value per
' culture in resources.
Imports System.ComponentModel

Public Class MyLabel
    Inherits Windows.Forms.Label

    Private MyHeadlinet As String

    <Browsable(True), _
     Category("PLC"), _
     Description("文本标题"), _
     Localizable(True)> _
    Public Property Headlinet() As String
        Get
            Return MyHeadlinet
        End Get

        Set(ByVal value As String)
            MyHeadlinet = value
        End Set
    End Property
End Class
