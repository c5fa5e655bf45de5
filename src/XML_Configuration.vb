' Reads and writes string values stored at Configuration/group/item in an XML file, creating the
' file, group or item as needed. XML_Read and XML_Write both go through XML_ReadWrite_Common. That
' method loads the whole file, makes sure the path exists, and saves the file on every call, reads
' included. A read of a missing item stores the default value and returns it.
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class XML_Configuration
    ''' <summary>
    ''' This is shared and writable. XML_Create and every lookup use it, so changing it changes the
    ''' root name for all files handled here.
    ''' </summary>
    Public Shared Root As String = "Configuration"
    ''' <summary>
    ''' 新建Xml文档
    ''' </summary>
    ''' <param name="XmlPath">Xml文件路径</param>
    Public Shared Function XML_Create(ByVal XmlPath As String) As Boolean
        Dim XmlDoc As XmlTextWriter = Nothing
        Dim tf As Boolean
        ' The writer is created outside the Try, so a failure to open the path propagates to the
        ' caller instead of showing a message box.
        XmlDoc = New XmlTextWriter(XmlPath, Encoding.GetEncoding("UTF-8"))
        Try
            XmlDoc.Formatting = Formatting.Indented '换行
            ' Passing True writes standalone="yes" in the XML declaration.
            XmlDoc.WriteStartDocument(True)
            XmlDoc.WriteStartElement(Root)  '根元素
            XmlDoc.WriteEndElement() '写入ElementString 结束
            XmlDoc.WriteEndDocument() '关闭开放的属性或者元素
            XmlDoc.Flush()
            XmlDoc.Close()
            tf = True
        Catch Ex As Exception
            MsgBox(Err.Description)
            tf = False
        Finally
            XmlDoc = Nothing
        End Try
        Return tf
    End Function
    ''' <summary>
    ''' 新建或读取或写入的公共方法
    ''' </summary>
    ''' <param name="ReadWrite_Condition">读写条件（false:写, true:读, 忽略:创建）</param>
    ''' <param name="XmlNodeF">节点组</param>
    ''' <param name="XmlNodeZ">节点子组</param>
    ''' <param name="XmlNodeN">节点值</param>
    ''' <param name="XmlNodeY">为写入文件读缺省值</param>
    ''' <param name="XmlPath">Xml文件路径</param>
    Public Shared Function XML_ReadWrite_Common(ByVal ReadWrite_Condition As Boolean, ByVal XmlNodeF As String, ByVal XmlNodeZ As String, ByVal XmlNodeN As String, ByVal XmlNodeY As String, ByVal XmlPath As String) As String
        Dim status As Boolean = False
        Dim doc As XmlDocument = New XmlDocument
        Dim newItem As XmlElement = Nothing
        Dim newName As XmlElement = Nothing
        Dim RootNode As XmlNode = Nothing
        Dim strName As String = Nothing
        Try
            strName = Nothing
            If File.Exists(XmlPath) = False Then
                XML_Create(XmlPath)
            End If
            doc.Load(XmlPath)
            RootNode = doc.SelectSingleNode(Root)
            ' Reads pass Nothing here, so any element created below on a read holds the default
            ' value.
            If XmlNodeN Is Nothing Then XmlNodeN = XmlNodeY
            ' The first two branches create whatever part of the path is missing and fill the new
            ' item with XmlNodeN.
            If doc.SelectSingleNode(Root + "/" + XmlNodeF) Is Nothing Then
                newItem = doc.CreateElement(XmlNodeF)
                newName = doc.CreateElement(XmlNodeZ)
                newName.InnerText = XmlNodeN
                newItem.AppendChild(newName)
                RootNode.AppendChild(newItem)
                status = True
                If ReadWrite_Condition = True Then strName = XmlNodeY
            ElseIf doc.SelectSingleNode(Root + "/" + XmlNodeF + "/" + XmlNodeZ) Is Nothing Then
                newName = doc.CreateElement(XmlNodeZ)
                newName.InnerText = XmlNodeN
                RootNode.SelectSingleNode(XmlNodeF).AppendChild(newName)
                If ReadWrite_Condition = True Then strName = XmlNodeY
            Else
                ' When both nodes exist, a read returns the stored text and a write replaces it.
                ' On the write path strName is set to the written value just before saving.
                If ReadWrite_Condition = True Then
                    If status = True Then
                        strName = XmlNodeY
                    Else
                        strName = RootNode.SelectSingleNode(XmlNodeF).SelectSingleNode(XmlNodeZ).InnerText
                    End If
                Else
                    RootNode.SelectSingleNode(XmlNodeF).SelectSingleNode(XmlNodeZ).InnerText = XmlNodeN
                End If
            End If
            ' A write returns the written value, or an empty string for Nothing, so the result is
            ' non-Nothing whenever the save succeeds.
            If ReadWrite_Condition = False Then strName = If(XmlNodeN, String.Empty)
            doc.Save(XmlPath)
            Return strName
        Catch Ex As Exception
            MsgBox(Err.Description)
            ' Any failure, including a missing root element, shows the error text and returns
            ' Nothing.
            Return Nothing
        Finally
            doc = Nothing
            newItem = Nothing
            newName = Nothing
            RootNode = Nothing
        End Try
    End Function
    ''' <summary>
    ''' (读取)节点内容
    ''' </summary>
    ''' <param name="XmlNodeF">节点组</param>
    ''' <param name="XmlNodeZ">节点子组</param>
    ''' <param name="XmlNodeY">没有找到节点时返回的默认值</param>
    ''' <param name="XmlPath">Xml文件(绝对)路径</param>
    Public Shared Function XML_Read(ByVal XmlNodeF As String, ByVal XmlNodeZ As String, ByVal XmlNodeY As String, ByVal XmlPath As String) As String
        Try
            Return XML_ReadWrite_Common(True, XmlNodeF, XmlNodeZ, Nothing, XmlNodeY, XmlPath)
        Catch
            Return False
        Finally

        End Try
    End Function
    ''' <summary>
    ''' (写入)节点内容
    ''' </summary>
    ''' <param name="XmlNodeF">节点组</param>
    ''' <param name="XmlNodeZ">节点子组</param>
    ''' <param name="XmlNodeN">节点值</param>
    ''' <param name="XmlPath">Xml文件路径</param>
    Public Shared Function XML_Write(ByVal XmlNodeF As String, ByVal XmlNodeZ As String, ByVal XmlNodeN As String, ByVal XmlPath As String) As Boolean
        Try
            ' This returns True exactly when the common routine reached its save without an
            ' exception.
            Return XML_ReadWrite_Common(False, XmlNodeF, XmlNodeZ, XmlNodeN, Nothing, XmlPath) IsNot Nothing
        Catch Ex As Exception
            MsgBox(Err.Description)
            Return False
        Finally

        End Try
    End Function

End Class
