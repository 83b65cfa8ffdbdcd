' Collects the settings for a distance matrix and passes them to
' Base.MyIntersection.SetMatriceDistance when the user confirms. Three radio buttons choose the
' mode. RAdr reads address columns from one origin layer. RLoc adds a typed address to those
' columns. The remaining mode pairs an origin with a destination and asks for a projection. Load
' fills the parent-type combos, each selection change rebuilds the group and column lists, and
' Button1 runs Valide, which starts the export before the dialog closes. Every binder and GetIA
' reads the map held in mCarte, which the constructor sets.
Imports Selrazo.Geocodage.MyNetDistance
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes.Transformations


Namespace Formes.Distances
Partial Public Class DistanceMatrice
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Starts True and is set to False only as the last step of the Load handler, once both parent
    ''' combos are filled.
    ''' </summary>
    Public Lock As Boolean = True
    ''' <summary>
    ''' Map given to the constructor; the group binders exit early while it is Nothing, and GetIA
    ''' returns it directly for the Carte parent type.
    ''' </summary>
    Private mCarte As MyCartes


#Region "Initialisations"

    ''' <summary>
    ''' Fills ModeTransport with every transport enum name and preselects Voiture, then stores the
    ''' map.
    ''' </summary>
    Public Sub New(ByVal Carte As MyCartes)
        ' Cet appel est requis par le Concepteur.
        InitializeComponent()

        Dim S As String

        Me.ModeTransport.Items.Clear()
        For Each S In [Enum].GetNames(GetType(MyGeoDistance.ModeTransport))
            Me.ModeTransport.Items.Add(S)
        Next
        Me.ModeTransport.Text = MyGeoDistance.ModeTransport.Voiture.ToString

        mCarte = Carte

        ' GrAdresse is moved onto GroupDest's position, so the address panel appears in the slot
        ' the destination panel leaves when RAdr or RLoc hides it.
        GrLoc.Visible = False
        GrAdresse.Location = GroupDest.Location
        GrAdresse.Visible = False
        ' Ajoutez toute initialisation après l'appel InitializeComponent().

    End Sub


#End Region

#Region "General"


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Valide both checks the inputs and runs the export. Only a True result closes the dialog
        ' with OK; otherwise the "Carte.127" warning is shown and the dialog stays open.
        If Valide() Then

            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Else
            Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.127")
        End If

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Function Valide() As Boolean
        ' With no output path, nothing is looked up or written.
        If Fichier.Text = "" Then Return False

        ' Resolved for every mode; the Enum.Parse inside GetIA throws if ParentORI holds no
        ' TypeDeParent name.
        Dim ParentO As MyCoucheFactory = GetIA(ParentORI.Text, GRORI.Text)
        If RAdr.Checked Then

            Dim M As MyGeoDistance.ModeTransport = MyGeoDistance.ModeTransport.Voiture
            ' The TryParse result is not checked. When parsing fails, .NET writes the enum's
            ' default value into M, replacing the Voiture preset.
            [Enum].TryParse(Of MyGeoDistance.ModeTransport)(Me.ModeTransport.Text, M)

            ' The address modes need the origin's attribute table, because the TAdresse, TCP,
            ' TVille and TPays combos name its columns.
            If ParentO Is Nothing Then Return False
            If ParentO.TableSELRAZO Is Nothing Then Return False

            ' RAdr passes only the four column names, so each address comes from the origin's own
            ' records.
            Base.MyIntersection.SetMatriceDistance(ParentO, Fichier.Text, TAdresse.Text, TCP.Text, TVille.Text, TPays.Text, M)
        ElseIf RLoc.Checked Then


            Dim M As MyGeoDistance.ModeTransport = MyGeoDistance.ModeTransport.Voiture
            [Enum].TryParse(Of MyGeoDistance.ModeTransport)(Me.ModeTransport.Text, M)

            If ParentO Is Nothing Then Return False
            If ParentO.TableSELRAZO Is Nothing Then Return False
            ' RLoc passes the typed Adresse, CP, Ville and Pays text before the same four column
            ' names.
            Base.MyIntersection.SetMatriceDistance(ParentO, Fichier.Text, Adresse.Text, CP.Text, Ville.Text, Pays.Text, TAdresse.Text, TCP.Text, TVille.Text, TPays.Text, M)


        Else
            ' The destination is resolved the same way as the origin. If the projection dialog is
            ' cancelled, Pr stays Nothing and is still passed along with the map's own projection.
            Dim ParentD As MyCoucheFactory = GetIA(ParentDEST.Text, GRDest.Text)
            Dim Chp As New ChoixProj(mCarte.Projection)
            Dim Pr As IProjection = Nothing
            If Chp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Pr = Chp.mPr
            End If
            Base.MyIntersection.SetMatriceDistance(mCarte, Fichier.Text, ParentO, ParentD, mCarte.Projection, Pr)
        End If


        ' Reached after whichever branch called SetMatriceDistance.
        Return True
    End Function
    ''' <summary>
    ''' Gr must be a TypeDeParent name. For Carte the map itself is returned and Nom is ignored; for
    ''' any other type Nom is used as a key into mCarte.mListeCouches. For example, Gr "Carte"
    ''' returns mCarte whatever GRORI holds.
    ''' </summary>
    Private Function GetIA(ByVal Gr As String, ByVal Nom As String) As MyCoucheFactory
        Dim ParentO As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), Gr), Fonctions.TypeDeParent)

        Select Case ParentO
            Case Fonctions.TypeDeParent.Carte
                Return mCarte
            Case Else

                Return mCarte.mListeCouches(Nom)
        End Select

    End Function

    ''' <summary>
    ''' Both parent combos get every TypeDeParent name and start on Carte, so the origin and
    ''' destination both default to the whole map.
    ''' </summary>
    Private Sub DessinFluxProprietes_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim S As String

        ParentORI.Items.Clear()
        ParentDEST.Items.Clear()
        For Each S In [Enum].GetNames(GetType(Fonctions.TypeDeParent))
            ParentORI.Items.Add(S)
            ParentDEST.Items.Add(S)



        Next
        ParentORI.Text = Fonctions.TypeDeParent.Carte.ToString
        ParentDEST.Text = Fonctions.TypeDeParent.Carte.ToString
        Lock = False
    End Sub


    Private Sub ParentDEST_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ParentDEST.SelectedIndexChanged
        Me.BindNomGroupesDEST()

    End Sub

    ''' <summary>
    ''' Groups are rebound before columns, so BindAdresses resolves the origin from the refreshed
    ''' GRORI selection.
    ''' </summary>
    Private Sub ParentORI_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        BindNomGroupesORI()
        BindAdresses()

    End Sub

    Private Sub GRORI_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles GRORI.SelectedIndexChanged
        BindAdresses()
    End Sub


    ''' <summary>
    ''' Runs only in RAdr or RLoc mode. The leading blank item lets a field stay unset. Every
    ''' attribute name goes into all four combos, and all four are reset to blank. If the origin or
    ''' its table is Nothing, the previous lists are left as they were.
    ''' </summary>
    Public Sub BindAdresses()
        If RAdr.Checked OrElse RLoc.Checked Then
            Dim ParentO As MyCoucheFactory = GetIA(ParentORI.Text, GRORI.Text)
            If ParentO IsNot Nothing Then
                If ParentO.TableSELRAZO IsNot Nothing Then
                    TAdresse.Items.Clear()
                    TCP.Items.Clear()
                    TVille.Items.Clear()
                    TPays.Items.Clear()

                    TAdresse.Items.Add("")
                    TCP.Items.Add("")
                    TVille.Items.Add("")
                    TPays.Items.Add("")


                    For i As Integer = 0 To ParentO.TableSELRAZO.VariablesAttributs.Count - 1
                        Dim Var As Selrazo.Parseur.MyVariable = ParentO.TableSELRAZO.VariablesAttributs()(i)
                        TAdresse.Items.Add(Var.Nom)
                        TCP.Items.Add(Var.Nom)
                        TVille.Items.Add(Var.Nom)
                        TPays.Items.Add(Var.Nom)
                    Next
                    TAdresse.Text = ""
                    TCP.Text = ""
                    TVille.Text = ""
                    TPays.Text = ""
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Refreshes the origin list first, then the destination list.
    ''' </summary>
    Public Sub BindNomGroupes()
        BindNomGroupesORI()
        BindNomGroupesDEST()
    End Sub

    ''' <summary>
    ''' Enum.Parse throws on empty or unknown text in ParentORI. For Carte the group combo and its
    ''' label are hidden and the list stays empty; any other type lists the keys of the matching map
    ''' collection.
    ''' </summary>
    Public Sub BindNomGroupesORI()
        If mCarte Is Nothing Then Exit Sub
        Dim ParentT As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), ParentORI.Text), Fonctions.TypeDeParent)

        'Désaffectation des valeurs passées de la liste
        GRORI.Items.Clear()

        Select Case ParentT
            Case Fonctions.TypeDeParent.Carte
                GRORI.Visible = False
                LORI.Visible = False
            Case Else
                GRORI.Visible = True
                LORI.Visible = True
        End Select
        Select Case ParentT
            Case Fonctions.TypeDeParent.Carte
            Case Fonctions.TypeDeParent.Point
                For Each Ele As DictionaryEntry In mCarte.Points
                    GRORI.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Flux
                For Each Ele As DictionaryEntry In mCarte.Flux
                    GRORI.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Polygone

                For Each Ele As DictionaryEntry In mCarte.Polygones
                    GRORI.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Reseau
                For Each Ele As DictionaryEntry In mCarte.Reseaux
                    GRORI.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Cercle
                For Each Ele As DictionaryEntry In mCarte.Cercles
                    GRORI.Items.Add(Ele.Key)
                Next
        End Select
        ' Preselecting the first key gives GetIA a name to look up without any user action.
        If GRORI.Items.Count > 0 Then GRORI.Text = GRORI.Items(0)
    End Sub

    ''' <summary>
    ''' Same as BindNomGroupesORI, but for the destination combos GRDest and LDest.
    ''' </summary>
    Public Sub BindNomGroupesDEST()
        If mCarte Is Nothing Then Exit Sub
        Dim ParentT As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), ParentDEST.Text), Fonctions.TypeDeParent)

        'Désaffectation des valeurs passées de la liste
        GRDest.Items.Clear()

        Select Case ParentT
            Case Fonctions.TypeDeParent.Carte
                GRDest.Visible = False
                LDest.Visible = False
            Case Else
                GRDest.Visible = True
                LDest.Visible = True
        End Select
        Select Case ParentT
            Case Fonctions.TypeDeParent.Carte
            Case Fonctions.TypeDeParent.Point
                For Each Ele As DictionaryEntry In mCarte.Points
                    GRDest.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Flux
                For Each Ele As DictionaryEntry In mCarte.Flux
                    GRDest.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Polygone

                For Each Ele As DictionaryEntry In mCarte.Polygones
                    GRDest.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Reseau
                For Each Ele As DictionaryEntry In mCarte.Reseaux
                    GRDest.Items.Add(Ele.Key)
                Next
            Case Fonctions.TypeDeParent.Cercle
                For Each Ele As DictionaryEntry In mCarte.Cercles
                    GRDest.Items.Add(Ele.Key)
                Next
        End Select
        If GRDest.Items.Count > 0 Then GRDest.Text = GRDest.Items(0)
    End Sub

#End Region

    ''' <summary>
    ''' Fichier changes only when the save dialog returns OK; Valide then refuses to run while it is
    ''' still empty.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim SV As New Selrazo.Windows.Forms.Librairies.SaveFile
        SV.Filter = Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.8")
        SV.IsValideNameCouche = True
        If SV.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Fichier.Text = SV.FileName
        End If
    End Sub

    ''' <summary>
    ''' The paired mode needs both origin and destination panels. The transport choice is hidden
    ''' because Valide does not pass it to this mode.
    ''' </summary>
    Private Sub RVol_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RVol.CheckedChanged

        GrAdresse.Visible = False
        GrLoc.Visible = False
        GroupDest.Visible = True
        GroupOrigine.Visible = True
        lblTransport.Visible = False
        ModeTransport.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the address column panel in place of the destination, then rebinds the columns now
    ''' that RAdr.Checked lets BindAdresses proceed.
    ''' </summary>
    Private Sub RAdr_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RAdr.CheckedChanged
        GrAdresse.Visible = True
        GroupOrigine.Visible = True
        GroupDest.Visible = False
        GrLoc.Visible = False
        lblTransport.Visible = True
        ModeTransport.Visible = True

        Me.BindAdresses()
    End Sub

    ''' <summary>
    ''' Like RAdr, but GrLoc is also shown so the typed address RLoc passes can be entered.
    ''' </summary>
    Private Sub RLoc_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RLoc.CheckedChanged
        GrAdresse.Visible = True
        GroupOrigine.Visible = True
        GroupDest.Visible = False
        GrLoc.Visible = True
        lblTransport.Visible = True
        ModeTransport.Visible = True

        Me.BindAdresses()
    End Sub
End Class
End Namespace
