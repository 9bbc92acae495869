' Saves a TreeNode subtree to a SOAP file as a flat, depth-first list of text-and-depth records,
' and rebuilds a TreeView from such a file. SaveNodes fills the shared GlobeNodes list through the
' recursive CreateList and then serializes it. LoadNodes deserializes into the same list through a
' type-restricting binder. It then hands the list to showNodes, which turns the depth numbers back
' into parent-child links.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization

Namespace Globe
Public Class NodeSerializer
    Private GlobeNodes As New ArrayList

    <Serializable()> _
    Public Class sNode
        Public node As String
        Public level As Integer
    End Class

    Private NotInheritable Class NodeListBinder
        Inherits SerializationBinder
        Private Shared ReadOnly KnownTypes() As Type = {GetType(ArrayList), GetType(sNode), GetType(Object()), GetType(String), GetType(Integer)}

        ''' <summary>
        ''' Resolves each type named in the stream by its full name alone, ignoring the assembly.
        ''' Any name outside KnownTypes throws, so a file holding other types fails to load.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            For Each t As Type In KnownTypes
                If t.FullName = typeName Then Return t
            Next
            Throw New SerializationException("Unexpected type in node file: " & typeName)
        End Function
    End Class

    Public Sub LoadNodes(ByVal TV As TreeView, ByVal fName As String)
        TV.Nodes.Clear()
        Dim tmpStream As FileStream
        Dim formatter As New SoapFormatter
        formatter.Binder = New NodeListBinder()
        tmpStream = File.Open(fName, FileMode.Open)
        Try
            GlobeNodes = CType(formatter.Deserialize(tmpStream), ArrayList)
        Finally
            tmpStream.Close()
        End Try
        showNodes(TV)
    End Sub

    Private Sub showNodes(ByVal TV As TreeView)
        Dim trvNode As TreeNode = Nothing
        Dim previousLevel As Integer = 0
        For i As Integer = 0 To GlobeNodes.Count - 1
            Dim curNodeObj As sNode = CType(GlobeNodes(i), sNode)
            ' The change in depth decides placement. The same depth makes a sibling of the last
            ' node, or a root for the first record, and a deeper level makes a child of it. A
            ' shallower level climbs up first: for depths 0,1,2,1 the last record climbs twice to
            ' the root, then is added as its child.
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
        ' This static depth counter is shared by every recursive call. It rises before the
        ' children are walked and falls after them, so each record gets its depth below the saved
        ' root, which is 0.
        Static level As Integer = 0
        Dim objNode As New sNode
        Application.DoEvents()
        objNode.level = level
        objNode.node = node.Text
        GlobeNodes.Add(objNode)
        If node.Nodes.Count > 0 Then
            level = level + 1
            For Each child As TreeNode In node.Nodes
                CreateList(child)
            Next
            level = level - 1
        End If
    End Sub

    Public Sub SaveNodes(ByVal RootNode As TreeNode, ByVal fName As String)
        ' create an array of the treeview nodes
        GlobeNodes.Clear()
        ' Walks the subtree in pre-order, so each parent's record comes before all of its
        ' descendants, as showNodes expects.
        CreateList(RootNode)
        Dim tmpStream As StreamWriter
        Dim formatter As New SoapFormatter
        tmpStream = New StreamWriter(fName)
        formatter.Serialize(tmpStream.BaseStream, GlobeNodes)
        tmpStream.Close()
    End Sub

End Class
End Namespace
