Imports Selrazo.Windows.Forms


Namespace Formes.Tableaux


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyStatDesc
 Inherits System.Windows.Forms.UserControl

    'UserControl1 remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
  Friend WithEvents LVAL As Windows.Forms.ListView
  Friend WithEvents Button1 As Windows.Forms.Button
  Friend WithEvents Prefix As Windows.Forms.TextBox
  Friend WithEvents Label3 As System.Windows.Forms.Label

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyStatDesc))
    Me.Label1 = New System.Windows.Forms.Label()
    Me.LQ = New Windows.Forms.TextBox()
    Me.Q = New System.Windows.Forms.RadioButton()
    Me.KURT = New System.Windows.Forms.RadioButton()
    Me.SKEW = New System.Windows.Forms.RadioButton()
    Me.MAX = New System.Windows.Forms.RadioButton()
    Me.MIN = New System.Windows.Forms.RadioButton()
    Me.V = New System.Windows.Forms.RadioButton()
    Me.ET = New System.Windows.Forms.RadioButton()
    Me.MEAN = New System.Windows.Forms.RadioButton()
    Me.SUM = New System.Windows.Forms.RadioButton()
    Me.N = New System.Windows.Forms.RadioButton()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.AddValeur = New Selrazo.Windows.Forms.Button(Me.components)
    Me.AddID = New Selrazo.Windows.Forms.Button(Me.components)
    Me.TID = New Windows.Forms.TextBox()
    Me.ListVar = New Windows.Forms.ListView()
    Me.LVAL = New Windows.Forms.ListView()
    Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Prefix = New Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(328, 184)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(88, 32)
    Me.Label1.TabIndex = 144
    Me.Label1.Text = "Quantile.       Ex: 5 ou 25 ou 95"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'LQ
    '
    Me.LQ.BackColor = System.Drawing.Color.White
    Me.LQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LQ.ForeColor = System.Drawing.SystemColors.WindowText
    Me.LQ.Lines = New String(-1) {}
    Me.LQ.Location = New System.Drawing.Point(416, 184)
    Me.LQ.Name = "LQ"
    Me.LQ.Size = New System.Drawing.Size(128, 20)
    Me.LQ.TabIndex = 143
    '
    'Q
    '
    Me.Q.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Q.Location = New System.Drawing.Point(424, 160)
    Me.Q.Name = "Q"
    Me.Q.Size = New System.Drawing.Size(128, 16)
    Me.Q.TabIndex = 142
    Me.Q.Text = "Quantiles"
    '
    'KURT
    '
    Me.KURT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.KURT.Location = New System.Drawing.Point(424, 136)
    Me.KURT.Name = "KURT"
    Me.KURT.Size = New System.Drawing.Size(128, 16)
    Me.KURT.TabIndex = 141
    Me.KURT.Text = "Kurtosis"
    '
    'SKEW
    '
    Me.SKEW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.SKEW.Location = New System.Drawing.Point(424, 112)
    Me.SKEW.Name = "SKEW"
    Me.SKEW.Size = New System.Drawing.Size(128, 16)
    Me.SKEW.TabIndex = 140
    Me.SKEW.Text = "Skewness"
    '
    'MAX
    '
    Me.MAX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MAX.Location = New System.Drawing.Point(424, 88)
    Me.MAX.Name = "MAX"
    Me.MAX.Size = New System.Drawing.Size(128, 16)
    Me.MAX.TabIndex = 139
    Me.MAX.Text = "Maximum"
    '
    'MIN
    '
    Me.MIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MIN.Location = New System.Drawing.Point(424, 64)
    Me.MIN.Name = "MIN"
    Me.MIN.Size = New System.Drawing.Size(128, 16)
    Me.MIN.TabIndex = 138
    Me.MIN.Text = "Minimum"
    '
    'V
    '
    Me.V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.V.Location = New System.Drawing.Point(288, 160)
    Me.V.Name = "V"
    Me.V.Size = New System.Drawing.Size(128, 16)
    Me.V.TabIndex = 137
    Me.V.Text = "Variance"
    '
    'ET
    '
    Me.ET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ET.Location = New System.Drawing.Point(288, 136)
    Me.ET.Name = "ET"
    Me.ET.Size = New System.Drawing.Size(128, 16)
    Me.ET.TabIndex = 136
    Me.ET.Text = "Ecart-type"
    '
    'MEAN
    '
    Me.MEAN.Checked = True
    Me.MEAN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MEAN.Location = New System.Drawing.Point(288, 112)
    Me.MEAN.Name = "MEAN"
    Me.MEAN.Size = New System.Drawing.Size(128, 16)
    Me.MEAN.TabIndex = 135
    Me.MEAN.TabStop = True
    Me.MEAN.Text = "Moyenne"
    '
    'SUM
    '
    Me.SUM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.SUM.Location = New System.Drawing.Point(288, 88)
    Me.SUM.Name = "SUM"
    Me.SUM.Size = New System.Drawing.Size(128, 16)
    Me.SUM.TabIndex = 134
    Me.SUM.Text = "Somme"
    '
    'N
    '
    Me.N.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.N.Location = New System.Drawing.Point(288, 64)
    Me.N.Name = "N"
    Me.N.Size = New System.Drawing.Size(128, 16)
    Me.N.TabIndex = 133
    Me.N.Text = "N"
    '
    'Label2
    '
    Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(256, 8)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(296, 48)
    Me.Label2.TabIndex = 130
    Me.Label2.Text = "Statistiques Descriptives"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'AddValeur
    '
    Me.AddValeur.Back = Nothing
    Me.AddValeur.Bord = Nothing
    Me.AddValeur.ImageString = "Add"
    Me.AddValeur.IsBack = False
    Me.AddValeur.IsBord = False
    Me.AddValeur.IsTexte = False
    Me.AddValeur.Location = New System.Drawing.Point(256, 284)
    Me.AddValeur.Name = "AddValeur"
    Me.AddValeur.Size = New System.Drawing.Size(39, 34)
    Me.AddValeur.TabIndex = 187
    Me.AddValeur.Text = ">"
    Me.AddValeur.Texte = Nothing
    '
    'AddID
    '
    Me.AddID.Back = Nothing
    Me.AddID.Bord = Nothing
    Me.AddID.ImageString = "Identifiants"
    Me.AddID.IsBack = False
    Me.AddID.IsBord = False
    Me.AddID.IsTexte = False
    Me.AddID.Location = New System.Drawing.Point(269, 390)
    Me.AddID.Name = "AddID"
    Me.AddID.Size = New System.Drawing.Size(139, 24)
    Me.AddID.TabIndex = 186
    Me.AddID.Text = "Variable de regrpoupement >"
    Me.AddID.Texte = Nothing
    '
    'TID
    '
    Me.TID.BackColor = System.Drawing.Color.White
    Me.TID.Enabled = False
    Me.TID.ForeColor = System.Drawing.SystemColors.WindowText
    Me.TID.Lines = New String(-1) {}
    Me.TID.Location = New System.Drawing.Point(414, 390)
    Me.TID.Name = "TID"
    Me.TID.Size = New System.Drawing.Size(130, 24)
    Me.TID.TabIndex = 184
    '
    'ListVar
    '
    Me.ListVar.BackColor = System.Drawing.Color.White
    Me.ListVar.Location = New System.Drawing.Point(8, 16)
    Me.ListVar.Name = "ListVar"
    Me.ListVar.Size = New System.Drawing.Size(242, 398)
    Me.ListVar.SmallImageList = Nothing
    Me.ListVar.TabIndex = 183
    Me.ListVar.View = System.Windows.Forms.View.Details
    '
    'LVAL
    '
    Me.LVAL.BackColor = System.Drawing.Color.White
    Me.LVAL.Location = New System.Drawing.Point(301, 267)
    Me.LVAL.Name = "LVAL"
    Me.LVAL.Size = New System.Drawing.Size(243, 117)
    Me.LVAL.SmallImageList = Nothing
    Me.LVAL.TabIndex = 188
    Me.LVAL.View = System.Windows.Forms.View.Details
    '
    'Button1
    '
    Me.Button1.Back = Nothing
    Me.Button1.Bord = Nothing
    Me.Button1.ImageString = "Supprimer"
    Me.Button1.IsBack = False
    Me.Button1.IsBord = False
    Me.Button1.IsTexte = False
    Me.Button1.Location = New System.Drawing.Point(256, 324)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(39, 32)
    Me.Button1.TabIndex = 189
    Me.Button1.Text = "<"
    Me.Button1.Texte = Nothing
    '
    'Prefix
    '
    Me.Prefix.BackColor = System.Drawing.Color.White
    Me.Prefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Prefix.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Prefix.Lines = New String(-1) {}
    Me.Prefix.Location = New System.Drawing.Point(416, 231)
    Me.Prefix.Name = "Prefix"
    Me.Prefix.Size = New System.Drawing.Size(128, 20)
    Me.Prefix.TabIndex = 190
    '
    'Label3
    '
    Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(259, 231)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(149, 30)
    Me.Label3.TabIndex = 191
    Me.Label3.Text = "Préfixe des variables (facultatif)"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'MyStatDesc
    '
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Prefix)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.LVAL)
    Me.Controls.Add(Me.AddValeur)
    Me.Controls.Add(Me.AddID)
    Me.Controls.Add(Me.TID)
    Me.Controls.Add(Me.ListVar)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.LQ)
    Me.Controls.Add(Me.Q)
    Me.Controls.Add(Me.KURT)
    Me.Controls.Add(Me.SKEW)
    Me.Controls.Add(Me.MAX)
    Me.Controls.Add(Me.MIN)
    Me.Controls.Add(Me.V)
    Me.Controls.Add(Me.ET)
    Me.Controls.Add(Me.MEAN)
    Me.Controls.Add(Me.SUM)
    Me.Controls.Add(Me.N)
    Me.Controls.Add(Me.Label2)
    Me.Name = "MyStatDesc"
    Me.Size = New System.Drawing.Size(552, 424)
    Me.ResumeLayout(False)

End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents LQ As Windows.Forms.TextBox
  Friend WithEvents Q As System.Windows.Forms.RadioButton
  Friend WithEvents KURT As System.Windows.Forms.RadioButton
  Friend WithEvents SKEW As System.Windows.Forms.RadioButton
  Friend WithEvents MAX As System.Windows.Forms.RadioButton
  Friend WithEvents MIN As System.Windows.Forms.RadioButton
  Friend WithEvents V As System.Windows.Forms.RadioButton
  Friend WithEvents ET As System.Windows.Forms.RadioButton
  Friend WithEvents MEAN As System.Windows.Forms.RadioButton
  Friend WithEvents SUM As System.Windows.Forms.RadioButton
  Friend WithEvents N As System.Windows.Forms.RadioButton
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents AddValeur As Button
  Friend WithEvents AddID As Button
  Public WithEvents TID As Windows.Forms.TextBox
  Friend WithEvents ListVar As Windows.Forms.ListView
End Class
End Namespace
