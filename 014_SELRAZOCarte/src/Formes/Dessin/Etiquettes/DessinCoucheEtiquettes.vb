' A dialog that chooses the parent object of a label layer on a map: the user picks a parent type,
' then one named member of the map's matching collection, and a button builds a new label for that
' parent. The first constructor only takes the map, while the second also takes an existing label,
' keeps its clone and hides the parent-choice controls. Load fills the type list, shows the
' current label through InitEtiquette, then clears IsLoad so that later type changes rebuild the
' name list. The OK button closes the dialog only when IsValide passes.
Namespace Formes.Dessin.Etiquettes
Public Class DessinCoucheEtiquettes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public mEtiquette As SELRAZO.Carte.Couches.MyEtiquette
    Public mCarte As SELRAZO.Carte.Base.MyCartes
    ''' <summary>
    ''' Stays True until Load ends, so the SelectedIndexChanged handler ignores the changes Load
    ''' itself makes to ParentDEST.
    ''' </summary>
    Dim IsLoad As Boolean = True

    Public Sub New(ByVal Cs As SELRAZO.Carte.Base.MyCartes)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        mCarte = Cs
    End Sub

    Public Sub New(ByVal Cs As SELRAZO.Carte.Base.MyCartes, ByVal Et As SELRAZO.Carte.Couches.MyEtiquette)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' When editing an existing label, the parent type and name controls are hidden, so the
        ' parent is only shown through InitEtiquette.
        Label15.Visible = False
        LDest.Visible = False
        GRDest.Visible = False
        ParentDEST.Visible = False

        ' The dialog keeps the result of Clone and not the object passed in.
        mEtiquette = Et.Clone

        mCarte = Cs
    End Sub

    Private Sub DessinCoucheEtiquettes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ParentDEST.Items.Clear()

        ' Every name of TypeDeParent becomes an entry, and Carte is preselected while IsLoad is
        ' still True, so no name list is built yet.
        For Each TypeDeParent As String In [Enum].GetNames(GetType(Fonctions.TypeDeParent))
            ParentDEST.Items.Add(TypeDeParent)
        Next
        ParentDEST.Text = Fonctions.TypeDeParent.Carte.ToString

        Me.InitEtiquette()

        IsLoad = False
    End Sub


  

    Public Sub InitEtiquette()
        ' With the first constructor no label exists, so the controls keep their load defaults.
        If mEtiquette Is Nothing Then Exit Sub
        If Not mEtiquette.ParentObjet Is Nothing Then
            ' DirectCast throws InvalidCastException if the parent does not implement
            ' IAttributable. The type is written first so that BindNomGroupes lists the right
            ' collection before NomCouche is selected in it.
            With DirectCast(mEtiquette.ParentObjet, Base.Divers.IAttributable)
                ParentDEST.Text = .TypeParent.ToString

                Me.BindNomGroupes()
                GRDest.Text = .NomCouche
            End With
        End If


        LabelCouche.Text = mEtiquette.Label
    End Sub

    Public Property Etiquette() As Carte.Couches.MyEtiquette
        Get
            Return mEtiquette
        End Get
        Set(ByVal value As Carte.Couches.MyEtiquette)
            mEtiquette = value.Clone()
            InitEtiquette()
        End Set
        
    End Property

  

    ''' <summary>
    ''' Each check relies on the one before it: a created layer, then its parent, then the parent's
    ''' TableSELRAZO. The first failure shows a message and returns False.
    ''' </summary>
    Private Function IsValide() As Boolean
        If mEtiquette Is Nothing Then
            MsgBox("Vous devez sélectionner une couche d'objets", MsgBoxStyle.Information, "Etiquettes")
            Return False
        End If

        If mEtiquette.ParentObjet Is Nothing Then
            MsgBox("Vous devez sélectionner une couche d'objets", MsgBoxStyle.Information, "Etiquettes")
            Return False
        End If

        If mEtiquette.ParentObjet.TableSELRAZO Is Nothing Then
            MsgBox("La couche d'objets doit être enregistrée au format .msh," & vbCrLf & "il n'y a pas d'attributs disponibles (.selrazo)", MsgBoxStyle.Information, "Etiquettes")
            Return False
        End If
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' When IsValide fails, its message is shown and the dialog stays open.
        If Me.IsValide Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ParentDEST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentDEST.SelectedIndexChanged
        If IsLoad Then Exit Sub
        BindNomGroupesDEST()

    End Sub

    Public Sub BindNomGroupes()
        BindNomGroupesDEST()
    End Sub

    Public Sub BindNomGroupesDEST()
        If mCarte Is Nothing Then Exit Sub

        ' ParentDEST.Text must be exactly one of the enum names; any other text makes Parse throw
        ' ArgumentException.
        Dim TypeDEST As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), ParentDEST.Text)

        GRDest.Items.Clear()
        Dim Ville As DictionaryEntry
        Dim Flux As DictionaryEntry
        Dim Polygone As DictionaryEntry
        Dim Reseau As DictionaryEntry
        Dim Cercle As DictionaryEntry
        ' Carte needs no member name, so the name list and its label are hidden; every other type
        ' shows them.
        Select Case TypeDEST
            Case Fonctions.TypeDeParent.Carte
                GRDest.Visible = False
                LDest.Visible = False
            Case Else
                GRDest.Visible = True
                LDest.Visible = True
        End Select

        Select Case TypeDEST
            Case Fonctions.TypeDeParent.Carte

            Case Fonctions.TypeDeParent.Point
                ' Only the keys of each entry are listed, and Button5 later uses the selected key
                ' to look the object up in the same collection.
                For Each Ville In mCarte.Points
                    GRDest.Items.Add(Ville.Key)
                Next
            Case Fonctions.TypeDeParent.Flux
                For Each Flux In mCarte.Flux
                    GRDest.Items.Add(Flux.Key)
                Next
            Case Fonctions.TypeDeParent.Polygone
                For Each Polygone In mCarte.Polygones
                    GRDest.Items.Add(Polygone.Key)
                Next
            Case Fonctions.TypeDeParent.Reseau
                For Each Reseau In mCarte.Reseaux
                    GRDest.Items.Add(Reseau.Key)
                Next
            Case Fonctions.TypeDeParent.Cercle
                For Each Cercle In mCarte.Cercles
                    GRDest.Items.Add(Cercle.Key)
                Next
        End Select
        ' The first name is preselected; with an empty collection nothing is selected and GRDest
        ' keeps its previous text.
        If GRDest.Items.Count > 0 Then
            GRDest.Text = GRDest.Items(0)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim MyParent As Base.Divers.IEtiquettable
        ' For Carte the map itself becomes the parent; each other type looks up the selected name
        ' in its collection.
        Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), ParentDEST.Text), Fonctions.TypeDeParent)
            Case Fonctions.TypeDeParent.Carte

                MyParent = mCarte
            Case Fonctions.TypeDeParent.Point

                MyParent = mCarte.Points(GRDest.Text)
            Case Fonctions.TypeDeParent.Flux

                MyParent = mCarte.Flux(GRDest.Text)
            Case Fonctions.TypeDeParent.Polygone

                MyParent = mCarte.Polygones(GRDest.Text)
            Case Fonctions.TypeDeParent.Reseau

                MyParent = mCarte.Reseaux(GRDest.Text)
            Case Fonctions.TypeDeParent.Cercle

                MyParent = mCarte.Cercles(GRDest.Text)
        End Select
        ' If the lookup yields Nothing, the current label is left unchanged.
        If MyParent Is Nothing Then Exit Sub


        ' A new label replaces any earlier one, then receives its parent and the text typed in
        ' LabelCouche.
        mEtiquette = Couches.MyEtiquettes.GetNewEtiquettes(MyParent)
        mEtiquette.ParentObjet = MyParent
        mEtiquette.Label = LabelCouche.Text
    End Sub
End Class
End Namespace
