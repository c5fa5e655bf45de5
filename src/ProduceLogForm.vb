' Form derived from PLCForm whose constructor only sets up its components through
' InitializeComponent.
Partial Public Class ProduceLogForm
    Inherits PLCForm

    Public Sub New()
        InitializeComponent()
    End Sub


End Class
