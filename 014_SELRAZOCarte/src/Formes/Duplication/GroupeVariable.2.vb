' A dialog that adds group names to the items of a map collection, using the value each item holds
' in one chosen attribute column. On load it lists the attribute variable names of the
' collection's table. On the button click it turns the chosen name into a column index, reads each
' item's row and adds the non-empty cell to that item's groups. It sets OK for cards, polygons or
' towns, and Cancel for any other collection type or on close.
Namespace Formes.Duplication
''' <summary> Classe pour créer les groupes en fonction des valeurs prises par une variable </summary>
Public Class GroupeVariable
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Collection whose items receive the groups; set by the constructor and read by both handlers,
    ''' so it must not be Nothing when the form loads.
    ''' </summary>
    Public IA As Base.Divers.IAttributable
    Sub New(ByVal IA As Base.Divers.IAttributable)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.IA = IA
    End Sub

    ''' <summary>
    ''' If the table or its variables are missing, the list keeps whatever items it had at design
    ''' time.
    ''' </summary>
    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IA.TableSELRAZO IsNot Nothing AndAlso IA.TableSELRAZO.VariablesAttributs Is Nothing = False Then
            Liste.Items.Clear()
            For i As Integer = 0 To IA.TableSELRAZO.VariablesAttributs.Count - 1
                Liste.Items.Add(IA.TableSELRAZO.VariablesAttributs(i).Nom)
            Next
        End If

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Liste.Text only has to match an existing variable name, so typed text passes as well as
        ' a selected item.
        If IA.TableSELRAZO IsNot Nothing AndAlso IA.TableSELRAZO.VariablesAttributs IsNot Nothing AndAlso IA.TableSELRAZO.VariablesAttributs.VariableExiste(Liste.Text) Then
            Dim col As Integer = IA.TableSELRAZO.VariablesAttributs.IndiceVariable(Liste.Text)
            Dim table As SELRAZO.Data.MyTable = IA.TableSELRAZO
            If table IsNot Nothing Then
                If TypeOf IA Is Base.MyCartes Then
                    Dim cartes As Base.MyCartes = IA
                    For i As Integer = 0 To cartes.Count - 1
                        Dim carte As Base.MyCarte = cartes(i)
                        If carte IsNot Nothing Then
                            ' The row is found through the item's position in the file, and col
                            ' then picks the chosen variable's cell from that row.
                            Dim MyT() As String = table.RecupLigneTexte(carte.IndexPostionDansFichier)
                            ' Empty cells are skipped so that no blank group name is created.
                            If MyT(col) <> "" Then
                                ' The Contains test keeps groups unique; clicking twice with the
                                ' same variable adds nothing the second time.
                                If carte.mGroupes.Contains(MyT(col)) = False Then
                                    carte.mGroupes.Add(MyT(col))
                                End If
                            End If
                        End If
                    Next
                    DialogResult = System.Windows.Forms.DialogResult.OK
                ElseIf TypeOf IA Is Couches.Polygones.MyPolygones Then
                    Dim polygones As Couches.Polygones.MyPolygones = IA
                    For i As Integer = 0 To polygones.Count - 1
                        Dim polygone As SELRAZO.Carte.Couches.Polygones.MyPolygone = polygones.Item(i)
                        If polygone IsNot Nothing Then
                            Dim MyT() As String = table.RecupLigneTexte(polygone.IndexPostionDansFichier)
                            If MyT(col) <> "" Then
                                If polygone.mGroupes.Contains(MyT(col)) = False Then
                                    polygone.mGroupes.Add(MyT(col))
                                End If
                            End If
                        End If
                    Next
                    DialogResult = System.Windows.Forms.DialogResult.OK
                ElseIf TypeOf IA Is Couches.Points.MyVilles Then
                    Dim villes As SELRAZO.Carte.Couches.Points.MyVilles = IA
                    For i As Integer = 0 To villes.Count - 1
                        Dim ville As Couches.Points.MyVille = villes.Item(i)
                        If ville IsNot Nothing Then
                            Dim MyT() As String = table.RecupLigneTexte(ville.IndexPostionDansFichier)
                            If MyT(col) <> "" Then
                                If ville.mGroupes.Contains(MyT(col)) = False Then
                                    ville.mGroupes.Add(MyT(col))
                                End If
                            End If
                        End If
                    Next
                    DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
                ' Leaving here also skips the failure message when an unhandled collection type
                ' has set Cancel.
                Exit Sub
            End If
        End If
        ' Reached only when there is no table, no variable list, or no variable matching the text.
        MsgBox("Les groupes n'ont pas été créés.", MsgBoxStyle.Information, "Création de groupe")
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
