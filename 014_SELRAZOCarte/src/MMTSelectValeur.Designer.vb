Partial Class MMTSelectValeur
    Inherits System.Windows.Forms.UserControl

    'Le contrôle remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Public WithEvents TID As Selrazo.Windows.Forms.TextBox
    Public WithEvents TVAL As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddID As Selrazo.Windows.Forms.Button
    Friend WithEvents AddValeur As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTSelectValeur))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TID = New Selrazo.Windows.Forms.TextBox()
        Me.TVAL = New Selrazo.Windows.Forms.TextBox()
        Me.AddID = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddValeur = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(512, 32)
        Me.Label2.TabIndex = 172
        Me.Label2.Text = "Sélectionner les variables ID et VALEUR"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(16, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 280)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 169
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'TID
        '
        Me.TID.BackColor = System.Drawing.Color.White
        Me.TID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TID.Lines = New String(-1) {}
        Me.TID.Location = New System.Drawing.Point(376, 256)
        Me.TID.Name = "TID"
        Me.TID.Size = New System.Drawing.Size(120, 24)
        Me.TID.TabIndex = 179
        '
        'TVAL
        '
        Me.TVAL.BackColor = System.Drawing.Color.White
        Me.TVAL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TVAL.Lines = New String(-1) {}
        Me.TVAL.Location = New System.Drawing.Point(376, 288)
        Me.TVAL.Name = "TVAL"
        Me.TVAL.Size = New System.Drawing.Size(120, 24)
        Me.TVAL.TabIndex = 180
        '
        'AddID
        '
        Me.AddID.Image = CType(resources.GetObject("AddID.Image"), System.Drawing.Image)
        Me.AddID.ImageString = "Identifiants"
        Me.AddID.Location = New System.Drawing.Point(248, 256)
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(120, 24)
        Me.AddID.TabIndex = 181
        Me.AddID.Text = "Variable ID >"
        '
        'AddValeur
        '
        Me.AddValeur.Location = New System.Drawing.Point(248, 288)
        Me.AddValeur.Name = "AddValeur"
        Me.AddValeur.Size = New System.Drawing.Size(120, 24)
        Me.AddValeur.TabIndex = 182
        Me.AddValeur.Text = "Variable Valeur >"
        '
        'Info
        '
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(0, 336)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(512, 40)
        Me.Info.TabIndex = 184
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(256, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 80)
        Me.Label1.TabIndex = 185
        Me.Label1.Text = "La variable ID (identifiant) doit correspondre à la variable définie comme identi" & _
    "fiant (icône en forme de clé dans l'éditeur de données) de votre fond de carte, " & _
    "groupe de points, de réseaux ou de polygônes."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(256, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 80)
        Me.Label3.TabIndex = 186
        Me.Label3.Text = "La variable VALEUR est facultative, c'est elle qui sera importé directement comme" & _
    " variable d'analyse. Vous pourrez changer de variable d'analyse par la suite via" & _
    " le menu 'Valeurs'"
        '
        'MMTSelectValeur
        '
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.AddValeur)
        Me.Controls.Add(Me.AddID)
        Me.Controls.Add(Me.TVAL)
        Me.Controls.Add(Me.TID)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTSelectValeur"
        Me.Size = New System.Drawing.Size(512, 376)
        Me.ResumeLayout(False)

    End Sub

End Class
