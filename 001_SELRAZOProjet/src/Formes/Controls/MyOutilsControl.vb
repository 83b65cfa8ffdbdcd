Imports Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Outils

Namespace Formes.Controls
Public Class MyOutilsControl

    Private mSelOutil As IOutil
    Private mOrgani As MyOrganControl
    Dim Pas As Integer = 80

    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    ''' <summary>
    ''' Permet de savoir sur quelle zoneCarte on doit afficher les 
    ''' </summary>
    ''' <param name="C">La zonecarte ou sera dessine l'organigramme</param>
    ''' <remarks></remarks>
    Public Sub SetOrganigrammeControl(ByVal C As MyOrganControl)
        ' Passing Nothing makes later tool clicks do nothing.
        mOrgani = C
    End Sub

#Region "Evènements de mise en forme"

    ''' <summary>
    ''' Clicking an item in these groups adds that tool type to the diagram.
    ''' </summary>
    Private Sub OutilCarte_ItemClick(ByVal sender As Object, ByVal e As Selrazo.Projet.XPItemEventArgs) Handles OutilStat.ItemClick, OutilDonnees.ItemClick, OutilTool.ItemClick, OutilCarte.ItemClick, OutilAnalyse.ItemClick, OutilDivers.ItemClick

        onAddOutil(e.XPItem.Outil.Outil)

    End Sub


    Private Sub OutilBar1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutilBar1.Resize
        Me.Height = DirectCast(sender, Projet.OutilBar).Height
    End Sub

    Protected Sub onAddOutil(ByVal T As Selrazo.Projet.TypeOutil)

        ' Clicks do nothing until SetOrganigrammeControl has been given a diagram.
        If mOrgani IsNot Nothing Then
            mOrgani.AddOutil(T)
        End If
    End Sub

#End Region

End Class
End Namespace
