' This is a tool window for managing groups of flows kept in the map's layer list. It lists the
' group keys and the identifiers of the selected group, and lets the user add, rename, delete and
' edit groups and open identifier editors. The current choice is held in the SelGR and SelID text
' fields: the list handlers copy a pick into them only when it exists, and every button reads them
' back. Actions that change the drawing end with Redraw. OuvreFlux builds a new group from a table
' file chosen in a dialog, registers it under a unique name, then selects, activates and binds it.
Option Explicit On
Imports System.IO

Imports Selrazo.Carte.Couches.MyCoucheFactory
Imports Selrazo.Carte.Formes.Variables
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes.Dessin.Couches
Imports System.Resources
Imports Selrazo.Carte.Formes.Dessin.Calques
Imports Selrazo.Carte.Formes.Commandes.Fichiers
Imports Selrazo.Carte.Formes.Commandes.Editions

Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base
Imports Selrazo.Config.Déclarations
Imports Selrazo.Editeur
Imports Selrazo.Parseur

Namespace Formes.Dessin.Flux
Partial Public Class DessinFlux
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control that supplies the map (mCarte), the data panel, the progress bar and data
    ''' binding. It is set only when the constructor gets a non-null control.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Untyped, so it is late-bound. It is passed on to the identifier windows and used as this
    ''' window's owner.
    ''' </summary>
    Private mAppliForm
    ''' <summary>
    ''' The same object as mCC.mCarte.mListeCouches. Every group lookup, add and remove goes through
    ''' it, and it stays Nothing when no control was given.
    ''' </summary>
    Private mFlux As MyListeCouches
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not CC Is Nothing Then
            mCC = CC
            mFlux = mCC.mCarte.mListeCouches
            mAppliForm = Appliform
            ' TopMost together with Owner keeps this tool window above the application form.
            Me.TopMost = True
            Me.Owner = Appliform
        End If

    End Sub


    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

   
    Private Sub DessinFlux_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If a stored flag differs from the designer default, setting Checked raises
        ' CheckedChanged, which writes the same value back and redraws.
        IsDrawOnlyIntersect.Checked = mCC.mCarte.mListeCouches.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mListeCouches.IsLegend
        Init()
    End Sub


    Friend Sub Init()
        ReInitLGR()
    End Sub

    ''' <summary>
    ''' Rebuilds the group list from the keys of mCarte.Flux, while existence is tested against
    ''' mFlux. SelGR is kept if it is still a key; otherwise the first item is chosen. Choosing an
    ''' item raises ListeGR_SelectedIndexChanged, which sets SelGR and refreshes the identifiers.
    ''' </summary>
    Friend Sub ReInitLGR()
        Dim v As DictionaryEntry
        Dim R As System.Collections.IDictionaryEnumerator
        ListeGR.Items.Clear()
        R = mCC.mCarte.Flux.GetEnumerator
        While R.MoveNext
            v = R.Current
            ListeGR.Items.Add(v.Key)
        End While
        If mFlux.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        Else
            ' With an empty list and no valid SelGR, the list text is left unchanged.
            If ListeGR.Items.Count > 0 Then
                ListeGR.Text = ListeGR.Items(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Precondition: SelGR must name an existing group, because the group is fetched without a
    ''' check. Every caller here tests CleExiste first. Identifiers are read by position 0 to
    ''' Count-1, and SelID is kept or replaced by the first one.
    ''' </summary>
    Friend Sub ReInitLID()
        Dim lF As MyFlux
        Dim i As Integer
        lF = mFlux(SelGR.Text)
        ListeID.Items.Clear()
        For i = 0 To lF.Count - 1
            ListeID.Items.Add(lF(i).Identifiant)
        Next
        If lF.FluExiste(SelID.Text) Then
            ListeID.Text = SelID.Text
        Else
            If lF.Count > 0 Then
                ListeID.Text = ListeID.Items(0)
            End If
        End If

    End Sub
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        ' An unknown key clears SelGR, so the buttons that test CleExiste(SelGR) then do nothing.
        If mFlux.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte" + ".131")
            SelGR.Text = ""
        End If
    End Sub

    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        ' Identifiers are checked within the group named by SelGR, so a stale or empty SelGR
        ' clears SelID.
        If mFlux.CleExiste(SelGR.Text) Then
            With CType(mFlux(SelGR.Text), MyFlux)
                If .FluExiste(ListeID.Text) Then
                    SelID.Text = ListeID.Text
                Else
                    Info.Text = LANGMESSAGES.GetStringByNumber("Carte" + ".133")
                    SelID.Text = ""
                End If
            End With
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte" + ".133")
            SelID.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Adds a group only when the typed name is not already a key. The window is hidden during the
    ''' modal properties dialog. On Cancel it comes back and nothing is added. On OK the dialog's
    ''' properties are copied into the new MyFlux before it is attached and stored.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mFlux.CleExiste(AddGR.Text) Then
            Dim F As New MyFlux
            Dim Id As New DessinFluxProprietes(mCC.mCarte, F)
            Me.Visible = False
            If Id.ShowDialog = DialogResult.OK Then
                F.GetProprietesFromFlux(Id.mFlux)
                Me.Visible = True
            Else
                Me.Visible = True
                Exit Sub
            End If
            F.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe de flux a été ajouté"
            mFlux.Add(AddGR.Text, F)
            ' SelGR gets the upper-case form of the name. ReInitLGR keeps it selected only if
            ' CleExiste accepts that form.
            SelGR.Text = AddGR.Text.ToUpper()
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte" + ".132", "GR", AddGR.Text)
        End If
    End Sub


    ''' <summary>
    ''' Deletes after confirmation. ReInitLGR runs while SelGR still names the removed key, so the
    ''' list falls to its first item. The fields are cleared afterwards, so no group stays selected
    ''' until the user picks one.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mFlux.CleExiste(SelGR.Text) Then
            If LANGMESSAGES.GetOkCancel("Carte" + ".128", "GR", SelGR.Text) = DialogResult.OK Then
                mFlux.Remove(SelGR.Text)
                Info.Text = "Le groupe de réseaux a été supprimé"
                ReInitLGR()
                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
                Redraw()
            Else
                Info.Text = "Le groupe de flux n'a pas été supprimé"
            End If
        Else
            Info.Text = "Le groupe de flux n'a pas été supprimé"
        End If
    End Sub

    ''' <summary>
    ''' Edits the selected group in the properties dialog, and copies the values back and redraws
    ''' only on OK. The dialog is closed and the window shown again in both cases.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mFlux.CleExiste(SelGR.Text) Then
            Dim F As New DessinFluxProprietes(mCC.mCarte, mFlux(SelGR.Text))
            Me.Visible = False
            If F.ShowDialog = DialogResult.OK Then
                mFlux(SelGR.Text).ToFlux.GetProprietesFromFlux(F.mFlux)
                Redraw()
            End If
            F.Close()
            Me.Visible = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mFlux.CleExiste(SelGR.Text) Then
            ' If either the origin or the destination parent type is Aucun, the path editor is
            ' opened; otherwise the plain identifier editor is. Or is not short-circuit, so both
            ' properties are read.
            If mFlux(SelGR.Text).ToFlux.TypeDeFluORI = Fonctions.TypeDeParent.Aucun _
                Or mFlux(SelGR.Text).ToFlux.TypeDeFluDEST = Fonctions.TypeDeParent.Aucun Then
                Dim L As DessinFluxIdentifiantsChemin
                L = New DessinFluxIdentifiantsChemin(Me, mAppliForm, mCC, mFlux(SelGR.Text))
                L.Show()
            Else
                Dim L As DessinFluxIdentifiant
                L = New DessinFluxIdentifiant(Me, mAppliForm, mCC, mFlux(SelGR.Text))
                L.Show()
            End If
            Me.Visible = False
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte" + ".131")
        End If
    End Sub

    ''' <summary>
    ''' Same editor choice as Button2_Click, but the chosen MyFlu is passed too. Nothing opens, and
    ''' the window stays visible, when SelID is not in the group.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If mFlux.CleExiste(SelGR.Text) Then
            Dim L As DessinFluxIdentifiant
            If mFlux(SelGR.Text).ToFlux.FluExiste(SelID.Text) Then
                If mFlux(SelGR.Text).ToFlux.TypeDeFluORI = Fonctions.TypeDeParent.Aucun _
                    Or mFlux(SelGR.Text).ToFlux.TypeDeFluDEST = Fonctions.TypeDeParent.Aucun Then
                    Dim F As DessinFluxIdentifiantsChemin
                    F = New DessinFluxIdentifiantsChemin(Me, mAppliForm, mCC, mFlux(SelGR.Text), mFlux(SelGR.Text)(SelID.Text))
                    F.Show()
                Else
                    L = New DessinFluxIdentifiant(Me, mAppliForm, mCC, mFlux(SelGR.Text), mFlux(SelGR.Text)(SelID.Text))
                    L.Show()
                End If
                Me.Visible = False
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mFlux.CleExiste(SelGR.Text) Then
            If mFlux(SelGR.Text).ToFlux.FluExiste(SelID.Text) Then
                ' The message is built before the removal, while SelGR and SelID still hold the
                ' names. ReInitLID then falls back to the first remaining identifier.
                Info.Text = "L'identifiant " + SelID.Text + " associé au groupe de flux " + SelGR.Text + " a bien été supprimé"
                mFlux(SelGR.Text).Remove(SelID.Text)
                ReInitLID()
                Redraw()
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte" + ".131")
        End If
    End Sub

    ''' <summary>
    ''' Renames a group by cloning it, removing the old key and adding the clone under the new name.
    ''' Four conditions must hold: a valid selection, a non-empty new name, a name not yet used, and
    ''' confirmation. SelGR still holds the old name, so ReInitLGR selects the first item. Renaming
    ''' A to B does not leave B selected.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mFlux.CleExiste(SelGR.Text) Then
            If AddGR.Text <> "" Then
                If Not mFlux.CleExiste(AddGR.Text) Then
                    If LANGMESSAGES.GetOkCancel("Carte" + ".129", "GR", SelGR.Text) = DialogResult.OK Then
                        Dim F As MyFlux
                        F = mFlux(SelGR.Text).Clone
                        mFlux.Remove(SelGR.Text)
                        mFlux.Add(AddGR.Text, F)
                        ReInitLGR()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renames an identifier in place by setting Identifiant on the existing MyFlu. It needs a
    ''' valid group and identifier, and a non-empty new name not already present in the group.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If mFlux.CleExiste(SelGR.Text) Then
            With CType(mFlux.Item(SelGR.Text), MyFlux)
                If .FluExiste(SelID.Text) Then
                    If AddID.Text <> "" Then
                        If Not .FluExiste(AddID.Text) Then
                            Dim L As MyFlu = .Item(SelID.Text)
                            L.Identifiant = AddID.Text
                            ReInitLID()
                        End If
                    End If
                End If
            End With
        End If

    End Sub
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreFlux()
    End Sub
    ''' <summary>
    ''' Builds a new flow group from a table file. It takes a unique group name from the file name,
    ''' reads one MyFlu per table row, sets the column indices and analysis type from the dialog,
    ''' then selects, activates and binds the group.
    ''' </summary>
    Friend Sub OuvreFlux()
        Dim M As New Selrazo.Data.MyTable
        Dim Cd As MMTChoixFlux
        Dim ValChp As String
        Dim LValeursDico As String()
        Dim LblP1 As Selrazo.Carte.Couches.MyFlux
        Dim IndiceVal As Integer
        Dim IndiceORI, IndiceDEST As Integer
        Dim Nom1 As String
        Cd = New MMTChoixFlux(mCC.mCarte)
        If Cd.ShowDialog() = DialogResult.Cancel Then Exit Sub
        M.Fichier = Cd.MmtOuvre1.Fichier
        If File.Exists(M.Fichier) Then
            Dim Ficinfo As New System.IO.FileInfo(M.Fichier)
            ' A file name with no dot is used whole.
            Nom1 = System.IO.Path.GetFileNameWithoutExtension(Ficinfo.Name)
            ' Unique name: with "trafic" and "trafic0" taken, the loop tries "trafic0" and then
            ' settles on "trafic1".
            Dim MyNom As String = Nom1
            Dim i As Integer = 0
            While mCC.mCarte.mListeCouches.CleExiste(Nom1)
                Nom1 = MyNom + i.ToString
                i += 1
            End While
            LblP1 = New Selrazo.Carte.Couches.MyFlux
            ' The group is registered before it is filled; LblP1 is the same object completed
            ' below.
            mCC.mCarte.mListeCouches.Add(Nom1, LblP1)

            Dim Var As Selrazo.Parseur.MyVariables = M.VariablesAttributs
            Dim IndiceVar As Integer = Var.IndiceVariable(Cd.ID)
            ' If the chosen ID column is missing, a new ID variable is created in the file under a
            ' free name based on "ID". MyFichier gets mCC's handle only around that call. The
            ' variables are then read again, and the index is looked up by the new name.
            If IndiceVar = -1 Then
                Dim p As String
                Dim VName As String = M.VariablesAttributs().GetFreeName("ID")

                p = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(M.Fichier)
                MyFichier.SetHandle(mCC)
                MyFichier.CreateIDVar(p, p, VName)
                MyFichier.RemoveHandle(mCC)

                M.Fichier = M.Fichier
                Var = M.VariablesAttributs()
                IndiceVar = Var.IndiceVariable(VName)
            End If
            ' Any of these indices is -1 when the name is not a column. Only IndiceVal is tested,
            ' at the end.
            IndiceORI = Var.IndiceVariable(Cd.IDOri)
            IndiceDEST = Var.IndiceVariable(Cd.IDDest)
            IndiceVal = Var.IndiceVariable(Cd.Valeur)
            ' Table rows are numbered from 1 to M.N, and each row number is stored as the item's
            ' position in the file. The For loop reassigns i, which the name loop used.
            For i = 1 To M.N

                LValeursDico = M.RecupLigneTexte(i)
                ValChp = LValeursDico(IndiceVar)
                Dim Identifiant As New MyFlu
                Identifiant.Identifiant = ValChp
                Identifiant.IndexPostionDansFichier = i
                Identifiant.IsDessine = False
                LblP1.AddIfNotExist(Identifiant)
            Next
            LblP1.SetParentCarte(mCC.mCarte)
            ' The group gets its own table on the same file, separate from M, which is closed
            ' below. Its variables are imported from that table. The end of the method indexes
            ' these variables with IndiceVal found in M, so both are taken to share column order.
            LblP1.TableSELRAZO = New Selrazo.Data.MyTable
            LblP1.TableSELRAZO.Fichier = M.Fichier
            LblP1.Variables = New Selrazo.Carte.Base.Variables.MyVariables
            LblP1.Variables.AddImport(LblP1.TableSELRAZO.VariablesAttributs)
            LblP1.SetIDIndex(IndiceVar)
            ' The parent type text is parsed without regard to case. Enum.Parse raises
            ' ArgumentException if the text names no TypeDeParent member.
            LblP1.SetIDOriIndex(IndiceORI, CType([Enum].Parse(GetType(Fonctions.TypeDeParent), Cd.MmtSelectFlux1.ParentORI.Text, True), Fonctions.TypeDeParent), Cd.MmtSelectFlux1.GRORI.Text)
            LblP1.SetIDDestIndex(IndiceDEST, CType([Enum].Parse(GetType(Fonctions.TypeDeParent), Cd.MmtSelectFlux1.ParentDEST.Text, True), Fonctions.TypeDeParent), Cd.MmtSelectFlux1.GRDest.Text)
            LblP1.SetValeurIndex(IndiceVal)
            ' When none of the three options is checked, TypeAnalyse keeps whatever value the new
            ' MyFlux started with.
            If Cd.MmtSelectFlux1.Discretisation.Checked Then
                LblP1.TypeAnalyse = TypeAnalyseEnum.Discretisation
            ElseIf Cd.MmtSelectFlux1.TailleProportionnelle.Checked Then
                LblP1.TypeAnalyse = TypeAnalyseEnum.Proportionnelle
            ElseIf Cd.MmtSelectFlux1.Discret_Proportion.Checked Then
                LblP1.TypeAnalyse = TypeAnalyseEnum.Discret_et_Proportionnelle
            End If
            M.CloseTable()
            ' SelGR must name the new group before ReInitLGR, so the lists show it, and before
            ' Button3_Click, which activates the layer by that name.
            SelGR.Text = Nom1
            ReInitLGR()
            Button3_Click(Nothing, Nothing)
            mCC.DataBind(False)
            ' A value column hands its variable name to the control. Without one, the map is just
            ' redrawn.
            If IndiceVal > -1 Then
                mCC.SetValeurVar(LblP1.Variables(IndiceVal).Nom)
            Else
                Redraw()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Loads a group from a table with FLUX, IDORI and IDDEST columns. Rows are read only when all
    ''' three exist; each creates a flow or updates the one with the same FLUX name. A file name
    ''' without a dot makes LastIndexOf return -1, and Substring(0, -1) raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Sub OuvreGroupeFlux_old(ByVal Path As String, ByVal Redessine As Boolean)
        Dim Ficinfo As FileInfo
        Dim Nom1 As String
        Dim Lgr As MyFlux
        Dim Mmt As New Selrazo.Data.MyTable
        Mmt.Fichier = Path
        Dim variable As Selrazo.Parseur.MyVariables
        Dim VariableEXPReponse As Selrazo.Parseur.MyVariables = Mmt.VariablesAttributs
        variable = Mmt.VariablesAttributs
        Dim indiceFLUX As Boolean = variable.VariableExiste("FLUX")
        Dim indiceTYPE As Boolean = variable.VariableExiste("TYPE")
        Dim indiceIDORI As Boolean = variable.VariableExiste("IDORI")
        Dim indiceIDDEST As Boolean = variable.VariableExiste("IDDEST")
        Ficinfo = New FileInfo(Path)
        Nom1 = Ficinfo.Name.Substring(0, Ficinfo.Name.LastIndexOf("."))
        If mCC.mCarte.mListeCouches.CleExiste(Nom1) Then
            Nom1 = mCC.mCarte.mListeCouches.GetFreeGroupe(Nom1)
        End If
        Lgr = New MyFlux
        mCC.mCarte.mListeCouches.Add(Nom1, Lgr)
        ' The group is fetched back from the layer list after adding, and the rows fill that
        ' instance.
        Lgr = mCC.mCarte.mListeCouches.Item(Nom1)
        For i As Integer = 1 To Mmt.N
            Dim lign() As String = Mmt.RecupLigneTexte(i)
            If indiceFLUX And indiceIDORI And indiceIDDEST Then
                Dim NomFLX As String
                NomFLX = lign(variable.IndiceVariable("FLUX"))
                If Lgr.FluExiste(NomFLX) Then
                    Dim r As MyFlu
                    r = Lgr.Item(NomFLX)
                    r.Identifiant = NomFLX
                    r.IDOri = lign(variable.IndiceVariable("IDORI"))
                    r.IDDest = lign(variable.IndiceVariable("IDDEST"))
                Else
                    Dim r As MyFlu
                    r = New MyFlu
                    r.Identifiant = NomFLX
                    r.IDOri = lign(variable.IndiceVariable("IDORI"))
                    r.IDDest = lign(variable.IndiceVariable("IDDEST"))
                    Lgr.AddIfNotExist(r)
                End If
            End If
            ' This runs once per row, including rows that are skipped.
            Lgr.ChangeProprietesItems()
        Next
        Lgr.SetParentCarte(mCC.mCarte)
        Mmt.CloseTable()
        If Redessine Then Redraw()
    End Sub

    ''' <summary>
    ''' Two progress steps: flows are redrawn first, then the final bitmap is composed from them.
    ''' Invalidating P makes the control repaint.
    ''' </summary>
    Friend Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        mCC.mCarte.RedrawFlux(False)
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Closing returns the map control to normal mode before the window goes away.
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.Invalidate()
        Me.Close()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.Visible = False
        ' Redraws only when the legend dialog returns True. The window is shown again either way.
        If mCC.mCarte.mListeCouches.Legende.SetProprietes() Then
            Redraw()
        End If
        Me.Visible = True
    End Sub

    Private Sub IsLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        ' The guard covers the case where the constructor got no control and mFlux stayed Nothing.
        ' Each toggle redraws at once.
        If mFlux IsNot Nothing Then
            mFlux.IsLegend = IsLegend.Checked
            Redraw()
        End If
    End Sub

    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        If mFlux IsNot Nothing Then
            mFlux.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Makes the selected group the active one in the data panel, using the Flux parent type name
    ''' and the group key. A group without a data table only triggers warning .130.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mFlux.CleExiste(SelGR.Text) Then
            Dim F As MyFlux = mFlux(SelGR.Text)
            If F IsNot Nothing Then
                If Not (F.TableSELRAZO Is Nothing) Then
                    mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Flux.ToString
                    mCC.mPanelDC.NomGroupe.Text = SelGR.Text
                Else
                    LANGMESSAGES.GetAvertissement("Carte" + ".130", "GR", SelGR.Text)
                End If
            End If
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerFluxGroupeSous(SelGR.Text)

    End Sub
    ''' <summary>
    ''' Saves the group under a chosen file. On success it makes NomGR the selection, reopens its
    ''' values and rebinds the control. Nothing changes when saving returns False.
    ''' </summary>
    Friend Sub EnregistrerFluxGroupeSous(ByVal NomGR As String)
        If mFlux.EnregistrerGroupeSous(NomGR) Then
            SelGR.Text = NomGR
            Button12_Click(Nothing, Nothing)
            mCC.DataBind(False)
        End If
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        OuvreValeursFlux(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Also sets SelGR as a side effect. An unknown key returns before anything changes.
    ''' </summary>
    Friend Sub OuvreValeursFlux(ByVal NomGr As String)
        If Not mFlux.CleExiste(NomGr) Then Exit Sub
        Dim Rs1 As MyFlux
        SelGR.Text = NomGr
        Rs1 = mFlux(NomGr)
        If Rs1 IsNot Nothing Then
            Rs1.OuvreValeurs()
        End If
    End Sub

    ''' <summary>
    ''' Passes the compile request straight to the map control instead of raising this window's
    ''' Compile event.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        mCC.onCompile(Code, Silent, Forced)
    End Sub
End Class
End Namespace
