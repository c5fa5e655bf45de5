' Sets up the recipe part of a user control: public fields tune slot counts and which display
' features are on, and Init loads the prescription table, restoring it from backup if needed and
' padding it to 1000 rows. Helpers raise the save, load, delete and rename events, set the user
' level each control requires, dump PLC DT words to a binary file, and read the product ID of the
' recipe numbered in the DT word at Addr.
Imports System.IO

Partial Public Class Product
    Inherits System.Windows.Forms.UserControl

    Public Addr As Integer = 65534 '变量地址的起始地址，-1表示不开放查看变量地址的功能;65535为Null
    Public DTSaveNum As Integer = 200 '一个模号DT的数量
    Public HRSaveNum As Integer = 160 '一个模号HR的数量
    Public ID_EN As Boolean = True '是否启用具有ID标识的数据，程序参数都为否，但是为可实例化窗体，右键实例化则会可见
    Public ID_Length As Integer = 2 '代表着ID的字符数
    Public LRCenPos_EN As Boolean = True 'Loader右上角显示Stop_Pos复选框
    Public Picture_EN As Boolean = True '是否启用图片
    Public ShowRight_EN As Boolean = True '右下角状态栏高度
    Public AutoSave_EN As Boolean = False '是否启用自动保存
    Public AutoSave_Delay As Integer = 60 * 60 '三个小时保存一次配方
    Public UserCardIDShow As Boolean = False '是否显示ID配方里的UserCardID网络表相关的数据
    Public UserLogSaveNum As Integer = 35 '用户操作日志保存几条

    Dim DT_Temp(199) As Double 'DT的模号改变时，临时数组

    Public Model_ChangeEN As Boolean = True '是否启用模号改变事件

    Public Sub New()
        InitializeComponent()
        Me.Width = 364
        Me.Height = 610
        Me.Anchor = AnchorStyles.None
        Me.TabStop = False
        ' Dock is set after the fixed size, so once the control has a parent it fills it and the
        ' width and height above only hold until then.
        Me.Dock = DockStyle.Fill
    End Sub

#Region "写入函数"

    Friend ProductSave As New ProductSaveDelegate(AddressOf Save1)             '保存DataSet文件

    Public ReadOnly Property SelectPosition() As Integer
        Get
            ' Zero-based index of the row currently selected through the binding source; it
            ' follows navigation in the bound controls.
            Return PrescriptionBindingSource.Position
        End Get
    End Property

    ''' <summary>
    ''' Each On helper only raises its matching event, so subscribers receive exactly the number,
    ''' IDs, name and time strings passed in.
    ''' </summary>
    Private Sub OnSaveAsStart(ByVal OldNo As Integer, ByVal NewNo As Integer)
        RaiseEvent SaveAsStart(OldNo, NewNo)        '触发事件
    End Sub

    Private Sub OnSaveAsComplete(ByVal OldNo As Integer, ByVal NewNo As Integer, ByVal OldProductID As String, ByVal NewProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
        RaiseEvent SaveAsComplete(OldNo, NewNo, OldProductID, NewProductID, Name, LoadTime, SaveTime)        '触发事件
    End Sub

    Private Sub OnSaveStart(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
        RaiseEvent SaveStart(No, ProductID, Name, LoadTime, SaveTime)        '触发事件
    End Sub

    Private Sub OnSaveComplete(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
        RaiseEvent SaveComplete(No, ProductID, Name, LoadTime, SaveTime)        '触发事件
    End Sub


#End Region

#Region "读取函数"

    Private Sub OnLoadStart(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
        RaiseEvent LoadStart(No, ProductID, Name, LoadTime, SaveTime)        '触发事件
    End Sub

    Private Sub OnLoadComplete(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
        RaiseEvent LoadComplete(No, ProductID, Name, LoadTime, SaveTime)        '触发事件
    End Sub

#End Region

#Region "删除函数"

    Private Sub OnDelStart(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
        RaiseEvent DelStart(No, ProductID, Name, LoadTime, SaveTime)        '触发事件
    End Sub

    Private Sub OnDelComplete(ByVal No As Integer)
        RaiseEvent DelComplete(No)        '触发事件
    End Sub

#End Region

#Region "名称改变函数"

    Private Sub OnNameChange(ByVal No As Integer, ByVal OldProductID As String, ByVal OldName As String, ByVal NewProductID As String, ByVal NewName As String)
        RaiseEvent NameChange(No, OldProductID, OldName, NewProductID, NewName)        '触发事件
    End Sub

#End Region

#Region "设置权限"

    ''' <summary>
    ''' Each setter stores the required user level on its control; SetNameTextBoxAuthority gives the
    ''' name and ID boxes the same level.
    ''' </summary>
    Public Sub SetNewAuthority(ByVal Authority As _User)
        新建.UserNum = Authority
    End Sub

    Public Sub SetLoadAuthority(ByVal Authority As _User)
        加载.UserNum = Authority
    End Sub

    Public Sub SetDelAuthority(ByVal Authority As _User)
        删除.UserNum = Authority
    End Sub

    Public Sub SetNameTextBoxAuthority(ByVal Authority As _User)
        Me.MyTextBox_1.UserNum = Authority
        Me.MyTextBox_4.UserNum = Authority
    End Sub

#End Region

#Region "数据绑定"

    Public Sub Init()
        Dim I As Integer
        Dim b As Boolean
        Try
            ' If the first fill throws, the backup prescription file overwrites the one in the
            ' application data folder and the fill is retried; a second failure leaves Init
            ' uncaught.
            PrescriptionTableAdapter.Fill(Me.ProductDataSet.prescription)
        Catch ex As Exception
            File.Copy(PLC.BackDir & Table.Prescription, PLC.AppDataPath & Table.Prescription, True)
            PrescriptionTableAdapter.Fill(Me.ProductDataSet.prescription)
        End Try
        ' Pads the table so positions 0 to 999 exist: with 940 rows loaded, rows 940 to 999 are
        ' added with their position in the first column and a blank type, then saved in one
        ' Update.
        If Me.ProductDataSet.prescription.Rows.Count < 1000 Then
            For I = Me.ProductDataSet.prescription.Rows.Count To 999
                Me.ProductDataSet.prescription.Rows.Add(I, "", ST.TypeBlank, "", "", "", "", "", "", "", "", "", "", DBNull.Value, DBNull.Value)
            Next
            PrescriptionTableAdapter.Update(Me.ProductDataSet.prescription)
        End If
        ' Only the first 1000 rows are checked, by position; a row whose GetName result is empty
        ' gets its third column reset to the blank type, and b makes the table save once after the
        ' loop.
        For I = 0 To 999
            If GetName(I) = "" Then
                Me.ProductDataSet.prescription.Rows(I)(2) = ST.TypeBlank
                b = True
            End If
        Next

        If b Then PrescriptionTableAdapter.Update(Me.ProductDataSet.prescription)
        ' 12 pixels per ID character, so the default length of 2 gives a width of 24.
        MyTextBox_4.Width = Me.ID_Length * 12
        MyTextBox_4.EEnabled = Me.ID_EN
    End Sub

#End Region

#Region "备份导出"

    Public Function ExportData(ByVal StartAddr As Integer, ByVal Count As Integer, ByVal DJ_db As Boolean) As Boolean
        Dim FolderBrowserDialog1 As New FolderBrowserDialog()
        Dim fsm As FileStream
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                ' Two bytes per DT word; with Count 0 the bound is -1, the array is empty and an
                ' empty file is written.
                Dim FileData2Excel(Count * 2 - 1) As Byte
                For I As Integer = 0 To Count - 1
                    ' Low byte first, then high: a word of &H1234 is written as &H34 then &H12.
                    FileData2Excel(I * 2) = CByte(PLC.DT(StartAddr + I).U And &HFF)
                    FileData2Excel(I * 2 + 1) = CByte(PLC.DT(StartAddr + I).U >> 8)
                Next
                fsm = New FileStream(FolderBrowserDialog1.SelectedPath & "\基恩士数据.bin", FileMode.Create, FileAccess.Write)
                fsm.Write(FileData2Excel, 0, FileData2Excel.Count)
                fsm.Flush()
                fsm.Close()
                fsm.Dispose()
                ' DJ_db also copies the database file from the application data folder next to the
                ' binary export.
                If DJ_db Then
                    FileCopy(PLC.AppDataPath & "53_DJ.db", FolderBrowserDialog1.SelectedPath & "\53_DJ.db")
                End If

                Select Case Language.SysLanguage
                    Case Language.LanguageEnum.英文
                        MsgBox("导出成功！", , "提示")
                    Case Else
                        MsgBox("导出成功！", , "提示")
                End Select
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally
            FolderBrowserDialog1.Dispose()
        End Try
    End Function

#End Region

#Region "获取函数"

    Public Function GetProductID() As String
        ' The .S value of the DT word at Addr is used directly as a row position, so it must lie
        ' within the row count, which Init makes at least 1000; a null product ID returns an empty
        ' string.
        If Me.ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item(Field.ProductID) Is DBNull.Value Then
            Return ""
        Else
            Return CStr(Me.ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item(Field.ProductID))
        End If
    End Function

#End Region
End Class
