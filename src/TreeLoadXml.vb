' Loads an XML file into the TreeNodeCollection held in Nodes and writes that collection back out
' as XML. LoadFile maps each element's ID and Name attributes, recursively, to node Name and Text.
' SaveXml rebuilds nested key elements under a keys root. Nodes must be assigned before either
' call, and both calls return False on any exception.
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class TreeLoadXml

    Private xmlLine As String
    Private doc As New XmlDocument() ' 取得XML數據
    Private sb As New StringBuilder()

    Public Nodes As TreeNodeCollection

    Public Function LoadFile(ByVal File As String) As Boolean  ' File:檔案的路徑和名稱
        Try

            doc.Load(File) ' 讀取 XML 內容
            ' Clearing happens only after Load succeeds, so an unreadable file leaves the existing
            ' tree untouched.
            Nodes.Clear()  ' 刪除舊有資料
            RecursionTreeControl(doc.DocumentElement, Nodes)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub RecursionTreeControl(ByVal xmlNode As XmlNode, ByVal nodes As TreeNodeCollection)
        For Each tempNode As XmlNode In xmlNode.ChildNodes
            Dim TreeNodes As New TreeNode
            ' Every child node, including text or comment nodes, must carry ID and Name
            ' attributes. Otherwise an exception leaves a partially filled tree and LoadFile
            ' returns False.
            TreeNodes.Name = tempNode.Attributes("ID").Value
            TreeNodes.Text = tempNode.Attributes("Name").Value
            nodes.Add(TreeNodes)
            RecursionTreeControl(tempNode, TreeNodes.Nodes)
        Next
    End Sub


    Private Sub parseNode(ByVal tn As TreeNode, ByVal sb As StringBuilder)

        ' 遞迴 TreeNode
        For Each tnc As TreeNode In tn.Nodes
            Dim newXmlLine As String = GetRSSText(tnc)
            sb.Append(newXmlLine)
            If tnc.Nodes.Count > 0 Then
                parseNode(tnc, sb)
            End If
            sb.Append("</key>")
        Next tnc

    End Sub

    Private Function GetRSSText(ByVal node As TreeNode) As String
        ' Escape replaces quotes, ampersands and angle brackets, so the values stay valid inside
        ' the quoted attributes.
        Return "<key ID=" + """" + System.Security.SecurityElement.Escape(node.Name) + """" + " Name=" + """" + System.Security.SecurityElement.Escape(node.Text) + """" + ">"
    End Function

    Public Function SaveXml(ByVal File As String) As Boolean
        Try
            sb.Clear()

            ' 給頭
            sb.Append("<?xml version=" + """" + "1.0" + """" + " encoding=" + """" + "utf-8" + """" + "?>")
            sb.Append("<keys>")

            For Each tn As TreeNode In Nodes
                xmlLine = GetRSSText(tn)
                sb.Append(xmlLine)
                parseNode(tn, sb)
                sb.Append("</key>")
            Next

            ' 給尾
            sb.Append("</keys>")

            ' Passing False for append overwrites any existing file.
            Dim output As New StreamWriter(File, False, Encoding.UTF8)
            output.Write(sb.ToString())
            output.Close()

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
