Imports System.ComponentModel
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data.AjouterVariable
Imports Selrazo.Windows.Forms

Partial Class MMTAjouter
  Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

      Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
          If disposing Then
              If Not (Me.components Is Nothing) Then
                  Me.components.Dispose()
              End If
          End If
          MyBase.Dispose(disposing)
      End Sub
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
  Friend WithEvents LabRequise As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents AddSuppr As Selrazo.Windows.Forms.Button
  Friend WithEvents DelSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents LAdd As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList

  <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTAjouter))
        Me.LAdd = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.LabRequise = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DelSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'LAdd
        '
        Me.LAdd.BackColor = System.Drawing.Color.White
        Me.LAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LAdd.Location = New System.Drawing.Point(248, 80)
        Me.LAdd.Name = "LAdd"
        Me.LAdd.Size = New System.Drawing.Size(200, 224)
        Me.LAdd.SmallImageList = Me.IL1
        Me.LAdd.TabIndex = 180
        Me.LAdd.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL1.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(32, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(368, 24)
        Me.Label2.TabIndex = 179
        Me.Label2.Text = "Ajouter des variables"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListVar.Location = New System.Drawing.Point(8, 80)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 256)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 178
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'LabRequise
        '
        Me.LabRequise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabRequise.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabRequise.Location = New System.Drawing.Point(8, 40)
        Me.LabRequise.Name = "LabRequise"
        Me.LabRequise.Size = New System.Drawing.Size(216, 40)
        Me.LabRequise.TabIndex = 181
        Me.LabRequise.Text = "Liste des variables disponibles dans la table"
        Me.LabRequise.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(245, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 40)
        Me.Label1.TabIndex = 182
        Me.Label1.Text = "Liste des variables ajoutées"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AddSuppr
        '
        Me.AddSuppr.Back = Nothing
        Me.AddSuppr.Bord = Nothing
        Me.AddSuppr.IconFile = ""
        Me.AddSuppr.Image = CType(resources.GetObject("AddSuppr.Image"), System.Drawing.Image)
        Me.AddSuppr.ImageString = "Add"
        Me.AddSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.AddSuppr.IsBack = False
        Me.AddSuppr.IsBord = False
        Me.AddSuppr.IsTexte = False
        Me.AddSuppr.Location = New System.Drawing.Point(248, 312)
        Me.AddSuppr.Name = "AddSuppr"
        Me.AddSuppr.Size = New System.Drawing.Size(96, 24)
        Me.AddSuppr.TabIndex = 183
        Me.AddSuppr.Text = "Ajouter"
        Me.AddSuppr.Texte = Nothing
        '
        'DelSuppr
        '
        Me.DelSuppr.Back = Nothing
        Me.DelSuppr.Bord = Nothing
        Me.DelSuppr.IconFile = ""
        Me.DelSuppr.Image = CType(resources.GetObject("DelSuppr.Image"), System.Drawing.Image)
        Me.DelSuppr.ImageString = "Supprimer"
        Me.DelSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DelSuppr.IsBack = False
        Me.DelSuppr.IsBord = False
        Me.DelSuppr.IsTexte = False
        Me.DelSuppr.Location = New System.Drawing.Point(352, 312)
        Me.DelSuppr.Name = "DelSuppr"
        Me.DelSuppr.Size = New System.Drawing.Size(96, 24)
        Me.DelSuppr.TabIndex = 184
        Me.DelSuppr.Text = "Supprimer"
        Me.DelSuppr.Texte = Nothing
        '
        'MMTAjouter
        '
        Me.Controls.Add(Me.DelSuppr)
        Me.Controls.Add(Me.AddSuppr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabRequise)
        Me.Controls.Add(Me.LAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTAjouter"
        Me.Size = New System.Drawing.Size(464, 344)
        Me.ResumeLayout(False)

    End Sub

End Class
