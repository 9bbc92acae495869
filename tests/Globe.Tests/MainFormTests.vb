Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports Xunit

Namespace Globe
''' <summary>
''' Drives the main form as a user would. One class, since WinForms wants one thread.
''' </summary>
Public Class MainFormTests

    ''' <summary>
    ''' Looks the button up by name among the form's direct controls and raises its Click as a user
    ''' press would.
    ''' </summary>
    Private Shared Sub Click(ByVal form As MainForm, ByVal button As String)
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    Private Shared Sub Add(ByVal form As MainForm, ByVal text As String, ByVal parent As TreeNode)
        ' Setting the selection first picks which branch of btnAdd_Click places the node, and
        ' Nothing clears the selection.
        CType(form.Controls("trvNodes"), TreeView).SelectedNode = parent
        form.Controls("txtNode").Text = text
        Click(form, "btnAdd")
    End Sub

    ''' <summary>
    ''' Writes each node depth-first as Text(children), so an empty collection gives an empty string
    ''' and both structure and order end up in one comparable value.
    ''' </summary>
    Private Shared Function Dump(ByVal nodes As TreeNodeCollection) As String
        Dim s As String = ""
        For Each n As TreeNode In nodes
            s &= n.Text & "(" & Dump(n.Nodes) & ")"
        Next
        Return s
    End Function

    ' Saves the tree that build makes with one form and loads it into another.
    Private Shared Function RoundTrip(ByVal build As Action(Of MainForm), ByVal save As String, ByVal load As String) As String
        ' GetTempFileName creates an empty file, which both forms then share through txtFile.
        Dim fName As String = Path.GetTempFileName()
        Using source As New MainForm, target As New MainForm
            source.Show()
            build(source)
            source.Controls("txtFile").Text = fName
            Click(source, save)
            ' The second form starts with an empty tree, so whatever it shows after the load came
            ' from the file.
            target.Show()
            target.Controls("txtFile").Text = fName
            Click(target, load)
            Return Dump(CType(target.Controls("trvNodes"), TreeView).Nodes)
        End Using
    End Function

    <Theory>
    <InlineData("btnSave", "btnLoad")>
    <InlineData("btnSaveXml", "btnLoadXml")>
    Public Sub ThreeLevelTreeComesBack(ByVal save As String, ByVal load As String)
        Dim tree As String = RoundTrip(Sub(form)
                                           ' On the empty view Earth becomes the root and Europe,
                                           ' with nothing selected, goes under it. Paris goes
                                           ' under Europe and Asia under Earth, giving
                                           ' Earth(Europe(Paris())Asia()).
                                           Add(form, "Earth", Nothing)
                                           Add(form, "Europe", Nothing)
                                           Dim root As TreeNode = CType(form.Controls("trvNodes"), TreeView).Nodes(0)
                                           Add(form, "Paris", root.Nodes(0))
                                           Add(form, "Asia", root)
                                       End Sub, save, load)
        Assert.Equal("Earth(Europe(Paris())Asia())", tree)
    End Sub

    <Fact>
    Public Sub OneNodeTreeComesBackAsXml()
        Assert.Equal("Earth()", RoundTrip(Sub(form) Add(form, "Earth", Nothing), "btnSaveXml", "btnLoadXml"))
    End Sub

    ' One serializer saves, loads and saves again; a new one must read the tree back once.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ReusedSerializerSavesTheTreeOnce(ByVal xml As Boolean)
        Dim fName As String = Path.GetTempFileName()
        Using tv As New TreeView
            tv.Nodes.Add("Earth").Nodes.Add("Europe")
            ' Declared As Object so the same calls bind late to either serializer class.
            Dim serializer As Object = If(xml, CObj(New XMLNodeSerializer), New NodeSerializer)
            serializer.SaveNodes(tv.Nodes(0), fName)
            serializer.LoadNodes(tv, fName)
            ' This save writes a tree that has already been through one load with this same
            ' instance.
            serializer.SaveNodes(tv.Nodes(0), fName)
            Dim fresh As Object = If(xml, CObj(New XMLNodeSerializer), New NodeSerializer)
            ' The view already holds Earth, so the single Earth the assertion requires means
            ' loading replaces the nodes rather than adding to them, and the second save wrote the
            ' tree only once.
            fresh.LoadNodes(tv, fName)
            Assert.Equal("Earth(Europe())", Dump(tv.Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub SoapFileWithForeignTypeIsRefused()
        Dim fName As String = Path.GetTempFileName()
        Using stream As FileStream = File.Create(fName)
            ' Outside mscorlib: Mono's SoapFormatter asks the binder only for such types.
            Call New SoapFormatter().Serialize(stream, New ArrayList From {New Uri("http://localhost/")})
        End Using
        Using tv As New TreeView
            ' NodeSerializer must refuse the Uri with a SerializationException whose message names
            ' the full type.
            Dim ex = Assert.Throws(Of SerializationException)(Sub() Call New NodeSerializer().LoadNodes(tv, fName))
            Assert.Equal("Unexpected type in node file: System.Uri", ex.Message)
        End Using
    End Sub
End Class
End Namespace
