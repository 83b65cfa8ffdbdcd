#Region "Imports"
Imports System.Windows.Forms
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Config
#End Region

Namespace Formes.Variables
''' -----------------------------------------------------------------------------
''' <summary>
''' Classe ChoixID
''' Boite de choix des identifiants de variables d'un projet
'''</summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class ChoixID : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    '===================================================

#Region "Déclarations des variables"

    Dim Vars As MyVariables

#End Region
    '===================================================

    Sub New(ByVal Vs As MyVariables)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        'Récupération des variables
        Me.Variables = Vs

        'Ajout des variables analysée au parseur (les Idetifiants)
        ListeVariables()
    End Sub

    ''' <summary>
    ''' Variables contenues dans le Parseur
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property Variables() As MyVariables
        Set(ByVal Value As MyVariables)
            Vars = Value
            If Value IsNot Nothing Then
                ListeVariables()
            End If
        End Set
        Get
            Return Vars
        End Get
    End Property

    Private Sub ListeVariables()
        If Vars Is Nothing Then Exit Sub
        ' Clearing columns and items first lets this run more than once without duplicating
        ' headers or rows; the constructor and the Variables setter both call it.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        Dim Indice As Integer
        For Indice = 0 To Vars.Count - 1

            Dim V As String = Vars(Indice).Nom
            Dim LI As ListViewItem = New ListViewItem(V)
            Dim Tp As String = Vars(Indice).mType.ToString
            LI.SubItems.Add(Tp)
            LI.SubItems.Add(Vars(Indice).mFormat)
            LI.SubItems.Add(Vars(Indice).Label)
            ' Only numeric and Chaine variables are listed, with image 0 for numeric and 1 for
            ' string; any other type gets no row.
            If MyVariable.IsTypeNumeric(Vars(Indice).mType) Then
                ListVar.Items.Add(LI).ImageIndex = 0
            ElseIf Vars(Indice).mType = Parseur.MyVariable.TypeDeVariable.C Then
                ListVar.Items.Add(LI).ImageIndex = 1
            End If
        Next
        ListVar.EndUpdate()
    End Sub
    Private Sub AddID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddID.Click
        'Ajoute l'Item sélectionné à la Ligne de Commande
        Dim Indice As Integer
        Dim L As ListViewItem
        For Indice = 0 To ListVar.Items.Count - 1
            L = ListVar.Items(Indice)
            ' If several items are selected, the last selected one in list order ends up in TID.
            If L.Selected Then
                TID.Text = L.Text
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ''Operations
        'si les Paramètres d'Entrée sont Conformes
        If Variables Is Nothing Then Exit Sub
        ' The dialog closes with OK only when TID names an existing variable; otherwise it stays
        ' open.
        If Variables.VariableExiste(TID.Text) Then
            ' Setting Nothing skips the refill in the setter, so the list stays shown, and a later
            ' click exits at the Nothing check.
            Me.Variables = Nothing
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ''Responsabilité
        'retourne l'état d'Arret
        ''Preconditions
        'Valeur des Paramètres d'Entrée
        ''Postconditions
        'Rien ne change dans le Module
        ''Operations
        If Variables IsNot Nothing Then
            Variables = Nothing
        End If
        ' Cancel is set even when Variables was already Nothing.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub


End Class
End Namespace
