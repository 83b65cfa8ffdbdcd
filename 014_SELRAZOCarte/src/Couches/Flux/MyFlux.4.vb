' Binds the flow layer to its attribute table (.selrazo) and shape file (.msh), saves the two
' together, exports a selection, starts a sort, and exposes the layer projection. OpenPathMIGetMSH
' finds the table, rebuilds Vars from the table's attributes while keeping earlier settings, and
' derives FichierSourceMSH. SaveAs and SauverMSH use the same branching to decide whether
' MyMIGtoMSH writes a fresh table with renumbered positions or reuses the existing one. Both then
' rebind the layer to the new .selrazo, and SaveAs also reopens the points and redraws the map.
' SauverMSHSelection builds a temporary MyFlux from the chosen items and hands it to SauverMSH.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Formes.Polygones.Métier
Imports SELRAZO.Geocodage.MyRequeteBase
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Data
Imports SELRAZO.Data.MyTable
Imports SELRAZO.Parseur.Fonctions
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Base.MyCartes
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Windows.Forms.Librairies
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Geocodage.Résultats
Imports SELRAZO.Carte.Formes

Namespace Couches.Flux
    Partial Public Class MyFlux
        Inherits CollectionBase
        Implements ICloneable, IDisposable, ISerializable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IRapportable, ICoucheMSH, IProjectable, IRequetable


        ''' <summary>
        ''' Not serialized; OpenPathMIGetMSH rebuilds it from PathTaSELRAZO, LibTaSELRAZO and NomFicTaSELRAZO,
        ''' which are serialized.
        ''' </summary>
        <NonSerialized()> _
         <NonSerialisable()> _
        Public TaSELRAZO As MyTable
        ''' <summary>
        ''' The map that holds the layer. SauverMSH, SauverMSHSelection's temporary layer and TriMSH
        ''' take their projection, bounds and dialogs from it, and SauverMSH and TriMSH exit at once
        ''' when it is Nothing.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public oC As MyCartes
        <NonSerialized()> _
         <NonSerialisable()> _
        Public MSH As MyMSH


        ''' <summary>
        ''' Resolves the data table, first from PathTaSELRAZO, then from the library LibTaSELRAZO, as
        ''' NomFicTaSELRAZO plus ".selrazo". Each miss shows a message and returns False, leaving Vars and
        ''' the indexes untouched. When the library copy is used, PathTaSELRAZO is rewritten so that
        ''' later saves and lookups point to it.
        ''' </summary>
        Friend Function OpenPathMIGetMSH(ByVal GR As String) As Boolean Implements ICoucheMSH.OpenPathMIGetMSH
            ' The stored path wins when its file exists. Only the file name is given to the new
            ' MyTable here, and the library is not consulted.
            If System.IO.File.Exists(PathTaSELRAZO) Then
                TaSELRAZO = New MyTable
                TaSELRAZO.Fichier = PathTaSELRAZO
            Else
                ' VB compares a string with Nothing as an empty string, so an empty LibTaSELRAZO also
                ' falls through to the plain-path messages.
                If LibTaSELRAZO <> Nothing Then
                    ' The library is looked up by name in the configured list, and Chemin gives
                    ' its folder. For example, folder "D:\L" and NomFicTaSELRAZO "pts" give
                    ' "D:\L\pts.selrazo".
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTaSELRAZO) Then
                        Dim PathLibTaSELRAZO As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(LibTaSELRAZO)
                        If System.IO.File.Exists(PathLibTaSELRAZO & "\" & NomFicTaSELRAZO & ".selrazo") Then
                            PathTaSELRAZO = PathLibTaSELRAZO & "\" & NomFicTaSELRAZO & ".selrazo"
                            TaSELRAZO = New MyTable
                            TaSELRAZO.Fichier = PathTaSELRAZO
                        Else
                            MsgBox("Les points" & NomFicTaSELRAZO & " " & "n'existe pas dans la librairie" & " " & LibTaSELRAZO & "." & vbCrLf & _
                                "Si vous disposez des points " & NomFicTaSELRAZO & "," & vbCrLf & _
                                " placez le fichier " & NomFicTaSELRAZO & ".selrazo dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                            Return False
                        End If
                    Else
                        MsgBox("La librairie " & LibTaSELRAZO & " " & "n'existe pas." & vbCrLf & _
                            "Si vous disposez des points " & NomFicTaSELRAZO & "," & vbCrLf & _
                            " créez-la, placez le fichier dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                Else
                    ' An empty PathTaSELRAZO means the group was never saved, so the message is
                    ' informational and the map still opens without it.
                    If PathTaSELRAZO = Nothing Then
                        MsgBox("Le groupe de points" & " " & GR & " " & "n'est pas enregistré pour le moment." & vbCrLf & _
                            "Pensez à le sauvegarder dans un fichier .msh." & vbCrLf & vbCrLf & _
                            "Cela ne perturbe pas l'ouverture de la carte.", MsgBoxStyle.Information, "Information")
                        Return False
                    Else
                        MsgBox("Le fichier" & " " & PathTaSELRAZO & " " & "est introuvable." & vbCrLf & _
                            "Si vous disposez du fichier, créez l'arborescence, placez le dedans et réessayez." & vbCrLf & vbCrLf & _
                            "La carte est ouverte sans les points" & " " & GR & ".", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                End If
            End If


            ' The old variable set is cloned before Vars is replaced, so that SetProprietes can
            ' copy its settings onto the variables imported from the table. The clone is disposed
            ' only after that copy.
            Dim oOldVars As MyVariables = CType(Vars.Clone, MyVariables)
            Vars = New MyVariables
            Vars.AddImport(TaSELRAZO.VariablesAttributs)
            Vars.SetProprietes(oOldVars)
            oOldVars.Dispose()


            ' The table may now hold fewer variables than before, so any index past the end
            ' becomes -1, which TriMSH treats as no identifier. For example, Vars.Count = 3 and
            ' mIDIndex = 5 give -1. Only the upper bound is checked.
            If mValeurIndex >= Vars.Count Then mValeurIndex = -1
            If mIDIndex >= Vars.Count Then mIDIndex = -1
            If mIDOriIndex >= Vars.Count Then mIDOriIndex = -1
            If mIDDestIndex >= Vars.Count Then mIDDestIndex = -1

            ' Derives the shape file from the table path by swapping the extension, so
            ' "C:\d\f.selrazo" gives "C:\d\f.msh". PathTaSELRAZO must contain a dot, or Substring gets a
            ' negative length and throws.
            If Not System.IO.File.Exists(FichierSourceMSH) Then FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf(".")) & ".msh"
            Return True
        End Function 'ICoucheMSH

        ''' <summary>
        ''' Every branch that passes True to Save first numbers IndexPostionDansFichier from 1 to
        ''' Count in list order. The branches passing False keep the existing positions, because the
        ''' existing .selrazo is rebuilt or copied beside the new file.
        ''' </summary>
        Friend Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheMSH.SaveAs
            ' The dialog proposes the group name in the last visited folder and accepts only .msh
            ' files.
            Dim sf As New SaveFile
            sf.NomFichier = NomGR
            sf.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            sf.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            sf.IsValideNameCouche = True
            ' A cancelled dialog leaves the layer and its files untouched.
            If sf.ShowDialog = DialogResult.OK Then
                ' Chemin is the chosen name without its extension; ".selrazo" and ".msh" are appended
                ' to it.
                Dim Chemin As String = sf.FileName.Substring(0, sf.FileName.LastIndexOf("."))
                Dim Save As New MyMIGtoMSH
                Try
                    ' In the branches below, Save receives True when every shape is drawn, when
                    ' there is no table, or when the table's file is missing. It receives False
                    ' only when the table file exists and not all shapes are drawn, or when
                    ' nothing is drawn.
                    If IsDessine() Then
                        If IsAllDessine() Then
                            Dim j As Integer
                            For j = 0 To Count - 1
                                Item(j).IndexPostionDansFichier = j + 1
                            Next
                            ' The two ParentCarte arguments give the projection and original
                            ' bounds that the shapes are written with.
                            Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            If TaSELRAZO IsNot Nothing Then
                                If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                                    Dim i As Integer
                                    For i = 0 To Count - 1
                                        Item(i).IndexPostionDansFichier = i + 1
                                    Next
                                    Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                                Else
                                    ' If RecreerTableSELRAZO returns False, the current table file is
                                    ' copied instead, overwriting any file of that name.
                                    If Not RecreerTableSELRAZO(Chemin & ".selrazo") Then
                                        System.IO.File.Copy(TaSELRAZO.Fichier, Chemin & ".selrazo", True)
                                    End If
                                    Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                                End If
                            Else
                                Dim j As Integer
                                For j = 0 To Count - 1
                                    Item(j).IndexPostionDansFichier = j + 1
                                Next
                                Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            End If
                        End If
                    Else
                        If TaSELRAZO IsNot Nothing Then
                            If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                                Dim j As Integer
                                For j = 0 To Count - 1
                                    Item(j).IndexPostionDansFichier = j + 1
                                Next
                                Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                ' The copy is skipped when source and target are the same file,
                                ' compared without case, because File.Copy throws when a file is
                                ' copied onto itself.
                                If TaSELRAZO.Fichier.ToLower <> Chemin.ToLower & ".selrazo" Then System.IO.File.Copy(TaSELRAZO.Fichier, Chemin & ".selrazo", True)
                                Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            Dim j As Integer
                            For j = 0 To Count - 1
                                Item(j).IndexPostionDansFichier = j + 1
                            Next
                            Save.Save(Chemin, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                    ' After a save, the layer is bound to the new .selrazo, so that later edits go to
                    ' the saved copy rather than to the source table.
                    If System.IO.File.Exists(Chemin & ".selrazo") Then
                        ' The drawn flag is cleared because the saved files now match the layer.
                        SetDessine(False)
                        PathTaSELRAZO = Chemin & ".selrazo"
                        TaSELRAZO = New MyTable
                        TaSELRAZO.Fichier = Chemin & ".selrazo"
                        ' With IsReInitialise, the data panel is pointed at the saved group: the
                        ' list shows the name of TypeDeParent.Polygone, the group name is set, and
                        ' the panel is rebound.
                        If IsReInitialise Then
                            ParentCarte.mP.mPanelDC.ListeGroupe.Text = [Enum].GetName(GetType(Fonctions.TypeDeParent), Fonctions.TypeDeParent.Polygone)
                            ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.mP.DataBind(False)
                        End If
                    End If
                    ' The points are closed while FichierSourceMSH still names the old file, then
                    ' reopened from the new .msh. Flows, labels, legend and the final bitmap are
                    ' then redrawn in that order before the map is invalidated.
                    If System.IO.File.Exists(sf.FileName) Then
                        ClosePTS()
                        ClosePTSItems()
                        FichierSourceMSH = sf.FileName
                        SetDessine(False)
                        OpenPTS()
                        OpenPTSItems()
                        RedrawFlux()
                        RedrawEtiquettes()
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Catch ex As Exception
                    ' Any failure only shows its message, and steps already done before it, such
                    ' as file copies or rebinding, are not undone.
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
                End Try
            End If
        End Sub 'ICoucheMSH

        ''' <summary>
        ''' Follows the same branch rules as SaveAs, but for a given path and with the projection
        ''' and bounds of oC. It shows no dialog and does not reopen or redraw the layer.
        ''' </summary>
        Friend Sub SauverMSH(ByVal Path As String) Implements IAttributable.SauverMSH
            If oC Is Nothing Then Exit Sub
            ' Path must contain a dot, for example "C:\d\x.msh" gives Chemin "C:\d\x"; without
            ' one, Substring throws and the exception is caught below.
            Dim Chemin As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim Save As New MyMIGtoMSH
            Try
                If IsDessine() Then
                    If IsAllDessine() Then
                        Dim j As Integer
                        For j = 0 To Count - 1
                            Item(j).IndexPostionDansFichier = j + 1
                        Next
                        Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If TaSELRAZO IsNot Nothing Then
                            If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                                Dim i As Integer
                                For i = 0 To Count - 1
                                    Item(i).IndexPostionDansFichier = i + 1
                                Next
                                Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                            Else
                                If Not RecreerTableSELRAZO(Chemin & ".selrazo") Then
                                    System.IO.File.Copy(TaSELRAZO.Fichier, Chemin & ".selrazo", True)
                                End If
                                Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            Dim j As Integer
                            For j = 0 To Count - 1
                                Item(j).IndexPostionDansFichier = j + 1
                            Next
                            Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If TaSELRAZO IsNot Nothing Then
                        If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                            Dim j As Integer
                            For j = 0 To Count - 1
                                Item(j).IndexPostionDansFichier = j + 1
                            Next
                            Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If TaSELRAZO.Fichier.ToLower <> Chemin.ToLower & ".selrazo" Then System.IO.File.Copy(TaSELRAZO.Fichier, Chemin & ".selrazo", True)
                            Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        Dim j As Integer
                        For j = 0 To Count - 1
                            Item(j).IndexPostionDansFichier = j + 1
                        Next
                        Save.Save(Chemin, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                If System.IO.File.Exists(Chemin & ".selrazo") Then
                    SetDessine(False)
                    ' FichierSourceMSH is replaced only when its file is missing, so a layer that
                    ' already has a valid source keeps it.
                    If Not System.IO.File.Exists(FichierSourceMSH) AndAlso System.IO.File.Exists(Chemin & ".msh") Then FichierSourceMSH = Chemin & ".msh"
                    PathTaSELRAZO = Chemin & ".selrazo"
                    TaSELRAZO = New MyTable
                    TaSELRAZO.Fichier = Chemin & ".selrazo"
                    ' The table is rebound to the saved copy and then closed, so it is not left
                    ' open after the save.
                    TaSELRAZO.CloseTable()

                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
            End Try
        End Sub 'IAttributaire

        ''' <summary>
        ''' Exports only the selected items into Pref.selrazo and Pref.msh. The selected MyFlu
        ''' objects are moved into a temporary layer and saved through SauverMSH.
        ''' </summary>
        Public Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As ArrayList) Implements IAttributable.SauverMSHSelection
            ' An empty selection or a missing table does nothing.
            If ArrayIndexSelection.Count > 0 AndAlso TableSELRAZO IsNot Nothing Then
                Dim TmpFlux As New MyFlux
                TmpFlux.oC = oC
                TmpFlux.TableSELRAZO = New MyTable
                TmpFlux.TableSELRAZO.Fichier = Pref & ".selrazo"

                ' ouvars serves as the temporary table's structure and also as the row buffer that
                ' SetValues refills for each copied line.
                Dim ouvars As SELRAZO.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
                TmpFlux.TableSELRAZO.InitTab(ouvars)

                TmpFlux.FichierSourceMSH = FichierSourceMSH
                TmpFlux.mProjection = mProjection
                ' Rows are walked by 1-based file position. A row is taken only if the selection
                ' contains that Integer and the position is no greater than Count. For example,
                ' selection {2, 5}, N = 6 and Count = 4 copy row 2 and skip row 5.
                For i As Integer = 1 To TableSELRAZO.N
                    If ArrayIndexSelection.Contains(i) AndAlso i <= Count Then
                        Dim oFe As MyFlu = CType(ItemByPositionDansFichier(i), MyFlu)
                        If oFe IsNot Nothing Then
                            ' The item object itself is added to TmpFlux, and its owner reference
                            ' oFs is switched to the temporary layer.
                            oFe.oFs = TmpFlux
                            TmpFlux.Add(oFe)
                            ' The background settings of the temporary layer come from the first
                            ' item added.
                            If TmpFlux.Count = 1 Then TmpFlux.mBack.GetProprietesFromBackground(oFe.mBack)
                            Dim S() As String = TableSELRAZO.RecupLigneTexte(i)
                            ouvars.SetValues(S)
                            TmpFlux.TableSELRAZO.RempliTab(ouvars, True)
                        End If
                    End If
                Next
                ' The temporary table is completed and closed before SauverMSH runs, because
                ' SauverMSH rebinds the layer only when Pref.selrazo exists.
                TmpFlux.TableSELRAZO.RempliFin()
                TmpFlux.TableSELRAZO.CloseTable()

                ' The source table is closed after it has been read row by row.
                TableSELRAZO.CloseTable()

                ' Passing Pref with ".msh" makes SauverMSH take Pref as its Chemin, so both output
                ' files share that prefix.
                TmpFlux.SauverMSH(Pref & ".msh")
            End If
        End Sub 'IAttributaire


        ''' <summary>
        ''' Sorting needs a table and a defined identifier. The user picks the sort variables and an
        ''' output prefix, then the overload with the prefix, variables, table and IDIndex does the
        ''' work.
        ''' </summary>
        Public Sub TriMSH() Implements ICoucheMSH.TriMSH
            If oC Is Nothing Then Exit Sub
            If TaSELRAZO Is Nothing Then
                MsgBox("Aucun tableau de données n'est associé aux formes à trier. Vous devez d'abord enregistrer les formes au format .msh" & vbCrLf & "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Exit Sub
            End If
            If IDIndex = -1 Then
                MsgBox("Vous devez définir un identifiant des objets avant de procéder à cette manipulation" & vbCrLf & "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Exit Sub
            End If
            Dim frm As New MMTChoixByVars(TaSELRAZO.VariablesAttributs)
            If frm.ShowDialog = DialogResult.OK Then
                Dim S As String = frm.ByVars
                Dim d As String = oC.mP.SaveDialog_Prefixe(TaSELRAZO)
                ' An empty prefix from the save dialog is treated as a cancel.
                If d = Nothing Then
                    MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Tri de fond de carte")
                    Exit Sub
                End If
                TriMSH(d, S, TaSELRAZO, IDIndex)
            End If
        End Sub 'ICoucheMSH

        ''' <summary>
        ''' Proprietes définissant la projection du fond de carte
        ''' </summary>
        ''' <value>Projection</value>
        ''' <returns>Projection</returns>
        Public Property Projection() As IProjection Implements IProjectable.Projection
            Get
                Return mProjection
            End Get
            Set(ByVal value As IProjection)
                mProjection = value
            End Set
        End Property


        ''' <summary>
        ''' A projection is set only when the layer has none, and a clone of Pr is stored rather
        ''' than Pr itself.
        ''' </summary>
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection) Implements IProjectable.SetProjectionBeforeProjecting
            If mProjection Is Nothing Then mProjection = CType(Pr.Clone, IProjection)
        End Sub

        ''' <summary>
        ''' Recalcule l'emprise de la couche
        ''' </summary>
        Public Sub RecalculBounds() Implements IProjectable.RecalculBounds
            Dim FL As MyFlu
            For Each FL In List
            Next
            ReBuildSpatialIndex()
        End Sub

    End Class
End Namespace
