' Defines, inside the Dispensing class, the offset-reference instruction data and the enums for
' instruction types, tags, execution states, alarms, table modes and rotations. Data_Update fills
' the shared edit form from the structure. It either zeroes the X, Y, Z and Mode fields for a new
' instruction or selects the matching command in the combo box. It then labels and bounds four
' numeric inputs and loads the field values into them.
Partial Public Class Dispensing

    Partial Public Structure DJ_OriginPosOffset
        Public X As Double  '第Index个偏置
        Public Y As Double  '第Index个偏置
        Public Z As Double  '第Index个偏置
        Public Mode As UShort '0=增量补偿，1=绝对补偿

        '数据刷新
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            ' The resource string is appended to whatever title the form already has, not assigned
            ' in its place.
            Form.Text = Form.Text & My.Resources.Str372
            ' A new instruction starts with zero offsets and Mode 0, before any control is filled.
            If init Then
                X = 0
                Y = 0
                Z = 0
                Mode = 0
            Else
                ' The combo box entry is found by its text, using the English or the default
                ' command name for 偏置基准. If the text is missing, IndexOf gives -1 and the
                ' selection is cleared.
                Select Case SysLanguage
                    Case Language.LanguageEnum.英文
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(DJ_Type.偏置基准))
                    Case Else
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(DJ_Type.偏置基准))
                End Select

            End If

            Form.Label1.Visible = True
            Form.Label1.Text = My.Resources.Str37
            Form.Label2.Visible = True
            Form.Label2.Text = My.Resources.Str38
            Form.Label3.Visible = True
            Form.Label3.Text = My.Resources.Str108

            Form.Label101.Visible = True
            Form.Label101.Text = My.Resources.Str39
            Form.Label102.Visible = True
            Form.Label102.Text = My.Resources.Str39
            Form.Label103.Visible = True
            Form.Label103.Text = My.Resources.Str39

            ' Only Label4 and Label104 change with the language; the other labels use the same
            ' resources in every language.
            Select Case SysLanguage
                Case Language.LanguageEnum.英文
                    Form.Label4.Visible = True
                    Form.Label4.Text = My.Resources.Str291
                    Form.Label104.Visible = True
                    Form.Label104.Text = My.Resources.Str13
                Case Else
                    Form.Label4.Visible = True
                    Form.Label4.Text = My.Resources.Str61
                    Form.Label104.Visible = True
                    Form.Label104.Text = My.Resources.Str14
            End Select

            ' Bounds are set before Value so the stored offset is checked against the ±1000 range,
            ' shown to four decimals.
            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            Form.MyNumericUpDown1.Maximum = 1000
            Form.MyNumericUpDown1.Minimum = -1000
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, X)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 4
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = 1000
            Form.MyNumericUpDown2.Minimum = -1000
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Y)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = 1000
            Form.MyNumericUpDown3.Minimum = -1000
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Z)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 0
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = 1
            Form.MyNumericUpDown4.Minimum = 0
            ' The range is 0 to 1 with no decimals, matching the two Mode values.
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Mode)
        End Sub
    End Structure

    Public Enum DataInit_Type As UShort
        初始化 = 0
        不初始化 = 1
    End Enum

    Public Enum ExtAxisMode As UShort
        相对 = 0
        绝对 = 1
    End Enum

    Public Enum TableMode As Short
        XY = 0  '只动XY轴
        XYZ = 1  '只动XYZ轴
        XYZC = 2  '只动XYZC轴
        XYZR = 3  '只动XYZR轴
    End Enum

    Public Enum Rotate_Type As Short
        ''' <summary>
        ''' Each value times 90 gives the angle in the comments, e.g. N270 = -3 gives -270°.
        ''' </summary>
        N90 = -1  '顺时针-90°
        N180 = -2  '顺时针-180°
        N270 = -3  '顺时针-270°
        _0 = 0  '0°
        P90 = 1  '顺时针90°
        P180 = 2  '顺时针180°
        P270 = 3  '顺时针270°
    End Enum

    ''' <summary>
    ''' Values run 0 to 4 in declared order.
    ''' </summary>
    Public Enum State As UShort
        无效 = 0
        执行
        成功
        失败
        手动确认 '超时后暂停批运行再手动运行
    End Enum


    Public Enum DJ_Tag As Short
        初始 = 0
        点胶  '执行后设置工序Index=点胶
        检测  '执行后设置工序Index=检测
        测高  '执行后设置工序Index=测高
        AOI '执行后设置工序Index=AOI
        ''' <summary>
        ''' These members take DJ_Type values: 圆弧_三点 is 12 and 圆弧_圆心 is 13. They do not collide with
        ''' 初始 to AOI (0 to 4).
        ''' </summary>
        MDot_Line_Arc_90 = DJ_Type.圆弧_三点
        DJ_Arc_Cen = DJ_Type.圆弧_圆心
    End Enum

    ''' <summary>
    ''' 无 is -1, and the members from 初始化 count up from 0, so the value of every later member
    ''' depends on declaration order.
    ''' </summary>
    Public Enum DJ_Type As Short
        无 = -1
        初始化 = 0
        移动
        起始点
        结束点
        直线
        组合直线
        点涂
        延时
        驱动
        输出
        输入等待
        轴状态等待
        圆弧_三点
        圆弧_圆心
        曲线点
        曲线结束点
        环形
        轴运行
        轴停止
        检测1
        检测2
        视觉检测
        旋转
        测高
        阵列
        阵列结束
        动作
        偏置基准
        ''' <summary>
        ''' CP is an alias of 直线 (4), so both names compare equal.
        ''' </summary>
        CP = 直线
    End Enum

    ''' <summary>
    ''' 正常 is 0 and each alarm after it counts up from 1.
    ''' </summary>
    Public Enum DJ_ALM As Short
        正常 = 0
        角度偏差超范围 = 1
        检测点距离超范围
        两个检测点重合
        检测失败
        测高失败
        指令执行错误
        外部程序失败
        无权限
    End Enum

End Class
