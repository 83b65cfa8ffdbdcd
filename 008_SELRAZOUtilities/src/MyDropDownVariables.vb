' A user control that fills its SchCoul list with names and images that MyListeVariables derives
' from the assigned variables. Setting Variables stores them and rebuilds the list with an empty
' default. While Vars is Nothing, InitListe leaves the list unchanged. The selection-change
' handler does nothing.
Partial Public Class MyDropDownVariables
    Inherits System.Windows.Forms.UserControl

    Public Vars As Selrazo.Parseur.MyVariables
    Public Property Variables() As Selrazo.Parseur.MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal value As Selrazo.Parseur.MyVariables)
            Vars = value
            InitListe("")
        End Set
    End Property

    Public Sub InitListe(ByVal Defaut As String)
        Dim Schemas As New List(Of String)
        Dim Images As New List(Of Bitmap)
        If Not Vars Is Nothing Then

            Schemas = Selrazo.Utilities.Dessin.MyListeVariables.GetListe(Vars)
            Images = Selrazo.Utilities.Dessin.MyListeVariables.GetListeImages(Vars)
            SchCoul.Initialize(Schemas, Images, Defaut, False)

        End If
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged

    End Sub

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
