Imports System.ComponentModel
Imports Selrazo.Carte.Base
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Config
Imports Selrazo.Data.Exportation
Imports Selrazo.Carte.Couches
Imports Selrazo.Data
Imports Selrazo.Outils.MAO
Imports Selrazo.Outils
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur

Namespace Formes.Dessin.Polygones
    Partial Public Class DessinPolygonesScinderZones
        Inherits MyToolBoxStyle

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub


        'Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents NumZone As Selrazo.Windows.Forms.MyNumericUpDown
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinPolygonesScinderZones))
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label6 = New System.Windows.Forms.Label()
            Me.NumZone = New Selrazo.Windows.Forms.MyNumericUpDown()
            Me.PanelControls.SuspendLayout()
            CType(Me.NumZone, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Label6)
            Me.PanelControls.Controls.Add(Me.NumZone)
            Me.PanelControls.Controls.Add(Me.Fermer)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Name = "PanelControls"
            Me.PanelControls.Size = New System.Drawing.Size(90, 78)
            '
            'Button2
            '
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "ValiderVert"
            Me.Button2.Location = New System.Drawing.Point(8, 64)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(80, 24)
            Me.Button2.TabIndex = 193
            Me.Button2.Text = "Appliquer"
            '
            'Fermer
            '
            Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
            Me.Fermer.ImageString = "Valider"
            Me.Fermer.Location = New System.Drawing.Point(8, 96)
            Me.Fermer.Name = "Fermer"
            Me.Fermer.Size = New System.Drawing.Size(80, 24)
            Me.Fermer.TabIndex = 194
            Me.Fermer.Text = "Fermer"
            '
            'Label6
            '
            Me.Label6.BackColor = System.Drawing.Color.Transparent
            Me.Label6.Location = New System.Drawing.Point(8, 8)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(72, 24)
            Me.Label6.TabIndex = 206
            Me.Label6.Text = "Numéro de zone"
            Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'NumZone
            '
            Me.NumZone.Location = New System.Drawing.Point(8, 32)
            Me.NumZone.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
            Me.NumZone.Name = "NumZone"
            Me.NumZone.Size = New System.Drawing.Size(80, 20)
            Me.NumZone.TabIndex = 205
            Me.NumZone.Value = New Decimal(New Integer() {0, 0, 0, 0})
            '
            'DessinPolygonesScinderZones
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(90, 128)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = True
            Me.Name = "DessinPolygonesScinderZones"
            Me.Text = "Scinder une zone"
            Me.PanelControls.ResumeLayout(False)
            CType(Me.NumZone, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
