' Routes toolbar button clicks to the matching child window and opens files that another launch of
' the program hands over as command-line arguments. Both toolbar handlers read the clicked
' button's Tag string and pass the action to a child window: project actions go to the project
' form that is the active MDI child, and GPS actions go to the entry at GPSC.ActiveIndex.
' Arguments arrive through WndProc, one custom message per argument, each carrying the argument as
' a global atom name, and are queued in ArrayCommandLineExterne. A final message with a zero
' LParam makes the form process the queue, clear it and come to the front, so the argument
' messages must arrive before that closing one.
Imports SELRAZO.Utilities.Config
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Utilities.Parseur
Imports SELRAZO.Data.Selrazo
Imports System.Text
Imports Cynorel.Formes
Imports SELRAZO.Utilities.Projet
Imports SELRAZO.Utilities.unitSELRAZO
Imports SELRAZO.Utilities.Carte
Imports SELRAZO.Carte
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Data
Imports SELRAZO.Utilities.Langage
Imports Cynorel.FormesMAIN
Partial Public Class Mother
    Inherits System.Windows.Forms.Form

#Region "Toolbars : fonctions de gestion"

#Region "Toolbar projets"
    ''' <summary>
    ''' Each case scans ProjetC for the form that is the active MDI child, calls the action on it
    ''' and exits. If the active child is not a project form, or no child is open, the click does
    ''' nothing; an unrecognised Tag also does nothing. Every button handled here must carry a Tag,
    ''' because ToString is called on it directly.
    ''' </summary>
    Private Sub TBAR_PROJ(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    HGButton61.Click, HGButton62.Click, HGButton63.Click, HGButton64.Click, _
    HGButton65.Click, HGButton66.Click, HGButton67.Click, HGButton68.Click, _
    HGButton69.Click, HGButton610.Click, HGButton611.Click, HGButton612.Click, _
    HGButton613.Click
        Dim btn As HoverGradientButton = DirectCast(sender, HoverGradientButton)
        Dim Tag As String = btn.Tag.ToString
        Select Case Tag
            Case "PROJ_OPEN"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.OuvrePROJET()
                        Exit Sub
                    End If
                Next
            Case "PROJ_NEW"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.Nouveau()
                        Exit Sub
                    End If
                Next
            Case "PROJ_SAVE"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.Enregistrer()
                        Exit Sub
                    End If
                Next
            ' Print, syntax view, validation, grid, parameters and zoom act on the form's
            ' MyOrganControl1; open, new, save, execute, icon size and font are methods of the
            ' project form itself.
            Case "PROJ_PRINT"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.ImprimerPORJET()
                        Exit Sub
                    End If
                Next
            Case "PROJ_CODE"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.VisualiserSyntaxe()
                        Exit Sub
                    End If
                Next
            Case "PROJ_VALIDE"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.Valider()
                        Exit Sub
                    End If
                Next
            Case "PROJ_SUBMIT"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.Executer()
                        Exit Sub
                    End If
                Next
            Case "PROJ_ICONES"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.SetTailleIcones()
                        Exit Sub
                    End If
                Next
            Case "PROJ_POLICE"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.SetPolice()
                        Exit Sub
                    End If
                Next
            Case "PROJ_GRILLE"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.SetGrille()
                        Exit Sub
                    End If
                Next
            Case "PROJ_PARAMS"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.SetParametres()
                        Exit Sub
                    End If
                Next
            Case "PROJ_ZOOMPLUS"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.ZoomPlus()
                        Exit Sub
                    End If
                Next
            Case "PROJ_ZOOMMOINS"
                For Each F As MyProjet In ProjetC
                    If Me.ActiveMdiChild Is F Then
                        F.MyOrganControl1.ZoomMoins()
                        Exit Sub
                    End If
                Next
        End Select
    End Sub
#End Region

#Region "Toolbar GPS"

    ''' <summary>
    ''' Targets the GPS window that GPSC reports through ActiveIndex instead of checking
    ''' ActiveMdiChild. Each call is wrapped separately, so any exception from the lookup or from
    ''' the action becomes a localized warning instead of escaping the click handler.
    ''' </summary>
    Private Sub TBAR_GPS(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    HGButton91.Click, HGButton92.Click, HGButton93.Click, HGButton94.Click, _
    HGButton96.Click, HGButton97.Click, HGButton98.Click, HGButton99.Click, _
    HGButton95.Click, HGButton910.Click, HGButton911.Click, HGButton912.Click, _
    HGButton913.Click, HGButton914.Click, HGButton915.Click
        Dim btn As HoverGradientButton = DirectCast(sender, HoverGradientButton)
        Dim Tag As String = btn.Tag.ToString
        Select Case Tag
            Case "TRACE_OUVRIR"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.OuvreGPX()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_SAUVER"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.SaveTraces()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_PROPRIETES"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.ProprietesTraces()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_PROFIL"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.ProfilTraces()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_IMPRIMER"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.ImprimerCARTE()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_UNDO"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.Undo()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_REDO"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.Redo()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_ANNOTATIONS"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.MarkTraces()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
                End Try
            ' From this case onward the warning uses Message2 followed by the exception text,
            ' while the cases above show only the fixed Message1.
            Case "TRACE_ATTRIBUTS"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.AttributsTrace()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_ZOOM"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.ZoomFactor()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            ' Zoom in and zoom out share PassageModeZoom and differ only in the ZoomSens direction
            ' they pass.
            Case "TRACE_ZOOMPLUS"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.PassageModeZoom(ZoomSens.Plus)
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_ZOOMMOINS"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.PassageModeZoom(ZoomSens.Moins)
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_MAIN"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.PassageModeMain()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_NORMAL"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.PassageModeNormal()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_DISTANCE"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.PassageModeDistanceLignes()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            Case "TRACE_MEP"
                Try
                    GPSC(GPSC.ActiveIndex).CartesControl1.MiseEnPage()
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message2") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                End Try
        End Select
    End Sub
#End Region

#End Region

#Region "Ligne de commande"

#Region "Gestion des instances unique du programme"
    ''' <summary>
    ''' Uppercases the argument before the suffix test, so the program's own executable path is
    ''' never queued whatever its case. For example, "C:\App\Cynorel.exe" is dropped, while
    ''' "D:\maps\route.mic" is added.
    ''' </summary>
    Private Sub AddCommandLineExterne(ByVal Arg As String)
        If Not Arg.ToUpper.EndsWith("CYNOREL.EXE") Then
            ArrayCommandLineExterne.Add(Arg)
        End If
    End Sub
    ''' <summary>
    ''' Only the first queued entry is treated as a file, and the second, if present, as an option
    ''' flag; any later entries are ignored. Nothing happens when the queue is empty or the file
    ''' does not exist.
    ''' </summary>
    Private Sub TraiteLigneDeCommande()
        Try
            If ArrayCommandLineExterne.Count > 0 Then
                Dim fic As String = ArrayCommandLineExterne(0)
                If IO.File.Exists(fic) Then
                    ' The extension runs from the last dot and is uppercased, so "Route.Mip"
                    ' selects ".MIP". A path with no dot gives -1 to Substring, which throws, and
                    ' the Catch below then shows Message3.
                    Dim ext As String = fic.Substring(fic.LastIndexOf(".")).ToUpper
                    Select Case ext
                        ' A ".MIGSCHEMA" file is recognised but has no action, so it opens
                        ' nothing.
                        Case ".MIGSCHEMA"
                        Case ".MIC"
                            NouvelleFENETRECarte()
                            ' The new map window's control must be assigned to the menu manager
                            ' before MenuOuvreCARTE, so that the file loads into the window just
                            ' created.
                            MenuCarte.MyMenuManager.CarteControl = CC(CC.ActiveIndex).CartesControl1
                            MenuCarte.MyMenuManager.MenuOuvreCARTE(fic)
                        Case ".MSH"
                            NouvelleFENETRECarte()
                            CC(CC.ActiveIndex).CartesControl1.OuvreMSH(fic, "", True)
                        Case ".SELRAZO"
                            NouvelleFENETREDonnees()
                            DonC(DonC.ActiveIndex).OuvreDONNEES(fic)
                            DonC(DonC.ActiveIndex).BringToFront()
                        Case ".MAT"
                            NouvelleFENETREPGM()
                            PGM(PGM.ActiveIndex).OuvrePGM(fic)
                            ' A second argument of exactly "1" starts the program as soon as it is
                            ' loaded. Any other value, or no second argument, only opens it.
                            If ArrayCommandLineExterne.Count > 1 Then
                                Select Case CStr(ArrayCommandLineExterne(1))
                                    Case "1"
                                        PGM(PGM.ActiveIndex).DemarreExecution()
                                End Select
                            End If
                            PGM(PGM.ActiveIndex).BringToFront()
                        Case ".MIP"
                            NouvelleFENETREProjet()
                            ProjetC(ProjetC.ActiveIndex).OuvrePROJET(fic)
                            If ArrayCommandLineExterne.Count > 1 Then
                                Select Case CStr(ArrayCommandLineExterne(1))
                                    Case "1"
                                        ProjetC(ProjetC.ActiveIndex).Executer()
                                End Select
                            End If
                            ProjetC(ProjetC.ActiveIndex).BringToFront()
                        Case ".MMG"
                            ' Attribute files load into the existing Graph form instead of a new
                            ' child window.
                            Graph.LoadATTRIBUTS(fic)
                            Graph.BringToFront()
                    End Select
                End If
            End If
Fin:        Exit Sub
        Catch ex As Exception
            ' Any failure while opening shows one localized information box, whatever the file
            ' type.
            MsgBox(LANG.GetString("Mother.Message3"), MsgBoxStyle.Information, LANG.GetString("Mother.Message4"))
        End Try
    End Sub
    ''' <summary>
    ''' Only the custom message id sent to this form's own handle is intercepted. Every message,
    ''' intercepted or not, still reaches the base window procedure afterwards.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim atomName As StringBuilder
        Dim atomPtr As IntPtr
        If msg.HWnd.Equals(Me.Handle) And msg.Msg = _wmUserId Then
            atomPtr = msg.LParam
            If Not atomPtr.Equals(IntPtr.Zero) Then
                atomName = New StringBuilder(256)
                atomPtr = msg.LParam
                ' GlobalGetAtomName returns the number of characters copied, so a result above
                ' zero means the atom was found. The 256-character buffer caps the length of any
                ' single argument.
                If ONE_INSTANCE_APP.MyStart.GlobalGetAtomName(New IntPtr(atomPtr.ToInt32), atomName, atomName.Capacity) > 0 Then
                    AddCommandLineExterne(atomName.ToString())
                    atomPtr = msg.LParam
                    ' The atom is deleted once its name has been read, which frees its slot in the
                    ' global atom table; the sender does not have to remove it.
                    ONE_INSTANCE_APP.MyStart.GlobalDeleteAtom(New IntPtr(atomPtr.ToInt32))
                End If
            Else
                ' A zero LParam marks the end of a batch. Clearing the queue afterwards makes the
                ' next batch start empty instead of reopening the previous file.
                TraiteLigneDeCommande()
                ArrayCommandLineExterne.Clear()
                ActiverFenetre()
            End If
            ' A result of 1 tells the sender that the message was handled.
            msg.Result = New IntPtr(1)
        End If
        MyBase.WndProc(msg)
    End Sub
    ''' <summary>
    ''' Minimizing and then restoring brings the form back from a minimized state, and it always
    ''' ends in Normal, even if it was maximized before. Activate then gives it focus.
    ''' </summary>
    Private Sub ActiverFenetre()
        Me.WindowState = FormWindowState.Minimized
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub
#End Region
#End Region
End Class
