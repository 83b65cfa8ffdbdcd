<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabSQL
    Inherits System.Windows.Forms.UserControl

    'UserControl1 remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelID As System.Windows.Forms.Label
    Friend WithEvents LabelPWD As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Pilote As System.Windows.Forms.ComboBox
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Liste As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As ImageList
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Public WithEvents TabName As Label
    Public WithEvents Base As Selrazo.Windows.Forms.TextBox
    Public WithEvents ID As Selrazo.Windows.Forms.TextBox
    Public WithEvents PWD As Selrazo.Windows.Forms.TextBox
    Public WithEvents ConnStr As Selrazo.Windows.Forms.TextBox
    Public WithEvents Serveur As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LabelConnexion As Label
    Friend WithEvents labelServeur As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Public WithEvents Sel As Selrazo.Windows.Forms.TextBox
    Public WithEvents From As Selrazo.Windows.Forms.TextBox
    Public WithEvents Where As Selrazo.Windows.Forms.TextBox
    Public WithEvents Having As Selrazo.Windows.Forms.TextBox
    Public WithEvents GroupBy As Selrazo.Windows.Forms.TextBox
    Public WithEvents OrderBy As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Public WithEvents TableSELRAZO As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents HDR As CheckBox
    Friend WithEvents Aide As Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabSQL))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelID = New System.Windows.Forms.Label()
        Me.LabelPWD = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Pilote = New System.Windows.Forms.ComboBox()
        Me.Info = New System.Windows.Forms.Label()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabName = New System.Windows.Forms.Label()
        Me.LabelConnexion = New System.Windows.Forms.Label()
        Me.labelServeur = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Aide = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TableSELRAZO = New Selrazo.Windows.Forms.TextBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.OrderBy = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBy = New Selrazo.Windows.Forms.TextBox()
        Me.Having = New Selrazo.Windows.Forms.TextBox()
        Me.Where = New Selrazo.Windows.Forms.TextBox()
        Me.From = New Selrazo.Windows.Forms.TextBox()
        Me.Sel = New Selrazo.Windows.Forms.TextBox()
        Me.ConnStr = New Selrazo.Windows.Forms.TextBox()
        Me.Serveur = New Selrazo.Windows.Forms.TextBox()
        Me.PWD = New Selrazo.Windows.Forms.TextBox()
        Me.ID = New Selrazo.Windows.Forms.TextBox()
        Me.Base = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.Liste = New Selrazo.Windows.Forms.ListView()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.HDR = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'LabelID
        '
        resources.ApplyResources(Me.LabelID, "LabelID")
        Me.LabelID.Name = "LabelID"
        '
        'LabelPWD
        '
        resources.ApplyResources(Me.LabelPWD, "LabelPWD")
        Me.LabelPWD.Name = "LabelPWD"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Pilote
        '
        resources.ApplyResources(Me.Pilote, "Pilote")
        Me.Pilote.Items.AddRange(New Object() {resources.GetString("Pilote.Items"), resources.GetString("Pilote.Items1"), resources.GetString("Pilote.Items2"), resources.GetString("Pilote.Items3")})
        Me.Pilote.Name = "Pilote"
        '
        'Info
        '
        resources.ApplyResources(Me.Info, "Info")
        Me.Info.Name = "Info"
        '
        'IL1
        '
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        Me.IL1.Images.SetKeyName(0, "")
        Me.IL1.Images.SetKeyName(1, "")
        Me.IL1.Images.SetKeyName(2, "")
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TabName
        '
        resources.ApplyResources(Me.TabName, "TabName")
        Me.TabName.Name = "TabName"
        '
        'LabelConnexion
        '
        resources.ApplyResources(Me.LabelConnexion, "LabelConnexion")
        Me.LabelConnexion.Name = "LabelConnexion"
        '
        'labelServeur
        '
        resources.ApplyResources(Me.labelServeur, "labelServeur")
        Me.labelServeur.Name = "labelServeur"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label14.Name = "Label14"
        '
        'Aide
        '
        Me.Aide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Aide, "Aide")
        Me.Aide.Name = "Aide"
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        resources.ApplyResources(Me.Button5, "Button5")
        Me.Button5.IconFile = ""
        Me.Button5.ImageString = "Dossier"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Name = "Button5"
        Me.Button5.Texte = Nothing
        '
        'TableSELRAZO
        '
        Me.TableSELRAZO.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TableSELRAZO, "TableSELRAZO")
        Me.TableSELRAZO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TableSELRAZO.Lines = New String(-1) {}
        Me.TableSELRAZO.Name = "TableSELRAZO"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.IconFile = ""
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Name = "Button2"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.IconFile = ""
        Me.Button1.ImageString = ""
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Name = "Button1"
        Me.Button1.Texte = Nothing
        '
        'OrderBy
        '
        Me.OrderBy.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.OrderBy, "OrderBy")
        Me.OrderBy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OrderBy.Lines = New String(-1) {}
        Me.OrderBy.Name = "OrderBy"
        '
        'GroupBy
        '
        Me.GroupBy.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupBy, "GroupBy")
        Me.GroupBy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GroupBy.Lines = New String(-1) {}
        Me.GroupBy.Name = "GroupBy"
        '
        'Having
        '
        Me.Having.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Having, "Having")
        Me.Having.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Having.Lines = New String(-1) {}
        Me.Having.Name = "Having"
        '
        'Where
        '
        Me.Where.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Where, "Where")
        Me.Where.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Where.Lines = New String(-1) {}
        Me.Where.Name = "Where"
        '
        'From
        '
        Me.From.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.From, "From")
        Me.From.ForeColor = System.Drawing.SystemColors.WindowText
        Me.From.Lines = New String(-1) {}
        Me.From.Name = "From"
        '
        'Sel
        '
        Me.Sel.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Sel, "Sel")
        Me.Sel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sel.Lines = New String(-1) {}
        Me.Sel.Name = "Sel"
        '
        'ConnStr
        '
        Me.ConnStr.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ConnStr, "ConnStr")
        Me.ConnStr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ConnStr.Lines = New String(-1) {}
        Me.ConnStr.Name = "ConnStr"
        '
        'Serveur
        '
        Me.Serveur.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Serveur, "Serveur")
        Me.Serveur.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Serveur.Lines = New String(-1) {}
        Me.Serveur.Name = "Serveur"
        '
        'PWD
        '
        Me.PWD.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PWD, "PWD")
        Me.PWD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PWD.Lines = New String(-1) {}
        Me.PWD.Name = "PWD"
        '
        'ID
        '
        Me.ID.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ID, "ID")
        Me.ID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ID.Lines = New String(-1) {}
        Me.ID.Name = "ID"
        '
        'Base
        '
        Me.Base.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Base, "Base")
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Name = "Base"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.IconFile = ""
        Me.Button4.ImageString = "Dossier"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Name = "Button4"
        Me.Button4.Texte = Nothing
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ListVar, "ListVar")
        Me.ListVar.Name = "ListVar"
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'Liste
        '
        Me.Liste.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Liste, "Liste")
        Me.Liste.Name = "Liste"
        Me.Liste.SmallImageList = Me.IL1
        Me.Liste.View = System.Windows.Forms.View.Details
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.IconFile = ""
        Me.Button3.ImageString = "Database"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Name = "Button3"
        Me.Button3.Texte = Nothing
        '
        'HDR
        '
        Me.HDR.Checked = True
        Me.HDR.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.HDR, "HDR")
        Me.HDR.Name = "HDR"
        '
        'TabSQL
        '
        Me.Controls.Add(Me.HDR)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Aide)
        Me.Controls.Add(Me.TableSELRAZO)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.OrderBy)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.GroupBy)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Having)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Where)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.From)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Sel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ConnStr)
        Me.Controls.Add(Me.Serveur)
        Me.Controls.Add(Me.LabelConnexion)
        Me.Controls.Add(Me.labelServeur)
        Me.Controls.Add(Me.PWD)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.Base)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TabName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ListVar)
        Me.Controls.Add(Me.Liste)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Pilote)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.LabelPWD)
        Me.Controls.Add(Me.LabelID)
        Me.Controls.Add(Me.Label6)
        Me.Name = "TabSQL"
        resources.ApplyResources(Me, "$this")
        Me.ResumeLayout(False)

    End Sub

End Class
