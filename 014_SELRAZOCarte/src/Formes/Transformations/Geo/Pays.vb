' Lets the user browse and edit the shared country list held in Declarations.Pays. Choosing a name
' in LPays copies its name, code and zone into the edit fields through SetPaysParams. Button1
' updates the matching custom entry or adds a new one, and Button3 deletes a custom entry. After
' each change, Init rebuilds LPays from the sorted array and reselects an entry so the list
' matches Declarations.Pays. Button2 closes with DialogResult.OK.
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Transformations.Geo
Public Class Pays
    Inherits MyToolBoxStyle

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Pays_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        ' Selects the first sorted entry once the list is filled.
        LPays.Text = LPays.Items(0)
    End Sub

    Private Sub Init()
        LPays.Items.Clear()
        Dim LSort() = Declarations.Pays.GetSortedArray
        Dim I As Integer
        For I = 0 To LSort.Length - 1
            LPays.Items.Add(CType(LSort(I), String))
        Next
    End Sub

    ''' <summary>
    ''' Checks fields in order (empty name, name already present, empty code); the first failure
    ''' shows its warning and returns False. VerifyKey is True only when adding, because an edit
    ''' matches an existing name by definition.
    ''' </summary>
    Function IsValide(VerifyKey As Boolean) As Boolean
        If PNom.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.108")
            Return False
        End If
        If VerifyKey AndAlso Not Declarations.Pays.PaysExiste(PNom.Text) = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.109")
            Return False
        End If
        If PCode.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.110")
            Return False
        End If
        Return True
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A name already in the list means edit; any other name means add. A built-in entry that
        ' is not custom is left unchanged without a warning.
        If Not Declarations.Pays.PaysExiste(PNom.Text) = 0 Then
            Dim P As MyPay = Declarations.Pays.Item(PNom.Text)
            If P.IsCustom Then
                If IsValide(False) Then
                    P.Nom = PNom.Text
                    P.Code = PCode.Text
                    P.Zone = PZone.Text

                    Init() : LPays.Text = P.Nom
                End If
            End If
        Else '---> AJOUT
            If IsValide(True) Then
                ' GetFreeKey supplies the new ID, and marking the entry custom lets it be edited
                ' or deleted later.
                Dim P As New MyPay(Declarations.Pays.GetFreeKey, PNom.Text, PCode.Text, PZone.Text)
                P.IsCustom = True
                Declarations.Pays.Add(P)

                Init() : LPays.Text = P.Nom

                SetPaysParams(P)
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not Declarations.Pays.PaysExiste(PNom.Text) = 0 Then
            Dim P As MyPay = Declarations.Pays.Item(PNom.Text)
            If P.IsCustom Then
                ' Removal is by ID, so the lookup by name above must succeed first.
                Declarations.Pays.Remove(P.ID)
                Init() : LPays.Text = LPays.Items(0)
            Else
                LANGMESSAGES.GetAvertissement("Carte.107")
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub LPays_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LPays.SelectedIndexChanged
        If Not Declarations.Pays.PaysExiste(LPays.Text) = 0 Then
            Dim P As MyPay = Declarations.Pays.Item(LPays.Text)
            SetPaysParams(P)
        End If
    End Sub

    Function SetPaysParams(ByVal P As MyPay)
        PNom.Text = P.Nom
        PCode.Text = P.Code
        PZone.Text = P.Zone
        ' The label tells the user whether Button1 and Button3 will act on this entry.
        If P.IsCustom Then
            IsModifiable.Text = "Modifiable"
        Else
            IsModifiable.Text = "Non modifiable"
        End If
    End Function
End Class
End Namespace
