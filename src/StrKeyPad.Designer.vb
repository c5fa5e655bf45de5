<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StrKeyPad
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StrKeyPad))
        Me.Button_右斜杠 = New System.Windows.Forms.Button()
        Me.Button_顿号 = New System.Windows.Forms.Button()
        Me.Button_等于 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button_Q = New System.Windows.Forms.Button()
        Me.Button_W = New System.Windows.Forms.Button()
        Me.Button_E = New System.Windows.Forms.Button()
        Me.Button_R = New System.Windows.Forms.Button()
        Me.Button_T = New System.Windows.Forms.Button()
        Me.Button_Y = New System.Windows.Forms.Button()
        Me.Button_U = New System.Windows.Forms.Button()
        Me.Button_I = New System.Windows.Forms.Button()
        Me.Button_O = New System.Windows.Forms.Button()
        Me.Button_P = New System.Windows.Forms.Button()
        Me.Button_M = New System.Windows.Forms.Button()
        Me.Button_N = New System.Windows.Forms.Button()
        Me.Button_B = New System.Windows.Forms.Button()
        Me.Button_V = New System.Windows.Forms.Button()
        Me.Button_C = New System.Windows.Forms.Button()
        Me.Button_X = New System.Windows.Forms.Button()
        Me.Button_Z = New System.Windows.Forms.Button()
        Me.Button_L = New System.Windows.Forms.Button()
        Me.Button_K = New System.Windows.Forms.Button()
        Me.Button_J = New System.Windows.Forms.Button()
        Me.Button_H = New System.Windows.Forms.Button()
        Me.Button_G = New System.Windows.Forms.Button()
        Me.Button_F = New System.Windows.Forms.Button()
        Me.Button_D = New System.Windows.Forms.Button()
        Me.Button_S = New System.Windows.Forms.Button()
        Me.Button_右 = New System.Windows.Forms.Button()
        Me.Button_左 = New System.Windows.Forms.Button()
        Me.Button_ = New System.Windows.Forms.Button()
        Me.Button_分号 = New System.Windows.Forms.Button()
        Me.Button_A = New System.Windows.Forms.Button()
        Me.Button_逗号 = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.Button_单引号 = New System.Windows.Forms.Button()
        Me.BK = New System.Windows.Forms.Button()
        Me.Space = New System.Windows.Forms.Button()
        Me.Button_左斜杠 = New System.Windows.Forms.Button()
        Me.Button_dot = New System.Windows.Forms.Button()
        Me.CLS = New System.Windows.Forms.Button()
        Me.Button_Shift = New System.Windows.Forms.Button()
        Me.Button_Eye = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button_Esc = New System.Windows.Forms.Button()
        Me.Button_Caps = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button_右斜杠
        '
        Me.Button_右斜杠.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_右斜杠.Location = New System.Drawing.Point(434, 93)
        Me.Button_右斜杠.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_右斜杠.Name = "Button_右斜杠"
        Me.Button_右斜杠.Size = New System.Drawing.Size(35, 28)
        Me.Button_右斜杠.TabIndex = 64
        Me.Button_右斜杠.TabStop = False
        Me.Button_右斜杠.Text = "\"
        Me.Button_右斜杠.UseVisualStyleBackColor = True
        '
        'Button_顿号
        '
        Me.Button_顿号.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_顿号.Location = New System.Drawing.Point(2, 93)
        Me.Button_顿号.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_顿号.Name = "Button_顿号"
        Me.Button_顿号.Size = New System.Drawing.Size(35, 28)
        Me.Button_顿号.TabIndex = 63
        Me.Button_顿号.TabStop = False
        Me.Button_顿号.Text = "、"
        Me.Button_顿号.UseVisualStyleBackColor = True
        '
        'Button_等于
        '
        Me.Button_等于.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_等于.Location = New System.Drawing.Point(398, 33)
        Me.Button_等于.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_等于.Name = "Button_等于"
        Me.Button_等于.Size = New System.Drawing.Size(35, 28)
        Me.Button_等于.TabIndex = 60
        Me.Button_等于.TabStop = False
        Me.Button_等于.Text = "="
        Me.Button_等于.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.AllowDrop = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.TextBox1.Location = New System.Drawing.Point(38, 3)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.TextBox1.MaxLength = 50
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(359, 29)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button9.Location = New System.Drawing.Point(290, 33)
        Me.Button9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(35, 28)
        Me.Button9.TabIndex = 8
        Me.Button9.TabStop = False
        Me.Button9.Text = "9"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button10.Location = New System.Drawing.Point(325, 33)
        Me.Button10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(35, 28)
        Me.Button10.TabIndex = 9
        Me.Button10.TabStop = False
        Me.Button10.Text = "0"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button8.Location = New System.Drawing.Point(254, 33)
        Me.Button8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(35, 28)
        Me.Button8.TabIndex = 7
        Me.Button8.TabStop = False
        Me.Button8.Text = "8"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button7.Location = New System.Drawing.Point(218, 33)
        Me.Button7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(35, 28)
        Me.Button7.TabIndex = 6
        Me.Button7.TabStop = False
        Me.Button7.Text = "7"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button6.Location = New System.Drawing.Point(182, 33)
        Me.Button6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(35, 28)
        Me.Button6.TabIndex = 5
        Me.Button6.TabStop = False
        Me.Button6.Text = "6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button5.Location = New System.Drawing.Point(146, 33)
        Me.Button5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(35, 28)
        Me.Button5.TabIndex = 4
        Me.Button5.TabStop = False
        Me.Button5.Text = "5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button4.Location = New System.Drawing.Point(110, 33)
        Me.Button4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(35, 28)
        Me.Button4.TabIndex = 3
        Me.Button4.TabStop = False
        Me.Button4.Text = "4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button3.Location = New System.Drawing.Point(73, 33)
        Me.Button3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(35, 28)
        Me.Button3.TabIndex = 2
        Me.Button3.TabStop = False
        Me.Button3.Text = "3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button2.Location = New System.Drawing.Point(38, 33)
        Me.Button2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(35, 28)
        Me.Button2.TabIndex = 1
        Me.Button2.TabStop = False
        Me.Button2.Text = "2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button1.Location = New System.Drawing.Point(2, 33)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(35, 28)
        Me.Button1.TabIndex = 15
        Me.Button1.TabStop = False
        Me.Button1.Text = "1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button_Q
        '
        Me.Button_Q.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_Q.Location = New System.Drawing.Point(2, 62)
        Me.Button_Q.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Q.Name = "Button_Q"
        Me.Button_Q.Size = New System.Drawing.Size(35, 28)
        Me.Button_Q.TabIndex = 16
        Me.Button_Q.TabStop = False
        Me.Button_Q.Text = "Q"
        Me.Button_Q.UseVisualStyleBackColor = True
        '
        'Button_W
        '
        Me.Button_W.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_W.Location = New System.Drawing.Point(38, 62)
        Me.Button_W.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_W.Name = "Button_W"
        Me.Button_W.Size = New System.Drawing.Size(35, 28)
        Me.Button_W.TabIndex = 17
        Me.Button_W.TabStop = False
        Me.Button_W.Text = "W"
        Me.Button_W.UseVisualStyleBackColor = True
        '
        'Button_E
        '
        Me.Button_E.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_E.Location = New System.Drawing.Point(73, 62)
        Me.Button_E.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_E.Name = "Button_E"
        Me.Button_E.Size = New System.Drawing.Size(35, 28)
        Me.Button_E.TabIndex = 18
        Me.Button_E.TabStop = False
        Me.Button_E.Text = "E"
        Me.Button_E.UseVisualStyleBackColor = True
        '
        'Button_R
        '
        Me.Button_R.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_R.Location = New System.Drawing.Point(110, 62)
        Me.Button_R.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_R.Name = "Button_R"
        Me.Button_R.Size = New System.Drawing.Size(35, 28)
        Me.Button_R.TabIndex = 19
        Me.Button_R.TabStop = False
        Me.Button_R.Text = "R"
        Me.Button_R.UseVisualStyleBackColor = True
        '
        'Button_T
        '
        Me.Button_T.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_T.Location = New System.Drawing.Point(146, 62)
        Me.Button_T.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_T.Name = "Button_T"
        Me.Button_T.Size = New System.Drawing.Size(35, 28)
        Me.Button_T.TabIndex = 20
        Me.Button_T.TabStop = False
        Me.Button_T.Text = "T"
        Me.Button_T.UseVisualStyleBackColor = True
        '
        'Button_Y
        '
        Me.Button_Y.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_Y.Location = New System.Drawing.Point(182, 62)
        Me.Button_Y.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Y.Name = "Button_Y"
        Me.Button_Y.Size = New System.Drawing.Size(35, 28)
        Me.Button_Y.TabIndex = 21
        Me.Button_Y.TabStop = False
        Me.Button_Y.Text = "Y"
        Me.Button_Y.UseVisualStyleBackColor = True
        '
        'Button_U
        '
        Me.Button_U.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_U.Location = New System.Drawing.Point(218, 62)
        Me.Button_U.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_U.Name = "Button_U"
        Me.Button_U.Size = New System.Drawing.Size(35, 28)
        Me.Button_U.TabIndex = 22
        Me.Button_U.TabStop = False
        Me.Button_U.Text = "U"
        Me.Button_U.UseVisualStyleBackColor = True
        '
        'Button_I
        '
        Me.Button_I.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_I.Location = New System.Drawing.Point(254, 62)
        Me.Button_I.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_I.Name = "Button_I"
        Me.Button_I.Size = New System.Drawing.Size(35, 28)
        Me.Button_I.TabIndex = 23
        Me.Button_I.TabStop = False
        Me.Button_I.Text = "I"
        Me.Button_I.UseVisualStyleBackColor = True
        '
        'Button_O
        '
        Me.Button_O.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_O.Location = New System.Drawing.Point(290, 62)
        Me.Button_O.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_O.Name = "Button_O"
        Me.Button_O.Size = New System.Drawing.Size(35, 28)
        Me.Button_O.TabIndex = 24
        Me.Button_O.TabStop = False
        Me.Button_O.Text = "O"
        Me.Button_O.UseVisualStyleBackColor = True
        '
        'Button_P
        '
        Me.Button_P.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_P.Location = New System.Drawing.Point(325, 62)
        Me.Button_P.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_P.Name = "Button_P"
        Me.Button_P.Size = New System.Drawing.Size(35, 28)
        Me.Button_P.TabIndex = 25
        Me.Button_P.TabStop = False
        Me.Button_P.Text = "P"
        Me.Button_P.UseVisualStyleBackColor = True
        '
        'Button_M
        '
        Me.Button_M.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_M.Location = New System.Drawing.Point(290, 123)
        Me.Button_M.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_M.Name = "Button_M"
        Me.Button_M.Size = New System.Drawing.Size(35, 28)
        Me.Button_M.TabIndex = 43
        Me.Button_M.TabStop = False
        Me.Button_M.Text = "M"
        Me.Button_M.UseVisualStyleBackColor = True
        '
        'Button_N
        '
        Me.Button_N.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_N.Location = New System.Drawing.Point(254, 123)
        Me.Button_N.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_N.Name = "Button_N"
        Me.Button_N.Size = New System.Drawing.Size(35, 28)
        Me.Button_N.TabIndex = 38
        Me.Button_N.TabStop = False
        Me.Button_N.Text = "N"
        Me.Button_N.UseVisualStyleBackColor = True
        '
        'Button_B
        '
        Me.Button_B.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_B.Location = New System.Drawing.Point(218, 123)
        Me.Button_B.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_B.Name = "Button_B"
        Me.Button_B.Size = New System.Drawing.Size(35, 28)
        Me.Button_B.TabIndex = 36
        Me.Button_B.TabStop = False
        Me.Button_B.Text = "B"
        Me.Button_B.UseVisualStyleBackColor = True
        '
        'Button_V
        '
        Me.Button_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_V.Location = New System.Drawing.Point(182, 123)
        Me.Button_V.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_V.Name = "Button_V"
        Me.Button_V.Size = New System.Drawing.Size(35, 28)
        Me.Button_V.TabIndex = 41
        Me.Button_V.TabStop = False
        Me.Button_V.Text = "V"
        Me.Button_V.UseVisualStyleBackColor = True
        '
        'Button_C
        '
        Me.Button_C.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_C.Location = New System.Drawing.Point(146, 123)
        Me.Button_C.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_C.Name = "Button_C"
        Me.Button_C.Size = New System.Drawing.Size(35, 28)
        Me.Button_C.TabIndex = 42
        Me.Button_C.TabStop = False
        Me.Button_C.Text = "C"
        Me.Button_C.UseVisualStyleBackColor = True
        '
        'Button_X
        '
        Me.Button_X.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_X.Location = New System.Drawing.Point(110, 123)
        Me.Button_X.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_X.Name = "Button_X"
        Me.Button_X.Size = New System.Drawing.Size(35, 28)
        Me.Button_X.TabIndex = 39
        Me.Button_X.TabStop = False
        Me.Button_X.Text = "X"
        Me.Button_X.UseVisualStyleBackColor = True
        '
        'Button_Z
        '
        Me.Button_Z.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_Z.Location = New System.Drawing.Point(73, 123)
        Me.Button_Z.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Z.Name = "Button_Z"
        Me.Button_Z.Size = New System.Drawing.Size(35, 28)
        Me.Button_Z.TabIndex = 40
        Me.Button_Z.TabStop = False
        Me.Button_Z.Text = "Z"
        Me.Button_Z.UseVisualStyleBackColor = True
        '
        'Button_L
        '
        Me.Button_L.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_L.Location = New System.Drawing.Point(325, 93)
        Me.Button_L.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_L.Name = "Button_L"
        Me.Button_L.Size = New System.Drawing.Size(35, 28)
        Me.Button_L.TabIndex = 34
        Me.Button_L.TabStop = False
        Me.Button_L.Text = "L"
        Me.Button_L.UseVisualStyleBackColor = True
        '
        'Button_K
        '
        Me.Button_K.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_K.Location = New System.Drawing.Point(290, 93)
        Me.Button_K.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_K.Name = "Button_K"
        Me.Button_K.Size = New System.Drawing.Size(35, 28)
        Me.Button_K.TabIndex = 33
        Me.Button_K.TabStop = False
        Me.Button_K.Text = "K"
        Me.Button_K.UseVisualStyleBackColor = True
        '
        'Button_J
        '
        Me.Button_J.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_J.Location = New System.Drawing.Point(254, 93)
        Me.Button_J.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_J.Name = "Button_J"
        Me.Button_J.Size = New System.Drawing.Size(35, 28)
        Me.Button_J.TabIndex = 32
        Me.Button_J.TabStop = False
        Me.Button_J.Text = "J"
        Me.Button_J.UseVisualStyleBackColor = True
        '
        'Button_H
        '
        Me.Button_H.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_H.Location = New System.Drawing.Point(218, 93)
        Me.Button_H.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_H.Name = "Button_H"
        Me.Button_H.Size = New System.Drawing.Size(35, 28)
        Me.Button_H.TabIndex = 31
        Me.Button_H.TabStop = False
        Me.Button_H.Text = "H"
        Me.Button_H.UseVisualStyleBackColor = True
        '
        'Button_G
        '
        Me.Button_G.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_G.Location = New System.Drawing.Point(182, 93)
        Me.Button_G.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_G.Name = "Button_G"
        Me.Button_G.Size = New System.Drawing.Size(35, 28)
        Me.Button_G.TabIndex = 30
        Me.Button_G.TabStop = False
        Me.Button_G.Text = "G"
        Me.Button_G.UseVisualStyleBackColor = True
        '
        'Button_F
        '
        Me.Button_F.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_F.Location = New System.Drawing.Point(146, 93)
        Me.Button_F.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_F.Name = "Button_F"
        Me.Button_F.Size = New System.Drawing.Size(35, 28)
        Me.Button_F.TabIndex = 29
        Me.Button_F.TabStop = False
        Me.Button_F.Text = "F"
        Me.Button_F.UseVisualStyleBackColor = True
        '
        'Button_D
        '
        Me.Button_D.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_D.Location = New System.Drawing.Point(110, 93)
        Me.Button_D.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_D.Name = "Button_D"
        Me.Button_D.Size = New System.Drawing.Size(35, 28)
        Me.Button_D.TabIndex = 28
        Me.Button_D.TabStop = False
        Me.Button_D.Text = "D"
        Me.Button_D.UseVisualStyleBackColor = True
        '
        'Button_S
        '
        Me.Button_S.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_S.Location = New System.Drawing.Point(73, 93)
        Me.Button_S.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_S.Name = "Button_S"
        Me.Button_S.Size = New System.Drawing.Size(35, 28)
        Me.Button_S.TabIndex = 27
        Me.Button_S.TabStop = False
        Me.Button_S.Text = "S"
        Me.Button_S.UseVisualStyleBackColor = True
        '
        'Button_右
        '
        Me.Button_右.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_右.Location = New System.Drawing.Point(398, 62)
        Me.Button_右.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_右.Name = "Button_右"
        Me.Button_右.Size = New System.Drawing.Size(35, 28)
        Me.Button_右.TabIndex = 44
        Me.Button_右.TabStop = False
        Me.Button_右.Text = "]"
        Me.Button_右.UseVisualStyleBackColor = True
        '
        'Button_左
        '
        Me.Button_左.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_左.Location = New System.Drawing.Point(362, 62)
        Me.Button_左.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_左.Name = "Button_左"
        Me.Button_左.Size = New System.Drawing.Size(35, 28)
        Me.Button_左.TabIndex = 35
        Me.Button_左.TabStop = False
        Me.Button_左.Text = "["
        Me.Button_左.UseVisualStyleBackColor = True
        '
        'Button_
        '
        Me.Button_.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_.Location = New System.Drawing.Point(362, 33)
        Me.Button_.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_.Name = "Button_"
        Me.Button_.Size = New System.Drawing.Size(35, 28)
        Me.Button_.TabIndex = 47
        Me.Button_.TabStop = False
        Me.Button_.Text = "-"
        Me.Button_.UseVisualStyleBackColor = True
        '
        'Button_分号
        '
        Me.Button_分号.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_分号.Location = New System.Drawing.Point(362, 93)
        Me.Button_分号.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_分号.Name = "Button_分号"
        Me.Button_分号.Size = New System.Drawing.Size(35, 28)
        Me.Button_分号.TabIndex = 51
        Me.Button_分号.TabStop = False
        Me.Button_分号.Text = ";"
        Me.Button_分号.UseVisualStyleBackColor = True
        '
        'Button_A
        '
        Me.Button_A.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_A.Location = New System.Drawing.Point(38, 93)
        Me.Button_A.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_A.Name = "Button_A"
        Me.Button_A.Size = New System.Drawing.Size(35, 28)
        Me.Button_A.TabIndex = 26
        Me.Button_A.TabStop = False
        Me.Button_A.Text = "A"
        Me.Button_A.UseVisualStyleBackColor = True
        '
        'Button_逗号
        '
        Me.Button_逗号.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_逗号.Location = New System.Drawing.Point(325, 123)
        Me.Button_逗号.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_逗号.Name = "Button_逗号"
        Me.Button_逗号.Size = New System.Drawing.Size(35, 28)
        Me.Button_逗号.TabIndex = 53
        Me.Button_逗号.TabStop = False
        Me.Button_逗号.Text = ","
        Me.Button_逗号.UseVisualStyleBackColor = True
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.OK.Location = New System.Drawing.Point(398, 122)
        Me.OK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(71, 59)
        Me.OK.TabIndex = 11
        Me.OK.TabStop = False
        Me.OK.Text = "确认"
        Me.OK.UseVisualStyleBackColor = False
        '
        'Button_单引号
        '
        Me.Button_单引号.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_单引号.Location = New System.Drawing.Point(398, 93)
        Me.Button_单引号.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_单引号.Name = "Button_单引号"
        Me.Button_单引号.Size = New System.Drawing.Size(35, 28)
        Me.Button_单引号.TabIndex = 50
        Me.Button_单引号.TabStop = False
        Me.Button_单引号.Text = "'"
        Me.Button_单引号.UseVisualStyleBackColor = True
        '
        'BK
        '
        Me.BK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.BK.Location = New System.Drawing.Point(434, 33)
        Me.BK.Margin = New System.Windows.Forms.Padding(0)
        Me.BK.Name = "BK"
        Me.BK.Size = New System.Drawing.Size(35, 28)
        Me.BK.TabIndex = 13
        Me.BK.TabStop = False
        Me.BK.Text = "X"
        Me.BK.UseVisualStyleBackColor = True
        '
        'Space
        '
        Me.Space.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Space.Location = New System.Drawing.Point(73, 152)
        Me.Space.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Space.Name = "Space"
        Me.Space.Size = New System.Drawing.Size(323, 28)
        Me.Space.TabIndex = 59
        Me.Space.TabStop = False
        Me.Space.Text = "Space"
        Me.Space.UseVisualStyleBackColor = True
        '
        'Button_左斜杠
        '
        Me.Button_左斜杠.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_左斜杠.Location = New System.Drawing.Point(434, 62)
        Me.Button_左斜杠.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_左斜杠.Name = "Button_左斜杠"
        Me.Button_左斜杠.Size = New System.Drawing.Size(35, 28)
        Me.Button_左斜杠.TabIndex = 62
        Me.Button_左斜杠.TabStop = False
        Me.Button_左斜杠.Text = "/"
        Me.Button_左斜杠.UseVisualStyleBackColor = True
        '
        'Button_dot
        '
        Me.Button_dot.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_dot.Location = New System.Drawing.Point(362, 123)
        Me.Button_dot.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_dot.Name = "Button_dot"
        Me.Button_dot.Size = New System.Drawing.Size(35, 28)
        Me.Button_dot.TabIndex = 45
        Me.Button_dot.TabStop = False
        Me.Button_dot.Text = "."
        Me.Button_dot.UseVisualStyleBackColor = True
        '
        'CLS
        '
        Me.CLS.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CLS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.CLS.Location = New System.Drawing.Point(434, 3)
        Me.CLS.Margin = New System.Windows.Forms.Padding(0)
        Me.CLS.Name = "CLS"
        Me.CLS.Size = New System.Drawing.Size(35, 28)
        Me.CLS.TabIndex = 14
        Me.CLS.TabStop = False
        Me.CLS.Text = "清"
        Me.CLS.UseVisualStyleBackColor = False
        '
        'Button_Shift
        '
        Me.Button_Shift.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_Shift.Location = New System.Drawing.Point(2, 152)
        Me.Button_Shift.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Shift.Name = "Button_Shift"
        Me.Button_Shift.Size = New System.Drawing.Size(72, 28)
        Me.Button_Shift.TabIndex = 46
        Me.Button_Shift.TabStop = False
        Me.Button_Shift.Text = "Shift"
        Me.Button_Shift.UseVisualStyleBackColor = False
        '
        'Button_Eye
        '
        Me.Button_Eye.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Button_Eye.ImageIndex = 0
        Me.Button_Eye.ImageList = Me.ImageList1
        Me.Button_Eye.Location = New System.Drawing.Point(398, 3)
        Me.Button_Eye.Margin = New System.Windows.Forms.Padding(0)
        Me.Button_Eye.Name = "Button_Eye"
        Me.Button_Eye.Size = New System.Drawing.Size(35, 28)
        Me.Button_Eye.TabIndex = 65
        Me.Button_Eye.TabStop = False
        Me.Button_Eye.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "Visible.png")
        Me.ImageList1.Images.SetKeyName(1, "Invisible.png")
        '
        'Button_Esc
        '
        Me.Button_Esc.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button_Esc.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Esc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Button_Esc.Location = New System.Drawing.Point(2, 3)
        Me.Button_Esc.Margin = New System.Windows.Forms.Padding(0)
        Me.Button_Esc.Name = "Button_Esc"
        Me.Button_Esc.Size = New System.Drawing.Size(35, 28)
        Me.Button_Esc.TabIndex = 66
        Me.Button_Esc.TabStop = False
        Me.Button_Esc.Text = "ESC"
        Me.Button_Esc.UseVisualStyleBackColor = False
        '
        'Button_Caps
        '
        Me.Button_Caps.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_Caps.Location = New System.Drawing.Point(2, 122)
        Me.Button_Caps.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Caps.Name = "Button_Caps"
        Me.Button_Caps.Size = New System.Drawing.Size(72, 28)
        Me.Button_Caps.TabIndex = 67
        Me.Button_Caps.TabStop = False
        Me.Button_Caps.Text = "CapsLock"
        Me.Button_Caps.UseVisualStyleBackColor = False
        '
        'StrKeyPad
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Esc
        Me.ClientSize = New System.Drawing.Size(471, 183)
        Me.Controls.Add(Me.Button_Caps)
        Me.Controls.Add(Me.Button_Esc)
        Me.Controls.Add(Me.Button_Eye)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Button_逗号)
        Me.Controls.Add(Me.Button_dot)
        Me.Controls.Add(Me.Space)
        Me.Controls.Add(Me.Button_M)
        Me.Controls.Add(Me.Button_右斜杠)
        Me.Controls.Add(Me.Button_Shift)
        Me.Controls.Add(Me.Button_N)
        Me.Controls.Add(Me.Button_B)
        Me.Controls.Add(Me.Button_顿号)
        Me.Controls.Add(Me.Button_V)
        Me.Controls.Add(Me.CLS)
        Me.Controls.Add(Me.Button_C)
        Me.Controls.Add(Me.Button_P)
        Me.Controls.Add(Me.Button_X)
        Me.Controls.Add(Me.Button_O)
        Me.Controls.Add(Me.Button_Z)
        Me.Controls.Add(Me.Button_I)
        Me.Controls.Add(Me.Button_U)
        Me.Controls.Add(Me.Button_Y)
        Me.Controls.Add(Me.Button_分号)
        Me.Controls.Add(Me.Button_L)
        Me.Controls.Add(Me.Button_单引号)
        Me.Controls.Add(Me.Button_左斜杠)
        Me.Controls.Add(Me.Button_T)
        Me.Controls.Add(Me.Button_K)
        Me.Controls.Add(Me.Button_R)
        Me.Controls.Add(Me.Button_J)
        Me.Controls.Add(Me.Button_E)
        Me.Controls.Add(Me.Button_H)
        Me.Controls.Add(Me.Button_W)
        Me.Controls.Add(Me.Button_G)
        Me.Controls.Add(Me.Button_Q)
        Me.Controls.Add(Me.Button_F)
        Me.Controls.Add(Me.Button_等于)
        Me.Controls.Add(Me.Button_D)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button_S)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button_A)
        Me.Controls.Add(Me.BK)
        Me.Controls.Add(Me.Button_右)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button_左)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button_)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StrKeyPad"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "數字鍵盤"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BK As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents CLS As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button6 As Button
    Friend WithEvents OK As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button_Q As Button
    Friend WithEvents Button_W As Button
    Friend WithEvents Button_E As Button
    Friend WithEvents Button_R As Button
    Friend WithEvents Button_T As Button
    Friend WithEvents Button_Y As Button
    Friend WithEvents Button_U As Button
    Friend WithEvents Button_I As Button
    Friend WithEvents Button_O As Button
    Friend WithEvents Button_P As Button
    Friend WithEvents Button_M As Button
    Friend WithEvents Button_N As Button
    Friend WithEvents Button_B As Button
    Friend WithEvents Button_V As Button
    Friend WithEvents Button_C As Button
    Friend WithEvents Button_X As Button
    Friend WithEvents Button_Z As Button
    Friend WithEvents Button_左 As Button
    Friend WithEvents Button_L As Button
    Friend WithEvents Button_K As Button
    Friend WithEvents Button_J As Button
    Friend WithEvents Button_H As Button
    Friend WithEvents Button_G As Button
    Friend WithEvents Button_F As Button
    Friend WithEvents Button_D As Button
    Friend WithEvents Button_S As Button
    Friend WithEvents Button_A As Button
    Friend WithEvents Button_右 As Button
    Friend WithEvents Button_dot As Button
    Friend WithEvents Button_Shift As Button
    Friend WithEvents Button_ As Button
    Friend WithEvents Button_分号 As Button
    Friend WithEvents Button_逗号 As Button
    Friend WithEvents Button_单引号 As Button
    Friend WithEvents Space As Button
    Friend WithEvents Button_等于 As Button
    Friend WithEvents Button_左斜杠 As Button
    Friend WithEvents Button_右斜杠 As Button
    Friend WithEvents Button_顿号 As Button
    Friend WithEvents Button_Eye As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Button_Esc As Button
    Friend WithEvents Button_Caps As Button
End Class
