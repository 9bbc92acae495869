Namespace Globe
''' <summary>
''' Builds a tree with Add and saves it to, or loads it from, the named file as SOAP or XML.
''' Each click takes a new serializer.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Only the first Add into an empty view makes a root. Every later node goes under the selected
    ''' node, or under the first root when nothing is selected, so the view keeps a single root.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        If trvNodes.Nodes.Count = 0 Then
            trvNodes.Nodes.Add(txtNode.Text)
        ElseIf trvNodes.SelectedNode Is Nothing Then
            trvNodes.Nodes(0).Nodes.Add(txtNode.Text)
        Else
            trvNodes.SelectedNode.Nodes.Add(txtNode.Text)
        End If
        ' Expanding everything keeps each new child visible, even under a parent that was
        ' collapsed.
        trvNodes.ExpandAll()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim serializer As New NodeSerializer
        ' Only Nodes(0) is passed, and it holds the whole tree because Add keeps a single root.
        ' The view must hold at least one node here.
        serializer.SaveNodes(trvNodes.Nodes(0), txtFile.Text)
    End Sub

    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        Try
            Dim serializer As New NodeSerializer
            serializer.LoadNodes(trvNodes, txtFile.Text)
        Catch ex As Exception
            ' Load failures, such as a missing file or a refused type, are shown in a box
            ' captioned with the form's title instead of escaping the handler.
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

    Private Sub btnSaveXml_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveXml.Click
        Dim serializer As New XMLNodeSerializer
        ' This follows the same single-root rule as the SOAP save; only the serializer class
        ' differs.
        serializer.SaveNodes(trvNodes.Nodes(0), txtFile.Text)
    End Sub

    Private Sub btnLoadXml_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoadXml.Click
        Try
            Dim serializer As New XMLNodeSerializer
            serializer.LoadNodes(trvNodes, txtFile.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub
End Class
End Namespace
