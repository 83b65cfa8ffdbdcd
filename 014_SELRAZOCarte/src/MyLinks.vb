Imports System.ComponentModel
Imports System.Windows.Forms
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes

Partial Public Class MyLinks

	Private CC As CartesControl

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.SetStyle(ControlStyles.DoubleBuffer, True)
		Me.SetStyle(ControlStyles.UserPaint, True)
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
	End Sub

	''' <summary>
	''' The colour is read from CONFIG at Load rather than in the constructor, so it follows the
	''' configuration at the time the control is first shown.
	''' </summary>
	Private Sub MyLinks_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
	End Sub

	Public Sub Init(ByVal CC As CartesControl)
		Me.CC = CC
	End Sub

End Class
