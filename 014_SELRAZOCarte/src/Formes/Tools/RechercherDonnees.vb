' Tool window that searches the selected layer's table and scrolls the data control to the
' matching rows. It searches either by one variable compared with a value or by a typed
' expression. SetCouche loads the layer's table and variable list; it runs on load and can be
' called again later. In expression mode, the first click with a new expression runs the query and
' keeps the matching rows in ArrayMulti, and later clicks with the same expression step through
' them using iDeb. oldSynt is cleared whenever the expression, the mode or the layer changes, so
' the next click queries again. The window's position and visibility are saved to the
' configuration when it moves or closes.
#Region "Imports"

Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Config
Imports System.ComponentModel
Imports Selrazo.Windows.Forms
#End Region
Namespace Formes.Tools
	Public Class RechercherDonnees
#Region "Déclarations"
		Private IDC As IDonneesControl
		Private Vs As MyVariables
		''' <summary>
		''' 1-based position in ArrayMulti of the next match to show; it is reset to 1 by SetCouche
		''' and after each new query.
		''' </summary>
		Private iDeb As Integer
		Private Ta As MyTable
		Dim ArrayMulti As New ArrayList
		''' <summary>
		''' Expression that produced ArrayMulti; an empty value makes the next search rerun the
		''' query.
		''' </summary>
		Dim oldSynt As String
		Private ShowData As Boolean = True
		Private mCouche As Couches.MyCoucheFactory
#End Region
#Region "Constructeur"
		Public Sub New(ByVal CC As CartesControl, ByVal IsModal As Boolean, ByVal ShowData As Boolean)
			MyBase.New()
			InitializeComponent()
			CarteControl = CC
			mCouche = CC.GetCoucheFactorySelected()
			Me.ShowData = ShowData
			IDC = CC.mDC
			Vs = mCouche.TableSELRAZO.VariablesAttributs
			Ta = mCouche.TableSELRAZO
			Key = ToolWindowEnum.RechercheDonnees
			' A non-modal window stays on top and is owned by the application form.
			If Not IsModal Then
				Me.TopMost = True 'RechercheDonnees
				Me.Owner = CC.AppliForm
			End If
		End Sub 'New
#End Region
#Region "Chargement des données"
		Private Sub Rechercher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			Me.SetCouche()
			IsLock = False
		End Sub
#End Region
#Region "SetCouche"
		Public Sub SetCouche()
			mCouche = CarteControl.GetCoucheFactorySelected()
			' With no layer selected, the previous table and variables stay in place.
			If mCouche Is Nothing Then
			Else
				Vs = mCouche.TableSELRAZO.VariablesAttributs
				Ta = mCouche.TableSELRAZO
				GroupBox2.Visible = Multi.Checked
				GroupBox1.Visible = Not Multi.Checked
				oldSynt = ""
				iDeb = 1
				ChargeListe()
			End If
		End Sub
#End Region
#Region "Charge liste"
		Private Sub ChargeListe()
			Variables.Items.Clear()
			For i As Int32 = 0 To Vs.Count - 1
				Variables.Items.Add(Vs.Item(i).Nom)
			Next
			If Vs.Count > 0 Then Variables.Text = Vs.Item(0).Nom
		End Sub
#End Region
#Region "Recherche"
		Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
			If Multi.Checked Then
				If Not Syntaxe.Text = "" Then
					If oldSynt = Syntaxe.Text Then
						If ArrayMulti.Count > 0 Then
							' A repeat click scrolls to entry iDeb and then steps. With 3 matches
							' going down and iDeb = 3, it shows the third match, iDeb becomes 4
							' and wraps to 1; if the user confirms, the recursive call shows the
							' first. Going up, iDeb = 1 wraps to 3 the same way.
							IDC.VerticalScroll.Value = ArrayMulti.Item(iDeb - 1) + 1
							If Bas.Checked Then
								iDeb += 1
								If iDeb > ArrayMulti.Count Then
									iDeb = 1
									If LANGMESSAGES.GetOkCancel("Data.14") = DialogResult.OK Then
										Button1_Click(sender, e)
									End If
								End If
							Else
								iDeb -= 1
								If iDeb = 0 Then
									iDeb = ArrayMulti.Count
									If LANGMESSAGES.GetOkCancel("Data.15") = DialogResult.OK Then
										Button1_Click(sender, e)
									End If
								End If
							End If
						End If
					Else
						ArrayMulti = mCouche.Where(MyEditeurFonctions.NettoyeSyntaxe(Syntaxe.Text, False), ShowData)
						oldSynt = Syntaxe.Text
						If ArrayMulti.Count > 0 Then
							IDC.VerticalScroll.Value = ArrayMulti.Item(0) + 1
							iDeb = 1
							' Button4 is shown only when ShowData is off, so the selected rows can
							' be opened on demand.
							If Not ShowData Then Button4.Visible = True
						Else
							LANGMESSAGES.GetAvertissement("Data.27")
							Button4.Visible = False
						End If
					End If
				End If
			Else
				' le champs de valeur n'est pas vide
				If Not Valeur.Text = "" Then
					'recherche dans la table la ligne qui répond au critère
					ArrayMulti = mCouche.Where(Variables.Text, Valeur.Text, CaseSensitive.Checked, Not MotEntier.Checked, ShowData)
					' Si aucune ligne retournée
					If ArrayMulti.Count = 0 Then
						'message à l'utilisateur
						LANGMESSAGES.GetAvertissement("Data.27")
						Button4.Visible = False
					Else
						If Not ShowData Then Button4.Visible = True
					End If
				End If
			End If
		End Sub
		Private Sub Syntaxe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.TextChanged
			oldSynt = ""
		End Sub

		Private Sub Multi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Multi.CheckedChanged
			oldSynt = ""
			GroupBox2.Visible = Multi.Checked
			GroupBox1.Visible = Not Multi.Checked
			GroupBox1.Location = New Point(3, 3)
			GroupBox2.Location = New Point(3, 3)
		End Sub

		Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
			Dim frm As New AssistPHRASE(Vs)
			If frm.ShowDialog = DialogResult.OK Then Syntaxe.Text = frm.GetSyntaxe()
			frm.Close()
			frm.Dispose()
		End Sub

		Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
			If mCouche.SelectedIDs.Count > 0 Then
				If Not mCouche.VisualiserDonneesSelection() Then
					LANGMESSAGES.GetAvertissement("Data.27")
				End If
			End If
		End Sub
#End Region
#Region "On Closing"
		Private Sub RechercheDonnees_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
			Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation = Location
			Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesVisible = False
			Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
			onVisibilityChanged(False, ToolWindowEnum.RechercheDonnees)
			DToolsRechercheDonnees = Nothing
			CarteControl.Focus()
		End Sub
		Public Overrides Sub onMoveEnd()
			' Rechercher_Load clears IsLock, so moves made while it is set are not saved.
			If IsLock Then Exit Sub
			Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation = Location
			Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
		End Sub
#End Region
	End Class
End Namespace
