' Routes clicks from three groups of toolbar buttons on the main form to the window they act on:
' map windows, program editor windows and data windows. Each handler casts the sender to
' HoverGradientButton and picks the action from the button's Tag string, so the Tag decides the
' behaviour, not the control's name. Map actions work on the map control of the entry at
' Champs.CC.ActiveIndex. Several of them first hand that control to MenuCarte.MyMenuManager and
' then call one of its menu routines. Program actions go through Champs.PGM and data actions
' through Champs.DonC, and only some actions are wrapped in Try blocks that show a localized
' message through LANG.GetString.
Imports SELRAZO.Utils.Langues
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Carte
Imports SELRAZO.Projet
Imports SELRAZO.Data
Imports SELRAZO.Editeur
Imports SELRAZO.Config.MODULEVBA
Imports SELRAZO.Windows.Forms

Partial Public Class Mother
    Inherits System.Windows.Forms.Form

#Region "VOID"

    ''' <summary>
    ''' Handles every map-toolbar button. Each case takes its target from Champs.CC at ActiveIndex,
    ''' and the Try blocks turn any exception from that lookup or from the called routine into a
    ''' message box.
    ''' </summary>
    Private Sub TBAR_CARTE(sender As System.Object, e As System.EventArgs) Handles HoverGradientButton1.Click, HoverGradientButton2.Click, _
        HGButton11.Click, HGButton12.Click, HGButton13.Click, HGButton14.Click, HGButton15.Click, HGButton16.Click, _
        HGButton19.Click, HGButton110.Click, HGButton112.Click, HGButton113.Click, _
        HGButton116.Click, HGButton115.Click, HGButton114.Click, HGButton117.Click, HGButton119.Click, HGButton118.Click, HGButton120.Click, _
        HGButton121.Click, HGButton123.Click, HGButton124.Click, HGButton125.Click, HGButton126.Click, HGButton127.Click

        ' The cast and the Tag read are outside every Try, so each handled button must be a
        ' HoverGradientButton with a non-null Tag.
        Dim MYHGB As HoverGradientButton = CType(sender, HoverGradientButton)
        ' A Tag that matches no Case leaves the handler without doing anything.
        Select Case MYHGB.Tag.ToString
            Case "C_OUVRIR"

                Try
                    ' CarteControl must be assigned before the menu routine is called, so that the
                    ' manager works on the currently active map and not on whichever map was
                    ' assigned last.
                    SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    SELRAZO.Carte.MenuCarte.MyMenuManager.MenuOuvreCARTE()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_NOUVEAU"

                Try
                    ' Unlike the other map cases, this one does not read Champs.CC, so it does not
                    ' depend on an existing map window.
                    NouvelleFENETRECarte()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_IMPORTER"

                Try
                    ' Same pattern as C_OUVRIR: the active map control is assigned to the manager,
                    ' then the menu routine runs.
                    SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    SELRAZO.Carte.MenuCarte.MyMenuManager.MenuOuvreMSH()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_VALEUR"

                Try
                    ' The manager is pointed at the active map again before the values routine
                    ' runs.
                    SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    SELRAZO.Carte.MenuCarte.MyMenuManager.MenuOuvreValeursMMT()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_IMPRIMER"

                Try
                    ' Printing is called directly on the map control, without the menu manager.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ImprimerCARTE()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_EXPORT"

                Try
                    ' The export also goes through the manager, so it needs CarteControl to be set
                    ' first, as in the cases above.
                    SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    SELRAZO.Carte.MenuCarte.MyMenuManager.MenuEnregistreCARTE()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_UNDO"

                Try
                    ' Undo and Redo act on the active map control's own history.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Undo()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_REDO"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Redo()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_BULLES"

                Try
                    ' This case and the next each call a single routine on the active map control.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherMasquerInfosBulles()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_CALQUES"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherMasquerCalques()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_TEXTE"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Titres()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "C_ETIQUETTES"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Etiquettes()
                Catch ex As Exception
                    ' From this case on, the message is Message2 followed by ex.Message on a new
                    ' line; the cases above show only Message1 with no exception text.
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_BORDURES"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Bordures()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_FONDZONES"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.InterieurZones()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_LEGENDE"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Legendes()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_ZOOM"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherZoom()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_ZOOMPLUS"

                Try
                    ' Both zoom buttons call the same routine and differ only in the ZoomSens
                    ' value they pass, plus or moins.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeZoom(SELRAZO.Carte.Fonctions.ZoomSens.plus)
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_ZOOMMOINS"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeZoom(SELRAZO.Carte.Fonctions.ZoomSens.moins)
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_MAIN"

                Try
                    ' The C_MAIN, C_NORMAL, C_DISTANCE, C_RECTSEL and C_CERCLESEL cases each
                    ' switch the active map control to another interaction mode through its
                    ' PassageMode routines.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeMain()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_NORMAL"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeNormal()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "C_DISTANCE"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeDistanceLignes()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_RECTSEL"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeSelectionRectangle()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_CERCLESEL"

                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeSelectionCercle()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_VBA"

                Try
                    MsgBox("Fonction non implémentée pour le moment")
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_MEP"

                Try
                    ' Page layout is delegated entirely to the active map control.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.MiseEnPage()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

            Case "C_RECHERCHE"

                Try
                    ' Search runs only when the active map control has a non-null mCarte.
                    ' Otherwise an information box titled "Recherche" appears, and nothing is
                    ' searched.
                    If Not Champs.CC(Champs.CC.ActiveIndex).CartesControl1.mCarte Is Nothing Then
                        DC.Rechercher(Me)
                    Else
                        MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Information, "Recherche")
                    End If

                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Handles the program-editor toolbar. The first four cases look for the editor that is the
    ''' active MDI child, while the rest use Champs.PGM.ActiveIndex. No case here has a Try, so
    ''' exceptions leave the handler.
    ''' </summary>
    Private Sub TBAR_PGM(sender As System.Object, e As System.EventArgs) Handles HGButton21.Click, HGButton22.Click, HGButton23.Click, _
        HGButton24.Click, HGButton25.Click, HGButton26.Click, HGButton27.Click, HGButton28.Click, HGButton29.Click, HGButton210.Click, HGButton211.Click, HGButton212.Click, HGButton213.Click, HGButton214.Click

        Dim MYHGB As HoverGradientButton = CType(sender, HoverGradientButton)
        Select Case MYHGB.Tag.ToString
            Case "PGM_OUVRIR"

                ' The loop compares each editor with ActiveMdiChild by reference and stops at the
                ' first match. If the focused child is not a program editor, for example a map
                ' window, the click has no effect.
                For Each MonPGMEDIT As PgmEdit In Champs.PGM
                    If ActiveMdiChild Is MonPGMEDIT Then
                        MonPGMEDIT.OuvrePGM()
                        Exit For
                    End If
                Next

            Case "PGM_NOUVEAU"

                ' Same lookup as PGM_OUVRIR, so a new program is only started from a focused
                ' editor.
                For Each MonPGMEDIT As PgmEdit In Champs.PGM
                    If ActiveMdiChild Is MonPGMEDIT Then
                        MonPGMEDIT.NouveauPGMEditor()
                        Exit For
                    End If
                Next

            Case "PGM_SAUVER"

                ' Saving uses the same ActiveMdiChild match, so only the focused editor is saved.
                For Each MonPGMEDIT As PgmEdit In Champs.PGM
                    If ActiveMdiChild Is MonPGMEDIT Then
                        MonPGMEDIT.EnregistrerUnPGM()
                        Exit For
                    End If
                Next

            Case "PGM_IMPRIMER"

                ' The print preview also applies only to the editor that has focus.
                For Each MonPGMEDIT As PgmEdit In Champs.PGM
                    If ActiveMdiChild Is MonPGMEDIT Then
                        MonPGMEDIT.ApercuImprimerPGM()
                        Exit For
                    End If
                Next

            Case "PGM_EXECUTER"

                ' From here on, the target is the collection's active index rather than the
                ' focused child. These cases can therefore act on an editor while another kind of
                ' window has focus.
                Champs.PGM(Champs.PGM.ActiveIndex).DemarreExecution()

            Case "PGM_OUVRIRTABLE"

                ' Same data-opening call as DON_OUVRIR, but it has no Try block and no check that
                ' a data window exists.
                Champs.DonC(Champs.DonC.ActiveIndex).OuvreDONNEES()

            Case "PGM_ANNULER"

                ' The edit commands go straight to the active editor's RT member.
                Champs.PGM(Champs.PGM.ActiveIndex).RT.Undo()

            Case "PGM_REFAIRE"

                Champs.PGM(Champs.PGM.ActiveIndex).RT.Redo()

            Case "PGM_COUPER"

                Champs.PGM(Champs.PGM.ActiveIndex).RT.Cut()

            Case "PGM_COPIER"

                Champs.PGM(Champs.PGM.ActiveIndex).RT.Copy()

            Case "PGM_COLLER"

                Champs.PGM(Champs.PGM.ActiveIndex).RT.Paste()

            Case "PGM_COLORIER"

                ' Recolouring is applied to the whole program of the active editor.
                Champs.PGM(Champs.PGM.ActiveIndex).RecolorierTout()

            Case "PGM_OPTIONS"

                ' The options window opens regardless of which editor is active.
                OuvreOPTIONS()

            Case "PGM_ACTIVER"

                ' The colouring is toggled first, and IsActive is read afterwards, so the button
                ' shows the new state. When colouring is active, the icon is "Valider" and the
                ' tooltip offers to turn it off. When it is inactive, the icon is "ValiderVert"
                ' and the tooltip offers to turn it on.
                Champs.PGM(Champs.PGM.ActiveIndex).ActiverDesactiverColorisation()
                If Champs.PGM(Champs.PGM.ActiveIndex).IsActive Then
                    HGButton214.ImageString = "Valider"
                    HGButton214.ToolTipText = "Désactiver la colorisation"
                Else
                    HGButton214.ImageString = "ValiderVert"
                    HGButton214.ToolTipText = "Activer la colorisation"
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Handles the data toolbar. DON_PROP, DON_LAB and DON_RECHERCHE check Champs.DonC.Count first,
    ''' while DON_OUVRIR relies on its Try instead.
    ''' </summary>
    Private Sub TBAR_DONNEES(sender As System.Object, e As System.EventArgs) Handles HGButton51.Click, HGButton52.Click, _
        HGButton53.Click, HGButton54.Click, HGButton55.Click

        Dim MYHGB As HoverGradientButton = CType(sender, HoverGradientButton)
        Select Case MYHGB.Tag.ToString

            Case "DON_OUVRIR"

                Try
                    ' If no data window is open or the open fails, the exception is replaced by
                    ' Message1 with no details.
                    Champs.DonC(Champs.DonC.ActiveIndex).OuvreDONNEES()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try

            Case "DON_NOUVEAU"

                ' Creating a data window needs no existing one, so there is no guard here.
                NouvelleFENETREDonnees()

            Case "DON_PROP"

                ' With no data window open, the click does nothing. ShowDialog is modal, so the
                ' handler waits until the properties window closes.
                If Champs.DonC.Count > 0 Then
                    Dim MyDoFo As New SELRAZO.Data.ProprietesDonnees(Champs.DonC(Champs.DonC.ActiveIndex).DC)
                    MyDoFo.ShowDialog()
                End If

            Case "DON_LAB"

                ' The global IsLabel setting is flipped even when no data window is open. Only the
                ' refresh below depends on the count.
                CONFIG.DONNEES.IsLabel = Not CONFIG.DONNEES.IsLabel
                If Champs.DonC.Count > 0 Then
                    ' ChangePropriete runs before Invalidate, so the repaint that Invalidate
                    ' requests uses the updated label setting.
                    Champs.DonC(Champs.DonC.ActiveIndex).DC.ChangePropriete()
                    Champs.DonC(Champs.DonC.ActiveIndex).DC.Invalidate()
                End If

            Case "DON_RECHERCHE"

                Try
                    If Champs.DonC.Count > 0 Then
                        ' The search receives this form as its argument. Errors are shown as
                        ' Message2 followed by the exception text.
                        Champs.DonC(Champs.DonC.ActiveIndex).DC.Rechercher(Me)
                    End If
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try

        End Select

    End Sub

#End Region

End Class
