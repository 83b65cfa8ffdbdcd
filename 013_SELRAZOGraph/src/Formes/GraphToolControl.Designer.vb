Namespace Formes
Partial Class GraphToolControl
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As Selrazo.Windows.Forms.MySplitterHorizontal
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents XpCree As Windows.Forms.XPGroup
    Friend WithEvents XpGraph As Windows.Forms.XPGroup
    Friend WithEvents XpFile As Windows.Forms.XPGroup
    Friend WithEvents XpBar1 As Windows.Forms.XPBar
    Friend WithEvents TreeView1 As Selrazo.Windows.Forms.TreeView
    Friend WithEvents XpObj As Windows.Forms.XPGroup
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphToolControl))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.XpBar1 = New Windows.Forms.XPBar
        Me.XpObj = New Windows.Forms.XPGroup
        Me.XpCree = New Windows.Forms.XPGroup
        Me.XpGraph = New Windows.Forms.XPGroup
        Me.XpFile = New Windows.Forms.XPGroup
        Me.Splitter2 = New Selrazo.Windows.Forms.MySplitterHorizontal
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TreeView1 = New Selrazo.Windows.Forms.TreeView
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.XpBar1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Splitter2)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 568)
        Me.Panel1.TabIndex = 10
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.XpBar1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(184, 424)
        Me.Panel3.TabIndex = 2
        '
        'XpBar1
        '
        Me.XpBar1.Controls.Add(Me.XpFile)
        Me.XpBar1.Controls.Add(Me.XpObj)
        Me.XpBar1.Controls.Add(Me.XpCree)
        Me.XpBar1.Controls.Add(Me.XpGraph)
        Me.XpBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XpBar1.Location = New System.Drawing.Point(0, 0)
        Me.XpBar1.Name = "XpBar1"
        Me.XpBar1.Size = New System.Drawing.Size(184, 424)
        Me.XpBar1.TabIndex = 10
        Me.XpBar1.Text = "XpBar1"
        '
        'XpObj
        '
        Me.XpObj.BackColor = System.Drawing.SystemColors.Control
        Me.XpObj.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Copier", System.Drawing.SystemColors.ActiveCaption, "Copier"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Coller", System.Drawing.SystemColors.ActiveCaption, "Copier"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Supprimer", System.Drawing.SystemColors.ActiveCaption, "Supprimer"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Annuler", System.Drawing.SystemColors.ActiveCaption, "Undo"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Refaire", System.Drawing.SystemColors.ActiveCaption, "Redo"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Propriétés", System.Drawing.SystemColors.ActiveCaption, "Barres3DProprietes"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Source de données", System.Drawing.SystemColors.ActiveCaption, "DatabaseConnect"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Déconnecter la source", System.Drawing.SystemColors.ActiveCaption, "SupprimerDatabaseConnect"))
        Me.XpObj.Items.Add(New Windows.Forms.XPItem("Ajuster à l'objet", System.Drawing.SystemColors.ActiveCaption, "Barres3DRafraichir"))
        Me.XpObj.Location = New System.Drawing.Point(12, 12)
        Me.XpObj.Name = "XpObj"
        Me.XpObj.Size = New System.Drawing.Size(160, 165)
        Me.XpObj.TabIndex = 3
        Me.XpObj.Text = "Objets"
        Me.XpObj.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.XpObj.TitleLeftColor = System.Drawing.Color.White
        Me.XpObj.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        '
        'XpFile
        '
        Me.XpFile.BackColor = System.Drawing.SystemColors.Control
        Me.XpFile.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XpFile.ImageList = Nothing
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Ouvrir", System.Drawing.SystemColors.ActiveCaption, "Barres3D"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Superposer", System.Drawing.SystemColors.ActiveCaption, "Barres3DAdd"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Enregistrer", System.Drawing.SystemColors.ActiveCaption, "Barres3DSave"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Enregistrer sous", System.Drawing.SystemColors.ActiveCaption, "Barres3DSave"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Exporter", System.Drawing.SystemColors.ActiveCaption, "Bitmap"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Configurer l'impression", System.Drawing.SystemColors.ActiveCaption, "Imprimer"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Aperçu avant impression", System.Drawing.SystemColors.ActiveCaption, "Imprimer"))
        Me.XpFile.Items.Add(New Windows.Forms.XPItem("Imprimer", System.Drawing.SystemColors.ActiveCaption, "Barres3DImprimer"))
        Me.XpFile.Location = New System.Drawing.Point(12, 12)
        Me.XpFile.Name = "XpFile"
        Me.XpFile.Size = New System.Drawing.Size(160, 165)
        Me.XpFile.TabIndex = 3
        Me.XpFile.Text = "Fichier"
        Me.XpFile.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.XpFile.TitleLeftColor = System.Drawing.Color.White
        Me.XpFile.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        '
        'XpCree
        '
        Me.XpCree.BackColor = System.Drawing.SystemColors.Control
        Me.XpCree.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XpCree.ImageList = Nothing
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Bâton", System.Drawing.SystemColors.ActiveCaption, "Barres3D"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Grille X", System.Drawing.SystemColors.ActiveCaption, "Grille"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Grille Y", System.Drawing.SystemColors.ActiveCaption, "Grille"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Label", System.Drawing.SystemColors.ActiveCaption, "Etiquettes"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Label X", System.Drawing.SystemColors.ActiveCaption, "LabelsAxe"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Label Y", System.Drawing.SystemColors.ActiveCaption, "LabelsAxe"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Ligne", System.Drawing.SystemColors.ActiveCaption, "Courbe"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Spline", System.Drawing.SystemColors.ActiveCaption, "Spline"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Point", System.Drawing.SystemColors.ActiveCaption, "Points"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Cercle", System.Drawing.SystemColors.ActiveCaption, "Centre"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Slice", System.Drawing.SystemColors.ActiveCaption, "Extrusion"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Pie", System.Drawing.SystemColors.ActiveCaption, "Camembert"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Radar", System.Drawing.SystemColors.ActiveCaption, "Radar"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Titre", System.Drawing.SystemColors.ActiveCaption, "Texte"))
        Me.XpCree.Items.Add(New Windows.Forms.XPItem("Nouveau graph", System.Drawing.SystemColors.ActiveCaption, "Bitmap"))
        Me.XpCree.Location = New System.Drawing.Point(12, 189)
        Me.XpCree.Name = "XpCree"
        Me.XpCree.Ouvert = True
        Me.XpCree.Size = New System.Drawing.Size(160, 26)
        Me.XpCree.TabIndex = 2
        Me.XpCree.Text = "Création"
        Me.XpCree.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.XpCree.TitleLeftColor = System.Drawing.Color.White
        Me.XpCree.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        '
        'XpGraph
        '
        Me.XpGraph.BackColor = System.Drawing.SystemColors.Control
        Me.XpGraph.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XpGraph.ImageList = Nothing
        Me.XpGraph.Location = New System.Drawing.Point(12, 227)
        Me.XpGraph.Name = "XpGraph"
        Me.XpGraph.Size = New System.Drawing.Size(160, 26)
        Me.XpGraph.TabIndex = 1
        Me.XpGraph.Text = "Graphiques"
        Me.XpGraph.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.XpGraph.TitleLeftColor = System.Drawing.Color.White
        Me.XpGraph.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        '
        'Splitter2
        '
        Me.Splitter2.ColorItem = System.Drawing.Color.Black
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 424)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Orientation = Selrazo.Windows.Forms.MySplitterHorizontal.Oriente.Haut
        Me.Splitter2.Size = New System.Drawing.Size(184, 8)
        Me.Splitter2.TabIndex = 1
        Me.Splitter2.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TreeView1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 432)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(184, 136)
        Me.Panel2.TabIndex = 0
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = True
        Me.TreeView1.ImageList = Me.ImageList2
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.SelectedNode = Nothing
        Me.TreeView1.Size = New System.Drawing.Size(184, 136)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'GraphToolControl
        '
        Me.Controls.Add(Me.Panel1)
        Me.Name = "GraphToolControl"
        Me.Size = New System.Drawing.Size(193, 568)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.XpBar1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
