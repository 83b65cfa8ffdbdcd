' A Windows Forms dialog that manages a collection of isochrones by ID: it lists them, tracks a
' current one, and lets the user add, rename, delete, edit and recompute the isolines of the
' selected entry. ReInitLGR rebuilds the list and decides which entry is current, stored in
' mIsochrone and shown as the ListeGR text. The Lock flag keeps selection events inert until Load
' has run Init. Deleting and recomputing ask the map control held in mCC to repaint.
#Region "Options"
Option Strict On
Option Explicit On
#End Region
Imports Selrazo.Config
Imports Selrazo.Graph
Imports Selrazo.Carte.Couches.Isochrones
Namespace Formes.Dessin.Isochrones
Public Class DessinIsochrones
    Private mIsochrones As MyIsochrones
    Private mIsochrone As MyIsochrone
    Private mCC As CartesControl
    Public Sub New(ByVal Isochrones As MyIsochrones)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If (Not Isochrones Is Nothing) Then
            mIsochrones = Isochrones
            mCC = mIsochrones.oC.CarteControl
        End If
    End Sub
    ''' <summary>
    ''' Preselects a given isochrone, which ReInitLGR shows first in place of the default choice.
    ''' </summary>
    Public Sub New(ByVal Isochrones As MyIsochrones, ByVal Isochrone As MyIsochrone)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mIsochrones = Isochrones
        mIsochrone = Isochrone
        mCC = mIsochrones.oC.CarteControl
    End Sub
#Region "Vars Locales"
    ''' <summary>
    ''' Starts True so ListeGR_SelectedIndexChanged ignores events raised while Load fills the list;
    ''' it is cleared only after Init completes.
    ''' </summary>
    Dim Lock As Boolean = True
#End Region
#Region "Load"
    Private Sub DessinRapportGraphExternes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        Lock = False
    End Sub
    Friend Sub Init()
        ReInitLGR()
    End Sub
#End Region
#Region "Zone de chalandise"
    Friend Sub ReInitLGR()
        ListeGR.Items.Clear()
        Dim myIso As MyIsochrone
        For Each myIso In Me.mIsochrones
            ListeGR.Items.Add(myIso.ID)
        Next
        ' Selection priority: an already current isochrone, else the name typed in AddGR if it
        ' exists, else the first listed item. With an empty list, mIsochrone is left unchanged.
        If Not mIsochrone Is Nothing Then
            ListeGR.Text = mIsochrone.ID
        ElseIf mIsochrones.IsochroneExiste(AddGR.Text) Then
            ListeGR.Text = AddGR.Text
            mIsochrone = mIsochrones.Item(AddGR.Text)
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = CStr(ListeGR.Items(0))
            mIsochrone = mIsochrones.Item(ListeGR.Text)
        End If
        ReInitIso()
    End Sub
    Friend Sub ReInitIso()
        Dim myIso As MyIsochrone=mIsochrone
    End Sub

    Private Sub Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Empty names and names already used are rejected with a warning before anything is
        ' created.
        If AddGR.Text <> "" Then
            If Not mIsochrones.IsochroneExiste(AddGR.Text) Then
                Dim myIso As New MyIsochrone
                myIso.ID = AddGR.Text
                myIso.Oc = mIsochrones.oC
                mIsochrones.Add(myIso)
                ' The isochrone is added before its properties are set; if SetProprietes returns
                ' False it is removed again by ID, so only entries whose properties were set stay
                ' in the collection.
                If myIso.SetProprietes() Then
                    ReInitLGR()
                Else
                    mIsochrones.Remove(myIso.ID)
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.142", "GR", AddGR.Text)
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.145")
        End If
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            If AddGR.Text <> "" Then
                If Not mIsochrones.IsochroneExiste(AddGR.Text) Then
                    ' Renaming reassigns ID on the existing object in place, only after the new
                    ' name is checked as unused and the user confirms.
                    If LANGMESSAGES.GetOkCancel("Carte.144", "GR", ListeGR.Text) = DialogResult.OK Then
                        Dim myIso As MyIsochrone = mIsochrones.Item(ListeGR.Text)
                        myIso.ID = AddGR.Text
                        ReInitLGR()
                    End If
                Else
                    LANGMESSAGES.GetAvertissement("Carte.142", "GR", AddGR.Text)
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.145")
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.146")
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            If LANGMESSAGES.GetOkCancel("Carte.143", "GR", ListeGR.Text) = DialogResult.OK Then
                ' Clears the current isochrone when it is the one deleted, so ReInitLGR falls back
                ' to AddGR or the first item instead of reselecting a removed entry.
                If Not mIsochrone Is Nothing AndAlso mIsochrone.ID = ListeGR.Text Then mIsochrone = Nothing
                mIsochrones.Remove(ListeGR.Text)
                ' The final bitmap is redrawn and the panel invalidated so the deleted isolines
                ' disappear from the map.
                mIsochrones.oC.RedrawBMPFinal()
                mCC.P.Invalidate()
                ReInitLGR()
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.146")
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            Dim myIso As MyIsochrone = mIsochrones.Item(ListeGR.Text)
            ' Isolines are recomputed only when the property edit returns True; any exception from
            ' SetIsolines is reported as a warning instead of propagating.
            If myIso.SetProprietes() Then
                Try
                    myIso.SetIsolines()
                Catch Except As Exception
                    LANGMESSAGES.GetAvertissement(Except.Message)
                End Try
            End If
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            Dim myIso As MyIsochrone = mIsochrones.Item(ListeGR.Text)
            Try
                myIso.SetIsolines()
            Catch Except As Exception
                LANGMESSAGES.GetAvertissement(Except.Message)
            End Try
            ' The map is invalidated even when SetIsolines threw, so it repaints whatever state
            ' remains.
            mCC.P.Invalidate()
        End If
    End Sub
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        If Lock Then Exit Sub
        ' Text that names no existing isochrone leaves the current one unchanged.
        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            mIsochrone = mIsochrones.Item(ListeGR.Text)
            ReInitIso()
        End If
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.Close()
    End Sub
#End Region
End Class
End Namespace
