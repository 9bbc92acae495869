Namespace Globe
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.trvNodes = New System.Windows.Forms.TreeView()
        Me.txtNode = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnSaveXml = New System.Windows.Forms.Button()
        Me.btnLoadXml = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.trvNodes.HideSelection = False
        Me.trvNodes.Location = New System.Drawing.Point(12, 12)
        Me.trvNodes.Name = "trvNodes"
        Me.trvNodes.Size = New System.Drawing.Size(260, 300)
        Me.txtNode.Location = New System.Drawing.Point(284, 12)
        Me.txtNode.Name = "txtNode"
        Me.txtNode.Size = New System.Drawing.Size(160, 20)
        Me.btnAdd.Location = New System.Drawing.Point(284, 38)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(160, 23)
        Me.btnAdd.Text = "Add"
        Me.txtFile.Location = New System.Drawing.Point(284, 90)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(160, 20)
        Me.txtFile.Text = "nodes.xml"
        Me.btnSave.Location = New System.Drawing.Point(284, 116)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 23)
        Me.btnSave.Text = "Save"
        Me.btnLoad.Location = New System.Drawing.Point(367, 116)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(77, 23)
        Me.btnLoad.Text = "Load"
        Me.btnSaveXml.Location = New System.Drawing.Point(284, 145)
        Me.btnSaveXml.Name = "btnSaveXml"
        Me.btnSaveXml.Size = New System.Drawing.Size(77, 23)
        Me.btnSaveXml.Text = "Save XML"
        Me.btnLoadXml.Location = New System.Drawing.Point(367, 145)
        Me.btnLoadXml.Name = "btnLoadXml"
        Me.btnLoadXml.Size = New System.Drawing.Size(77, 23)
        Me.btnLoadXml.Text = "Load XML"
        Me.ClientSize = New System.Drawing.Size(456, 324)
        Me.Controls.Add(Me.trvNodes)
        Me.Controls.Add(Me.txtNode)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnSaveXml)
        Me.Controls.Add(Me.btnLoadXml)
        Me.Name = "MainForm"
        Me.Text = "Globe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents trvNodes As System.Windows.Forms.TreeView
    Friend WithEvents txtNode As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnSaveXml As System.Windows.Forms.Button
    Friend WithEvents btnLoadXml As System.Windows.Forms.Button
End Class
End Namespace
