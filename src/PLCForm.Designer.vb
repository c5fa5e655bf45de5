Partial Class PLCForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PLCForm))
        Me.SuspendLayout()
        '
        'PLCForm
        '
        resources.ApplyResources(Me, "$this")
        Me.DoubleBuffered = True
        Me.Name = "PLCForm"
        Me.ResumeLayout(False)

    End Sub

End Class
