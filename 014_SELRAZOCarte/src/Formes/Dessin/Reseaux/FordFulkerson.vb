' Dialog that computes and shows a maximum flow on a road network layer, with the computation done
' by the MyFordFulkerson object passed to the constructor. On load it fills the capacity-variable
' and node lists from the layer's attribute table and node set, and turns node display on if
' needed. The user then builds origin (Ori) and destination (Dest) lists, picks two numeric
' capacity variables and runs the computation. Highlights on the map control are rebuilt from
' those lists each time they change. Closing through Button2 restores the node display to its
' state before opening.
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Geocodage
Imports System.Math
Imports Selrazo.Carte.Float
Imports Selrazo.Carte.Couches.Reseaux

Namespace Formes.Dessin.Reseaux
    Public Class FordFulkerson

        ''' <summary>
        ''' Map control whose highlight lists (mSelSommets for origins, mSelSommetsDest for
        ''' destinations) and drawing panel P this dialog updates.
        ''' </summary>
        Private mCC As CartesControl

        ''' <summary>
        ''' Holds the node set mSommets, the network layer oRs and the state of the last computation
        ''' (FlagOK, result text).
        ''' </summary>
        Private Ford As Selrazo.Carte.Couches.Reseaux.MyFordFulkerson

        ''' <summary>
        ''' CType throws InvalidCastException when Appliform is not a Form, so callers must pass the
        ''' owning form.
        ''' </summary>
        Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Ford As MyFordFulkerson)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            mCC = CC
            Me.Ford = Ford
            TopMost = True
            Owner = CType(Appliform, Form)
        End Sub

        ''' <summary>
        ''' Records whether node display was on before the dialog opened, so Button2 can put it
        ''' back; stays False when no attribute table exists.
        ''' </summary>
        Dim oldIsSommet As Boolean = False

        Private Sub FordFulkerson_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ExportFlot.Visible = False
            ' Without an attribute table, nothing is filled and the display state is left alone,
            ' but closing still turns node display off because oldIsSommet keeps its False
            ' default.
            If Not Ford.oRs.TableSELRAZO Is Nothing Then
                With Ford.oRs.TableSELRAZO.VariablesAttributs()
                    VariableAversB.Items.Clear()
                    VariableBversA.Items.Clear()
                    Dim Deja As Boolean = False
                    Dim v1 As String = ""
                    Dim v2 As String = ""
                    ' Defaults go to the first numeric variable for A to B and the second for B to
                    ' A; with numeric variables X, Y and Z, A to B gets X and B to A gets Y. With
                    ' a single numeric variable, B to A has no default.
                    For i As Integer = 0 To .Count - 1
                        If MyVariable.IsTypeNumeric(.Item(i).mType) Then
                            If Not Deja Then
                                v1 = .Item(i).Nom
                                Deja = True
                            Else
                                If v2 = "" Then
                                    v2 = .Item(i).Nom
                                End If
                            End If
                            VariableAversB.Items.Add(.Item(i).Nom)
                            VariableBversA.Items.Add(.Item(i).Nom)
                        End If
                    Next i
                    If Not v1 = "" Then
                        VariableAversB.Text = v1
                    End If
                    If Not v2 = "" Then
                        VariableBversA.Text = v2
                    End If
                End With

                NoeudA.Items.Clear()
                NoeudB.Items.Clear()
                For Each oEntry As DictionaryEntry In Ford.mSommets
                    Dim oS As MyFordFulkerson.MySommet = CType(oEntry.Value, MyFordFulkerson.MySommet)
                    NoeudA.Items.Add(oS.Noeud)
                    NoeudB.Items.Add(oS.Noeud)
                Next

                ' Duplicate nodes are highlighted through the origin highlight list so the user
                ' can locate them before computing.
                If Ford.mSommets.HasErreurDoublons Then
                    mCC.mSelSommets = Ford.mSommets.GetDoublons()
                    MsgBox("Le réseau possède des sommets en doublons, il est conseillé de corriger les données (destination, origine) ou bien les coordonnées des points afin d'obtenir des résultats corrects.", MsgBoxStyle.Information, "Flot dans les réseaux")
                End If

                oldIsSommet = Ford.oRs.IsSommet
                ' Flags the layer as being driven by this dialog; Button2 always clears it again.
                Ford.oRs.IsModeFenetreFordFulkerson = True
                ' Node display is forced on only when it was off, so the redraw is skipped when
                ' nothing changed.
                If oldIsSommet = False Then
                    Ford.oRs.IsSommet = True
                    mCC.mCarte.RedrawReseaux(False)
                    mCC.mCarte.RedrawBMPFinal()
                End If

                mCC.P.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Writes the flow into the table only when the last computation succeeded, so an export
        ''' after a failed run or a reset does nothing.
        ''' </summary>
        Private Function ExporterFlot() As Object
            If Ford.FlagOK Then
                Ford.MAJTableSelrazo(mCC)
            End If
        End Function

        ''' <summary>
        ''' Runs the computation on the Ori and Dest lists, not on Noeud1 and Noeud2, and shows the
        ''' result text and export button on success.
        ''' </summary>
        Public Sub AfficheFlots(ByVal Noeud1 As String, ByVal Noeud2 As String, ByVal CapaciteFlotAversB As String, ByVal CapaciteFlotBversA As String)
            ' A result of 0 from IndiceVar becomes -1 and fails the test below, so both variables
            ' must be found before anything else happens.
            Dim IndiceVariableCap1 As Integer = Ford.oRs.TableSELRAZO.IndiceVar(CapaciteFlotAversB) - 1
            Dim IndiceVariableCap2 As Integer = Ford.oRs.TableSELRAZO.IndiceVar(CapaciteFlotBversA) - 1
            If IndiceVariableCap1 > -1 And IndiceVariableCap2 > -1 Then

                Dim oSourcesList As New ArrayList
                Dim oCiblesList As New ArrayList
                ' Highlights are rebuilt from the lists before computing, so the selected nodes
                ' show even when no path is found.
                mCC.mSelSommets.Clear()
                mCC.mSelSommetsDest.Clear()
                For i As Integer = 0 To Ori.Items.Count - 1
                    oSourcesList.Add(Ori.Items(i))
                    mCC.mSelSommets.Add(Ford.mSommets(CStr(Ori.Items(i))).Coordonnees)
                Next
                For i As Integer = 0 To Dest.Items.Count - 1
                    oCiblesList.Add(Dest.Items(i))
                    mCC.mSelSommetsDest.Add(Ford.mSommets(CStr(Dest.Items(i))).Coordonnees)
                Next
                mCC.P.Invalidate()

                ' With an empty origin or destination list the method stops after the highlight
                ' and shows no message.
                If oSourcesList.Count > 0 And oCiblesList.Count > 0 Then

                    Ford.SetFlotFordFulkerson(oSourcesList, oCiblesList, IndiceVariableCap1, IndiceVariableCap2)

                    If Ford.FlagOK Then
                        Resultat.Text = Ford.GetTexte
                        ExportFlot.Visible = True
                        mCC.mCarte.RedrawReseaux(False)
                        mCC.mCarte.RedrawBMPFinal()
                        mCC.P.Invalidate()
                    Else
                        MsgBox("Aucun chemin n'a été trouvé pour aller des sommets d'origine aux sommets de destination.", MsgBoxStyle.Information, "Flot dans les réseaux")
                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Checks run in a set order, each with its own message: distinct node names, both nodes
        ''' present, attribute table present, both variables present, both numeric. Only then does
        ''' it compute.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            If Not NoeudA.Text = NoeudB.Text Then
                If Ford.mSommets.CleExiste(NoeudA.Text) And Ford.mSommets.CleExiste(NoeudB.Text) Then
                    Dim v1 As String = VariableAversB.Text
                    Dim v2 As String = VariableBversA.Text
                    If Not Ford.oRs.TableSELRAZO Is Nothing Then

                        With Ford.oRs.TableSELRAZO.VariablesAttributs
                            If .VariableExiste(v1) And .VariableExiste(v2) Then
                                Dim oV1 As MyVariable = .Variable(v1)
                                Dim oV2 As MyVariable = .Variable(v2)
                                If MyVariable.IsTypeNumeric(oV1.mType) And MyVariable.IsTypeNumeric(oV2.mType) Then
                                    AfficheFlots(NoeudA.Text, NoeudB.Text, v1, v2)
                                Else
                                    MsgBox("Vous devez choisir des variables numérique", MsgBoxStyle.Information, "Flot dans les réseaux")
                                End If
                            Else
                                MsgBox("La variable " & v1 & " ou " & v2 & " n'existe pas !", MsgBoxStyle.Information, "Flot dans les réseaux")
                            End If
                        End With

                    Else
                        ' A missing attribute table is reported as needing the table saved in msh
                        ' format.
                        MsgBox("Pour pouvoir calculer un flot maximum, vous devez enregistrer votre table au format msh", MsgBoxStyle.Information, "Flot dans les réseaux")
                    End If

                Else
                    MsgBox("Le noeud " & NoeudA.Text & " ou le noeud " & NoeudB.Text & " n'existe pas.", MsgBoxStyle.Information, "Flot dans les réseaux")
                End If
            Else
                MsgBox("Les noeuds d'origine et de destination doivent être différents.", MsgBoxStyle.Information, "Flot dans les réseaux")
            End If
        End Sub

        ''' <summary>
        ''' Node display, highlights and the point group are reset only when node display was off
        ''' before opening.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' When node display was already on before opening, closing leaves node display
            ' and highlights as they are.
            Ford.oRs.IsModeFenetreFordFulkerson = False
            If oldIsSommet = False Then
                Ford.oRs.IsSommet = False
                mCC.mSelSommets.Clear()
                mCC.mSelSommetsDest.Clear()
                mCC.mCarte.RedrawReseaux(False)
                mCC.mCarte.RedrawBMPFinal()
                mCC.P.Invalidate()
                mCC.OpenPtsGroupeSelected()
            End If
            ' Closes the dialog even when nothing had to be restored.
            Me.Close()
        End Sub

        Private Sub ExportFlot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportFlot.Click
            ExporterFlot()
        End Sub

        ''' <summary>
        ''' Clears the computed flow and its text, and hides the export button because no result is
        ''' left to write.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            Ford.ReInitialiserFlot()
            Resultat.Text = ""
            ExportFlot.Visible = False
            mCC.mCarte.RedrawReseaux(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.P.Invalidate()
        End Sub

        ''' <summary>
        ''' Points are created from the network only when no duplicate nodes exist; otherwise the
        ''' duplicates are highlighted and the user is warned.
        ''' </summary>
        Private Sub Button4_Click(ByVal sener As Object, ByVal e As System.EventArgs) Handles Button4.Click
            If Ford.mSommets.HasErreurDoublons Then
                mCC.mSelSommets = Ford.mSommets.GetDoublons()
                MsgBox("Le réseau possède des sommets en doublons, il est conseillé de corriger les données (destination, origine) ou bien les coordonnées des points afin d'obtenir des résultats corrects.", MsgBoxStyle.Information, "Flot dans les réseaux")
            Else
                mCC.CreerPointsFromReseau(Ford)
            End If
        End Sub

        ''' <summary>
        ''' Typed text also updates the highlight, because editing the combo text does not raise
        ''' SelectedIndexChanged.
        ''' </summary>
        Private Sub NoeudA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoeudA.TextChanged
            NoeudA_SelectedIndexChanged(Nothing, Nothing)
        End Sub

        Private Sub NoeudB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoeudB.TextChanged
            NoeudB_SelectedIndexChanged(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Shows the node currently named in NoeudA by replacing the destination highlight list
        ''' with it. A name that matches no node leaves the highlights unchanged.
        ''' </summary>
        Private Sub NoeudA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoeudA.SelectedIndexChanged
            If Not Ford Is Nothing Then

                Dim oS As MyFordFulkerson.MySommet = Ford.mSommets(NoeudA.Text)
                If Not oS Is Nothing Then
                    mCC.mSelSommetsDest.Clear()
                    mCC.mSelSommetsDest.Add(oS.Coordonnees)
                    mCC.P.Invalidate()
                End If

            End If
        End Sub

        ''' <summary>
        ''' Uses the same destination highlight list as NoeudA, so whichever combo changed last
        ''' decides the single highlighted node until the lists are redrawn.
        ''' </summary>
        Private Sub NoeudB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoeudB.SelectedIndexChanged
            If Not Ford Is Nothing Then
                Dim oS As MyFordFulkerson.MySommet = Ford.mSommets(NoeudB.Text)
                If Not oS Is Nothing Then
                    mCC.mSelSommetsDest.Clear()
                    mCC.mSelSommetsDest.Add(oS.Coordonnees)
                    mCC.P.Invalidate()
                End If

            End If
        End Sub

        ''' <summary>
        ''' Only existing nodes are added and none twice, which keeps the mSommets lookups in
        ''' RecreerSommetSelection and AfficheFlots valid.
        ''' </summary>
        Private Sub AddA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddA.Click
            If Ford.mSommets.SommetExiste(NoeudA.Text) Then
                If Not Ori.items.contains(NoeudA.text) Then
                    Ori.Items.Add(NoeudA.Text)
                End If
            End If
            RecreerSommetSelection()
        End Sub

        Private Sub AddB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddB.Click
            If Ford.mSommets.SommetExiste(NoeudB.Text) Then
                If Not Dest.items.contains(NoeudB.text) Then
                    Dest.Items.Add(NoeudB.Text)
                End If
            End If
            RecreerSommetSelection()
        End Sub

        ''' <summary>
        ''' Removes the selected origin, or the last one when nothing is selected; an empty list is
        ''' left as it is.
        ''' </summary>
        Private Sub DelA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelA.Click
            If Ori.SelectedIndex > -1 Then
                Ori.Items.RemoveAt(Ori.SelectedIndex)
            ElseIf Ori.Items.Count > 0 Then
                Ori.Items.RemoveAt(Ori.Items.Count - 1)
            End If
            RecreerSommetSelection()
        End Sub

        ''' <summary>
        ''' Same rule as DelA, applied to the destination list.
        ''' </summary>
        Private Sub DelB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelB.Click
            If Dest.SelectedIndex > -1 Then
                Dest.Items.RemoveAt(Dest.SelectedIndex)
            ElseIf Dest.Items.Count > 0 Then
                Dest.Items.RemoveAt(Dest.Items.Count - 1)
            End If
            RecreerSommetSelection()
        End Sub

        ''' <summary>
        ''' Rebuilds both highlight lists from the current Ori and Dest contents, replacing any
        ''' single-node highlight set by the combo handlers.
        ''' </summary>
        Private Sub RecreerSommetSelection()
            mCC.mSelSommets.Clear()
            mCC.mSelSommetsDest.Clear()
            For i As Integer = 0 To Ori.Items.Count - 1
                mCC.mSelSommets.Add(Ford.mSommets(CStr(Ori.Items(i))).Coordonnees)
            Next
            For i As Integer = 0 To Dest.Items.Count - 1
                mCC.mSelSommetsDest.Add(Ford.mSommets(CStr(Dest.Items(i))).Coordonnees)
            Next
            mCC.P.Invalidate()
        End Sub

        ''' <summary>
        ''' Same three-step sequence that other handlers write out inline: redraw the network,
        ''' rebuild the final bitmap, then repaint the panel.
        ''' </summary>
        Private Sub Redraw()
            mCC.mCarte.RedrawReseaux(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.P.Invalidate()
        End Sub

        ''' <summary>
        ''' Shared by three checkboxes; each change copies all three states to the layer, so the
        ''' layer always matches every box after any one of them changes.
        ''' </summary>
        Private Sub IsSommet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSommet.CheckedChanged, IsCapacite.CheckedChanged, IsFleches.CheckedChanged
            If Not Ford Is Nothing Then
                Ford.oRs.IsSommet = IsSommet.Checked
                Ford.oRs.IsCapacite = IsCapacite.Checked
                Ford.oRs.IsFleches = IsFleches.Checked
                Redraw()

            End If
        End Sub

        ''' <summary>
        ''' Edits label A of the layer; a clone of the dialog's label is stored before the dialog is
        ''' disposed, and Cancel leaves the layer unchanged.
        ''' </summary>
        Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
            If Ford.oRs.TableSELRAZO Is Nothing Then Exit Sub
            Dim oFormEtiquettes As New Etiquettes.DessinEtiquettesProprietes(Ford.oRs.EtiquetteA, Ford.oRs.TableSELRAZO.VariablesAttributs)
            Dim R As DialogResult = oFormEtiquettes.ShowDialog()
            If R = DialogResult.OK Then
                Ford.oRs.EtiquetteA = CType(oFormEtiquettes.mEtiquette.Clone, Selrazo.Carte.Couches.MyEtiquette)
                Ford.oRs.ChangeProprietesItems()
                Redraw()
            End If
            oFormEtiquettes.Dispose()
        End Sub

        ''' <summary>
        ''' Same as Button5 for label B.
        ''' </summary>
        Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
            If Ford.oRs.TableSELRAZO Is Nothing Then Exit Sub
            Dim oFormEtiquettes As New Etiquettes.DessinEtiquettesProprietes(Ford.oRs.EtiquetteB, Ford.oRs.TableSELRAZO.VariablesAttributs)
            Dim R As DialogResult = oFormEtiquettes.ShowDialog()
            If R = DialogResult.OK Then
                Ford.oRs.EtiquetteB = CType(oFormEtiquettes.mEtiquette.Clone, Selrazo.Carte.Couches.MyEtiquette)
                Ford.oRs.ChangeProprietesItems()
                Redraw()
            End If
            oFormEtiquettes.Dispose()
        End Sub
    End Class


End Namespace
