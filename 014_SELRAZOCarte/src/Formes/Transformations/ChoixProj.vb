' A dialog for choosing a target projection, with its angle unit, length unit and coordinate type,
' from a list that can be filtered by country and projection type. The constructor stores a clone
' of any given projection in mPr, and Load fills every combo box and shows mPr's current settings.
' The selection handlers parse the combo texts into A, U and DC, and a new country or type choice
' rebuilds the projection list. Button1 puts the chosen projection, carrying those settings, into
' mPr and closes with OK; the caller reads mPr afterwards.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Transformations
    Partial Public Class ChoixProj
        Inherits MyToolBoxStyle

        ''' <summary>
        ''' Holds a Clone of the projection passed in, or Nothing; Button1 replaces it with the
        ''' confirmed choice.
        ''' </summary>
        Public mPr As IProjection
        ''' <summary>
        ''' A, U and DC are set by the SelectedIndexChanged handlers and copied onto the new
        ''' projection by Button1. If no change event fired, they keep the enum default 0.
        ''' </summary>
        Public A As IProjection.UniteAngle
        Public U As IProjection.UniteLongueur
        Public SC As IProjection.TypeCoordonnees
        Public DC As IProjection.TypeCoordonnees

        Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

        ''' <summary>
        ''' Pr may be Nothing; mPr then stays Nothing and Init shows "Aucune".
        ''' </summary>
        Public Sub New(ByVal Pr As IProjection)
            MyBase.New()

            'Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
            If Pr IsNot Nothing Then mPr = CType(Pr.Clone, IProjection)
        End Sub

        ''' <summary>
        ''' These are the starting filter values passed to Projections.GetSortedArray until the user
        ''' picks a country or a type.
        ''' </summary>
        Private ActivePays As Int16 = -1
        Private ActiveTransfo As String = ""

        Private Sub Rotation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Init()
        End Sub

        Private Sub Init()
            Dim Nom As String
            Dim ListP, ListT As Object()

            ReInitListeProjections()

            CoordDestination.Items.Clear()
            For Each S As String In [Enum].GetNames(GetType(IProjection.TypeCoordonnees))
                CoordDestination.Items.Add(S)
            Next


            Angle.Items.Clear()
            For Each Nom In [Enum].GetNames(GetType(IProjection.UniteAngle))
                Angle.Items.Add(Nom)
            Next
            ' Defaults to the name of enum value 0; the settings of mPr override it below when a
            ' projection was given.
            Angle.Text = CType(0, IProjection.UniteAngle).ToString

            Unite.Items.Clear()
            For Each Nom In [Enum].GetNames(GetType(IProjection.UniteLongueur))
                Unite.Items.Add(Nom)
            Next
            Unite.Text = CType(0, IProjection.UniteLongueur).ToString

            If IsNothing(mPr) = True Then
                ProjectionDestination.Text = "Aucune"
                ' With no projection, coordinate type value 2 is shown, the same value DC falls
                ' back to on a parse failure.
                CoordDestination.Text = CType(2, IProjection.TypeCoordonnees).ToString
                ProjID.Text = ""
            Else
                ProjectionDestination.Text = mPr.Nom
                CoordDestination.Text = mPr.TypeCoord.ToString
                Angle.Text = mPr.AngleUnite.ToString
                Unite.Text = mPr.Unite.ToString
                ProjID.Text = mPr.ProjID.ToString
            End If

            Pays.Items.Clear()
            ListP = Declarations.Pays.GetSortedArray
            For i As Integer = 0 To ListP.Length - 1
                Pays.Items.Add(CStr(ListP(i)))
            Next

            Transfo.Items.Clear()
            ' "Aucun filtre" comes first, and its text is passed to GetProjID like any other type
            ' name.
            Transfo.Items.Add("Aucun filtre")
            ListT = Declarations.ListeTypeProjections.GetSortedArray
            For i As Integer = 0 To ListT.Length - 1
                Transfo.Items.Add(CStr(ListT(i)))
            Next

        End Sub

        Private Sub ReInitListeProjections()

            ProjectionDestination.Items.Clear()
            ' Each call clears and refills the list, so an earlier typed or selected name may no
            ' longer be listed.
            Dim list As Object() = Declarations.Projections.GetSortedArray(ActivePays, ActiveTransfo)
            For i As Integer = 0 To list.Length - 1
                ProjectionDestination.Items.Add(CStr(list(i)))
            Next

        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' Only a name known to Projections is accepted; for any other text the dialog stays
            ' open and mPr is unchanged.
            If Declarations.Projections.CleExiste(ProjectionDestination.Text) Then
                ' The units are set on the clone rather than directly on the entry held by
                ' Declarations.Projections.
                mPr = CType(Declarations.Projections.Item(ProjectionDestination.Text).Clone, IProjection)
                mPr.AngleUnite = A
                mPr.Unite = U
                mPr.TypeCoord = DC

                ' Setting DialogResult closes the modal dialog; Button2 does the same with Cancel
                ' and leaves mPr untouched.
                Me.DialogResult = DialogResult.OK
            End If
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Sub Angle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Angle.SelectedIndexChanged
            Try
                A = CType([Enum].Parse(GetType(IProjection.UniteAngle), Angle.Text), IProjection.UniteAngle)
            Catch ex As Exception
                ' Unparsable text falls back to enum value 0, as in the length-unit handler.
                A = 0
            End Try
        End Sub

        Private Sub Unite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unite.SelectedIndexChanged
            Try
                U = CType([Enum].Parse(GetType(IProjection.UniteLongueur), Unite.Text), IProjection.UniteLongueur)
            Catch ex As Exception
                U = 0
            End Try
        End Sub

        Private Sub DC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordDestination.SelectedIndexChanged
            Try
                DC = CType([Enum].Parse(GetType(IProjection.TypeCoordonnees), CoordDestination.Text), IProjection.TypeCoordonnees)
            Catch ex As Exception
                DC = CType(2, IProjection.TypeCoordonnees)
            End Try
        End Sub

        Private Sub Pays_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pays.SelectedIndexChanged
            ' The country's index becomes the filter, and the projection list is rebuilt at once.
            Dim c As Int16 = Declarations.Pays.GetIndexPays(Pays.Text)
            ActivePays = c
            ReInitListeProjections()
        End Sub

        Private Sub Transfo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transfo.SelectedIndexChanged
            ActiveTransfo = Declarations.ListeTypeProjections.GetProjID(Transfo.Text)
            ReInitListeProjections()
        End Sub

    End Class
End Namespace
