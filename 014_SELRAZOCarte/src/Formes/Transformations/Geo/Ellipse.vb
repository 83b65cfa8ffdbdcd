' A dialog for browsing and editing the shared ellipsoid collection in Declarations.Ellipses,
' where the list holds only names used as keys into that collection. Picking a name copies that
' ellipsoid's values into the text boxes through SetEllipsoideParams. Button1 either updates the
' custom ellipsoid whose name is typed or adds a new custom one, after IsValide accepts the
' fields. Button3 removes the selected custom ellipsoid, and Init rebuilds the list after every
' change to the collection.
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations

Namespace Formes.Transformations.Geo
Public Class Ellipse

    Private Sub Ellipse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        ' Setting the text to the first name makes it the entry shown when the dialog opens.
        LEllipses.Text = LEllipses.Items(0)
    End Sub

    Sub Init()
        ' Clearing first lets Init be rerun after an add or remove without listing any name twice.
        LEllipses.Items.Clear()
        Dim i As Integer
        Dim CEllipse As MyEllipsoide
        For i = 0 To Selrazo.Parseur.GeoProjections.Declarations.Ellipses.Count - 1
            CEllipse = Selrazo.Parseur.GeoProjections.Declarations.Ellipses(i)
            LEllipses.Items.Add(CEllipse.Nom)
        Next
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, each showing its own warning; VerifyKey
    ''' True is used for a new entry and rejects a name already in the collection, while updates
    ''' pass False because their name must already exist.
    ''' </summary>
    Public Function IsValide(ByVal VerifyKey As Boolean) As Boolean
        If ENom.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.90")
            Return False
        End If
        If VerifyKey Then
            If Selrazo.Parseur.GeoProjections.Declarations.Ellipses.CleExiste(ENom.Text) Then
                LANGMESSAGES.GetAvertissement("Carte.91")
                Return False
            End If
        End If

        If Not IsDouble(Ea.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.92")
            Return False
        End If
        If Not IsDouble(Eb.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.93")
            Return False
        End If
        Return True
    End Function

    Private Function GetDouble(ByVal T As String) As Double
        ' Dots become the current culture's decimal separator, so either separator parses under a
        ' culture whose decimal separator is a comma, e.g. "6378137.5" reads as 6378137,5.
        T = T.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Dim i As Double
        ' Double.Parse throws on text it cannot read, so every caller runs IsValide on the same
        ' fields first.
        i = Double.Parse(T)
        Return i
    End Function

    Private Function IsDouble(ByVal T As String) As Boolean
        ' The same dot substitution as GetDouble, so any text accepted here also parses there;
        ' empty or non-numeric text throws and gives False.
        T = T.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Try
            Dim i As Double
            i = Double.Parse(T)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The typed name, not the list selection, decides between updating an existing entry and
        ' adding a new one.
        If Selrazo.Parseur.GeoProjections.Declarations.Ellipses.CleExiste(ENom.Text) Then
            Dim MyEllipse As MyEllipsoide
            MyEllipse = Selrazo.Parseur.GeoProjections.Declarations.Ellipses(ENom.Text)
            If MyEllipse.IsCustom = False Then
                ' Built-in ellipsoids are left unchanged here, with no warning shown.
                Exit Sub
            Else
                If IsValide(False) Then
                    'Mettre à jour 
                    MyEllipse.Libelle = ELibelle.Text
                    MyEllipse.a = GetDouble(Ea.Text)
                    MyEllipse.b = GetDouble(Eb.Text)
                    ' Calcule runs only after both axes are assigned, so it sees the new pair.
                    MyEllipse.Calcule()
                    ' Init clears the list, so the updated name is set again to keep it shown.
                    Init()
                    LEllipses.Text = MyEllipse.Nom
                    Exit Sub
                End If
            End If
        Else
            If IsValide(True) = True Then
                Dim NEllipse As New MyEllipsoide(ENom.Text, ELibelle.Text, GetDouble(Ea.Text), GetDouble(Eb.Text), "Custom ellipsoïd")
                ' Marking it custom is what later lets Button1 update it and Button3 delete it.
                NEllipse.IsCustom = True
                Selrazo.Parseur.GeoProjections.Declarations.Ellipses.Add(NEllipse)
                Init()
                LEllipses.Text = NEllipse.Nom
                SetEllipsoideParams(NEllipse)
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Deletion uses the name shown in the list, not the one typed in ENom.
        If Selrazo.Parseur.GeoProjections.Declarations.Ellipses.CleExiste(LEllipses.Text) Then
            Dim MyEllipse As MyEllipsoide
            MyEllipse = Selrazo.Parseur.GeoProjections.Declarations.Ellipses(LEllipses.Text)
            If MyEllipse.IsCustom = False Then
                LANGMESSAGES.GetAvertissement("Carte.94")
            Else
                Selrazo.Parseur.GeoProjections.Declarations.Ellipses.Remove(MyEllipse.Nom)
                LEllipses.Text = ""
                Init()
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Setting DialogResult on a modal form closes it with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub LEllipses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEllipses.SelectedIndexChanged
        ' Text that matches no key leaves the fields as they are.
        If Selrazo.Parseur.GeoProjections.Declarations.Ellipses.CleExiste(LEllipses.Text) Then
            Dim MyEllipse As MyEllipsoide
            MyEllipse = Selrazo.Parseur.GeoProjections.Declarations.Ellipses(LEllipses.Text)
            SetEllipsoideParams(MyEllipse)
            If MyEllipse.IsCustom Then
                IsModifiable.Text = "Modifiable"
            Else
                IsModifiable.Text = "Non modifiable"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The numbers are written with the current culture's ToString, so under a comma culture they
    ''' read like 6378137,5, a form IsDouble and GetDouble still accept; Ef is only displayed and
    ''' never read back.
    ''' </summary>
    Function SetEllipsoideParams(ByVal E As MyEllipsoide)
        ENom.Text = E.Nom
        ELibelle.Text = E.Libelle
        Ea.Text = E.a.ToString
        Eb.Text = E.b.ToString
        Ef.Text = E.InvF.ToString
    End Function

End Class
End Namespace
