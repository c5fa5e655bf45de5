' Carries one result as a number, Boolean or string, chosen by constructor; unused fields become
' 0, False or an empty string.
Imports NationalInstruments.Vision.Analysis

Namespace Vision_Assistant.Utilities
Public Structure IVA_ResultValue
    Public numVal As Double
    Public boolVal As Boolean
    Public strVal As String

    'Constructors
    Public Sub New(ByVal num As Double)
        numVal = num
        boolVal = Nothing
        strVal = ""
    End Sub

    Public Sub New(ByVal b As Boolean)
        numVal = Nothing
        boolVal = b
        strVal = ""
    End Sub

    Public Sub New(ByVal str As String)
        numVal = Nothing
        boolVal = Nothing
        strVal = str
    End Sub


End Structure
End Namespace
