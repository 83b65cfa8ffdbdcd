<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MyParent
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyParent))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolBarCarte = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolbarPGM = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolbarGRAPH = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolbarDONNEES = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolbarPROJET = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolbarGPS = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolbarDB = New System.Windows.Forms.FlowLayoutPanel()
        Me.BarreFenetre = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolStripFenetre = New Selrazo.Windows.Forms.ToolStrip.MyToolStripFenetre()
        Me.BarreFenetre.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(863, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolBarCarte
        '
        Me.ToolBarCarte.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBarCarte.Location = New System.Drawing.Point(0, 24)
        Me.ToolBarCarte.Name = "ToolBarCarte"
        Me.ToolBarCarte.Size = New System.Drawing.Size(863, 32)
        Me.ToolBarCarte.TabIndex = 1
        Me.ToolBarCarte.Visible = False
        '
        'ToolbarPGM
        '
        Me.ToolbarPGM.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarPGM.Location = New System.Drawing.Point(0, 56)
        Me.ToolbarPGM.Name = "ToolbarPGM"
        Me.ToolbarPGM.Size = New System.Drawing.Size(863, 32)
        Me.ToolbarPGM.TabIndex = 4
        Me.ToolbarPGM.Visible = False
        '
        'ToolbarGRAPH
        '
        Me.ToolbarGRAPH.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarGRAPH.Location = New System.Drawing.Point(0, 88)
        Me.ToolbarGRAPH.Name = "ToolbarGRAPH"
        Me.ToolbarGRAPH.Size = New System.Drawing.Size(863, 32)
        Me.ToolbarGRAPH.TabIndex = 5
        Me.ToolbarGRAPH.Visible = False
        '
        'ToolbarDONNEES
        '
        Me.ToolbarDONNEES.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarDONNEES.Location = New System.Drawing.Point(0, 120)
        Me.ToolbarDONNEES.Name = "ToolbarDONNEES"
        Me.ToolbarDONNEES.Size = New System.Drawing.Size(863, 32)
        Me.ToolbarDONNEES.TabIndex = 6
        Me.ToolbarDONNEES.Visible = False
        '
        'ToolbarPROJET
        '
        Me.ToolbarPROJET.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarPROJET.Location = New System.Drawing.Point(0, 152)
        Me.ToolbarPROJET.Name = "ToolbarPROJET"
        Me.ToolbarPROJET.Size = New System.Drawing.Size(863, 32)
        Me.ToolbarPROJET.TabIndex = 8
        Me.ToolbarPROJET.Visible = False
        '
        'ToolbarGPS
        '
        Me.ToolbarGPS.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarGPS.Location = New System.Drawing.Point(0, 184)
        Me.ToolbarGPS.Name = "ToolbarGPS"
        Me.ToolbarGPS.Size = New System.Drawing.Size(863, 32)
        Me.ToolbarGPS.TabIndex = 9
        Me.ToolbarGPS.Visible = False
        '
        'ToolbarDB
        '
        Me.ToolbarDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarDB.Location = New System.Drawing.Point(0, 216)
        Me.ToolbarDB.Name = "ToolbarDB"
        Me.ToolbarDB.Size = New System.Drawing.Size(863, 32)
        Me.ToolbarDB.TabIndex = 10
        Me.ToolbarDB.Visible = False
        '
        'BarreFenetre
        '
        Me.BarreFenetre.Controls.Add(Me.ToolStripFenetre)
        Me.BarreFenetre.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BarreFenetre.Location = New System.Drawing.Point(0, 475)
        Me.BarreFenetre.Name = "BarreFenetre"
        Me.BarreFenetre.Size = New System.Drawing.Size(863, 27)
        Me.BarreFenetre.TabIndex = 12
        '
        'ToolStripFenetre
        '
        Me.ToolStripFenetre.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripFenetre.Name = "ToolStripFenetre"
        Me.ToolStripFenetre.Size = New System.Drawing.Size(111, 25)
        Me.ToolStripFenetre.TabIndex = 0
        Me.ToolStripFenetre.Text = "ToolStrip1"
        '
        'MyParent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(863, 502)
        Me.Controls.Add(Me.BarreFenetre)
        Me.Controls.Add(Me.ToolbarDB)
        Me.Controls.Add(Me.ToolbarGPS)
        Me.Controls.Add(Me.ToolbarPROJET)
        Me.Controls.Add(Me.ToolbarDONNEES)
        Me.Controls.Add(Me.ToolbarGRAPH)
        Me.Controls.Add(Me.ToolbarPGM)
        Me.Controls.Add(Me.ToolBarCarte)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MyParent"
        Me.Text = "MyParent"
        Me.BarreFenetre.ResumeLayout(False)
        Me.BarreFenetre.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolBarCarte As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PanelExplo As Selrazo.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelBDD As Selrazo.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelJournal As Selrazo.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelProperties As Selrazo.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelEditeurLigne As Selrazo.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelCalque As Selrazo.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents Explo As Cynorel.Formes.Explo
    Friend WithEvents CalquesControl As Selrazo.Carte.Formes.Calques.CalqueControl
    Friend WithEvents ClipBoardControl As Selrazo.Carte.Formes.Calques.ClipBoardControl
    Friend WithEvents GraphToolControl As Selrazo.Graph.Formes.GraphToolControl
    Friend WithEvents GraphCalqueControl As Selrazo.Graph.Formes.GraphCalqueControl
    Friend WithEvents ProjectionsControl As Selrazo.Carte.Formes.Transformations.Geo.ProjectionsControl
    Friend WithEvents TraceInfoControl As Selrazo.Carte.Formes.Transformations.Geo.TraceInfoControl
    Friend WithEvents OutilsProjetControl As Selrazo.Projet.Formes.Controls.MyOutilsControl
    Friend WithEvents SplitterCalque As Selrazo.Windows.Forms.MySplitterHorizontal
    Friend WithEvents ZoomControl As Selrazo.Carte.Formes.Zoom.ZoomControl
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage20 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage21 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage22 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage23 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage24 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage25 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage26 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage27 As System.Windows.Forms.TabPage
    Friend WithEvents St As Selrazo.Windows.Forms.MyProgressStatus
    Friend WithEvents P1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents P2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents P3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents P4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents RT As Selrazo.Editeur.LogControl
    Friend WithEvents PG As System.Windows.Forms.PropertyGrid
    Friend WithEvents PanelDonnees As Selrazo.Windows.Forms.MyDockFormPanelCarteNew
    Friend WithEvents DC As Selrazo.Data.DonneeControl
    Friend WithEvents ED As Selrazo.Data.Formes.MyLigneEditeurCtrl
    Friend WithEvents TreeBDD As Selrazo.Data.Formes.Database.DatabaseExplo
    Friend WithEvents ToolbarPGM As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolbarGRAPH As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolbarDONNEES As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolbarPROJET As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolbarGPS As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolbarDB As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BarreFenetre As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolStripFenetre As Selrazo.Windows.Forms.ToolStrip.MyToolStripFenetre

End Class
