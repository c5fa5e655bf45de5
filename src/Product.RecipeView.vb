''' <summary>
''' The recipe control's file and field names, ID check, display of a recipe (Checked), writing
''' the table back (PFUpdate, PFUpdate1), loading a recipe into the PLC (Prescription_load), saving,
''' and the 当前 / 新建 buttons and the grid keys.
''' </summary>
Partial Public Class Product
    Inherits System.Windows.Forms.UserControl

    Friend Class Table
        ''' <summary>The recipe file under PLC.AppDataPath (backup under PLC.BackDir).</summary>
        Public Const Prescription As String = "Product.mdb"
    End Class

    Friend Class Field
        Public Const ProductID As String = "ProductID"
    End Class

    Friend Class ST
        ''' <summary>The name of a slot that holds no recipe.</summary>
        Public Const TypeBlank As String = "False"
    End Class

    Friend Class Config
        ''' <summary>What the getters give for a slot number of 1000 or more.</summary>
        Public Const OutRang As String = "OutRange"
    End Class

    Public Const EmptyName As String = ST.TypeBlank

    ''' <summary>
    ''' A product ID is valid when IDs are off, or when it has ID_Length characters, none of
    ''' ID_ExcludeChar, and only digits where ID_MaskChar is "#".
    ''' </summary>
    Public Function IDChecked(ID As String) As Boolean
        If Not ID_EN Then Return True
        If ID Is Nothing OrElse ID.Length <> ID_Length Then Return False
        If ID.IndexOfAny(ID_ExcludeChar.ToCharArray) >= 0 Then Return False
        Return ID_MaskChar <> "#" OrElse ID.All(Function(c) Char.IsDigit(c))
    End Function

    Private Shared Function CellText(Value As Object) As String
        Return If(TryCast(Value, String), If(Value Is DBNull.Value OrElse Value Is Nothing, "", Value.ToString))
    End Function

    ''' <summary>Shows recipe Num: its name, product ID, PW1 and PW2, its change log and its picture.</summary>
    Public Sub Checked(Num As Integer)
        If Num < 0 OrElse Num >= ProductDataSet.prescription.Rows.Count Then Return
        Dim Row = ProductDataSet.prescription.Rows(Num)
        MyTextBox_1.Text = CellText(Row("Name"))
        MyTextBox_4.Text = CellText(Row("ProductID"))
        MyTextBox_2.Text = CellText(Row("PW1"))
        MyTextBox_3.Text = CellText(Row("PW2"))
        ProductLogTableAdapter.FillBy(ProductLogDataSet.ProductLog, Num)
        If Picture_EN Then ShowPicture(CellText(Row("DT_Data")))
    End Sub

    ''' <summary>Draws the part the recipe's DT values describe (see Draw_MK), scaled to PictureBox1.</summary>
    Private Sub ShowPicture(DT_Data As String)
        Try
            Array.Clear(DT_Temp, 0, DT_Temp.Length)
            Dim Values = DT_Data.Split(","c)
            For i = 0 To Math.Min(Values.Length, DT_Temp.Length) - 1
                Double.TryParse(Values(i), DT_Temp(i))
            Next
            If DT_Temp(0) <= 0 OrElse DT_Temp(2) <= 0 OrElse PictureBox1.Width < 1 OrElse PictureBox1.Height < 1 Then
                PictureBox1.Image = Nothing
                Return
            End If
            CenPos = New BaseStructure.XYPosition(If(LRCenPos_EN, DT_Temp(0) / 2, 0), If(UDCenPos_EN, DT_Temp(2) / 2, 0))
            Dim Scale = Math.Min(PictureBox1.Width / DT_Temp(0), PictureBox1.Height / DT_Temp(2))
            Dim Image As New Bitmap(PictureBox1.Width, PictureBox1.Height)
            Draw_MK(Scale, New PointF(0, 0), Image)
            PictureBox1.Image = Image
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            PictureBox1.Image = Nothing
        End Try
    End Sub

    ''' <summary>Takes the name and ID boxes into the selected recipe, then writes the table.</summary>
    Public Sub PFUpdate()
        Dim Num = PrescriptionBindingSource.Position
        If Num >= 0 AndAlso Num < ProductDataSet.prescription.Rows.Count Then
            Dim Row = ProductDataSet.prescription.Rows(Num)
            If CellText(Row("Name")) <> MyTextBox_1.Text Then Row("Name") = MyTextBox_1.Text
            If CellText(Row("ProductID")) <> MyTextBox_4.Text Then Row("ProductID") = MyTextBox_4.Text
        End If
        PFUpdate1()
    End Sub

    ''' <summary>Writes the changed recipes to the recipe file and tells the other screens.</summary>
    Public Sub PFUpdate1()
        PrescriptionTableAdapter.Update(ProductDataSet.prescription)
        If PLC.SaveBase IsNot Nothing Then PLC.SaveBase.ProductUpdata = True
    End Sub

    ''' <summary>
    ''' Makes the selected recipe the active one: its DT and HR values go into the PLC, DT(Addr)
    ''' holds its number, and its load time and loader are stored.
    ''' </summary>
    Private Sub Prescription_load()
        Dim Num = PrescriptionBindingSource.Position
        Dim Row = ProductDataSet.prescription.Rows(Num)
        Dim DTs = CellText(Row("DT_Data")).Split(","c)
        For i = 0 To Math.Min(DTSaveNum, DTs.Length) - 1
            If DTs(i) <> "" Then PLC.DT(i).S = CShort(DTs(i))
        Next
        Dim HRs = CellText(Row("HR_Data")).Split(","c)
        For i = 0 To Math.Min(HRSaveNum, HRs.Length) - 1
            If HRs(i) <> "" Then PLC.HR(BaseStructure.CHData.No_To_Addr(i)) = CInt(HRs(i)) <> 0
        Next
        PLC.DT(Addr).S = Num
        Row("LoadTime") = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Row("Loader") = PLC.LoginName
        PFUpdate1()
        Checked(Num)
    End Sub

    ''' <summary>Saves the active recipe's parameters, after asking when Affirm is set.</summary>
    Public Sub Save(Affirm As Boolean)
        If Saveing Then Return
        If Affirm AndAlso MsgBox("处方" & (PLC.DT(Addr).S + 1) & ": " & GetName() & vbCrLf & "Save?", vbOKCancel) <> vbOK Then Return
        Save1()
    End Sub

    ''' <summary>Selects the active recipe (DT(Addr)) in the list.</summary>
    Private Sub 当前_Click(sender As Object, e As EventArgs) Handles 当前.Click
        Dim Num As Integer = PLC.DT(Addr).S
        If Num >= 0 AndAlso Num < PrescriptionBindingSource.Count Then PrescriptionBindingSource.Position = Num
    End Sub

    ''' <summary>
    ''' Saves the PLC's present parameters as a new recipe in the selected empty slot, under the
    ''' name and ID asked through MaskForm.
    ''' </summary>
    Private Sub 新建_Click(sender As Object, e As EventArgs) Handles 新建.Click
        Dim Num = PrescriptionBindingSource.Position
        If Num < 0 Then Return
        If Not (IsNothing(NewAffirm) OrElse NewAffirm.Invoke) Then Return
        If CellText(ProductDataSet.prescription.Rows(Num)("Name")) <> EmptyName Then
            MsgBox(If(SysLanguage = LanguageEnum.英文, "This slot holds a recipe, choose an empty one.", "此位置已有配方,请选择空位置!"))
            Return
        End If
        Using Input As New MaskForm With {.Text = "请输入配方信息 "}
            If Input.ShowDialog <> DialogResult.OK Then Return
            Dim Name = Input.Product_Name.Replace(",", "")
            Dim ID = If(ID_EN, Input.Product_ID, "")
            If Not IDChecked(ID) OrElse Name.Length = 0 OrElse Name = EmptyName Then
                MsgBox(If(SysLanguage = LanguageEnum.英文, "Invalid name or product ID.", "名称或产品ID不合法!"))
                Return
            End If
            If ID_EN AndAlso ProductDataSet.prescription.Rows.Cast(Of DataRow).Any(Function(r) CellText(r("ProductID")) = ID) Then
                MsgBox("产品ID不能重复!", 0, "提示")
                Return
            End If
            NewProduct(Num, Name, ID, Prescription_SaveDT(), Prescription_SaveHR(), Now)
        End Using
    End Sub

    ''' <summary>In the recipe list Enter loads the selected recipe and Delete deletes it.</summary>
    Private Sub PrescriptionDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles PrescriptionDataGridView.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                加载.PerformClick()
            Case Keys.Delete
                e.Handled = True
                删除.PerformClick()
        End Select
    End Sub

End Class
