' Does the same tree save and load as the SOAP version, but keeps the records in a fixed-size
' sNode array written with XmlSerializer. CreateList fills the array in depth-first order, growing
' it in steps of ten and trimming it so one empty slot follows the last record. showNodes stops
' before that final slot when rebuilding the TreeView. SaveNodes must run CreateList before
' serializing, and LoadNodes replaces the whole array with the file's contents.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Globe
Public Class XMLNodeSerializer
    Private GlobeNodes(999) As sNode
    <Serializable()> _
    Public Class sNode
        Public node As String
        Public level As Integer
    End Class
    Public Sub LoadNodes(ByVal TV As TreeView, ByVal fName As String)
        TV.Nodes.Clear()
        Dim tmpStream As FileStream
        Dim formatter As New XmlSerializer(GlobeNodes.GetType)
        tmpStream = File.Open(fName, FileMode.Open)
        Try
            GlobeNodes = CType(formatter.Deserialize(tmpStream), sNode())
        Finally
            tmpStream.Close()
        End Try
        showNodes(TV)
    End Sub
    Private Sub showNodes(ByVal TV As TreeView)
        Dim trvNode As TreeNode = Nothing
        Dim previousLevel As Integer = 0
        ' Stops at Length - 2 to leave out the empty slot that CreateList leaves after the last
        ' record. A saved root with two children gives a length of 4 and reads indexes 0 to 2.
        For i As Integer = 0 To GlobeNodes.Length - 2
            Dim curNodeObj As sNode = GlobeNodes(i)
            If curNodeObj.level = previousLevel Then
                If trvNode Is Nothing Then
                    trvNode = TV.Nodes.Add(curNodeObj.node.ToString)
                Else
                    trvNode = trvNode.Parent.Nodes.Add(curNodeObj.node.ToString())
                End If
            ElseIf curNodeObj.level > previousLevel Then
                trvNode = trvNode.Nodes.Add(curNodeObj.node.ToString)
                previousLevel = curNodeObj.level
            Else
                While (curNodeObj.level <= previousLevel)
                    trvNode = trvNode.Parent
                    previousLevel = previousLevel - 1
                End While
                trvNode = trvNode.Nodes.Add(curNodeObj.node.ToString)
                previousLevel = curNodeObj.level
            End If
            TV.ExpandAll()
            Application.DoEvents()
        Next i
    End Sub

    Private Sub CreateList(ByVal node As TreeNode)
        Static index As Integer
        Static level As Integer = 0
        ' Only the root is walked at level 0: each save fills the array from its start.
        If level = 0 Then index = 0
        Dim objNode As New sNode
        Application.DoEvents()
        objNode.level = level
        objNode.node = node.Text
        ' Grows by ten slots only when the next write would run off the end. Each return trims the
        ' array to index + 1 slots, so the following write fills that last slot and the one after
        ' it triggers growth.
        If GlobeNodes.Length = index Then
            ReDim Preserve GlobeNodes(GlobeNodes.Length + 9)
        End If
        GlobeNodes(index) = objNode
        index = index + 1
        If node.Nodes.Count > 0 Then
            level = level + 1
            For Each child As TreeNode In node.Nodes
                CreateList(child)
            Next
            level = level - 1
        End If
        ' Trims to index + 1 slots, leaving one empty slot after the last node. A root with
        ' two children ends with index 3 and a length of 4; a lone root with index 1 and a length of 2.
        ReDim Preserve GlobeNodes(index)
    End Sub
    Public Sub SaveNodes(ByVal RootNode As TreeNode, ByVal fName As String)
        ' create an array of the treeview nodes
        CreateList(RootNode)
        Dim tmpStream As StreamWriter
        Dim formatter As New XmlSerializer(GlobeNodes.GetType)
        tmpStream = New StreamWriter(fName)
        formatter.Serialize(tmpStream.BaseStream, GlobeNodes)
        tmpStream.Close()
    End Sub
End Class
End Namespace
