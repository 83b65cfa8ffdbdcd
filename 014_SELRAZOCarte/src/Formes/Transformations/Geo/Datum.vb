' Shows, adds, edits and deletes the datums held in the shared Declarations.Datums collection,
' each made of three shifts, three rotations, a scale factor and an ellipsoid taken from
' Declarations.Ellipses. On load the form fills the ellipsoid and datum lists, and choosing a
' datum copies its values into the edit fields through SetDatumsParams. Button1 updates the datum
' whose key matches the name in ENom, or creates a new one if no datum has that key, after
' IsValide has checked the fields. Within this form only datums flagged IsCustom can be changed or
' removed. The ellipsoid editor opens modally, and the ellipsoid list is rebuilt when it closes.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config.Déclarations

Namespace Formes.Transformations.Geo
Public Class Datum
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Fenêtre et controles"
#Region "Constructeurs"
    'Constructeurs
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub
#End Region
#Region "Methodes propres à la fenêtre"
    Private Sub Datum_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Init()
        InitDatums()
    End Sub

    ''' <summary>
    ''' Fills LEllipses with the names from Declarations.Ellipses in index order. These names are
    ''' later used as keys by IsValide and Button1.
    ''' </summary>
    Private Sub Init()
        'Affichage des ellipses
        LEllipses.Items.Clear()
        Dim i As Integer
        Dim E As MyEllipsoide
        For i = 0 To Declarations.Ellipses.Count - 1
            E = Declarations.Ellipses.Item(i)
            LEllipses.Items.Add(E.Nom)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds LDatums from Declarations.Datums. Clearing first means that calling this after an
    ''' add, edit or delete leaves no duplicate or stale names.
    ''' </summary>
    Private Sub InitDatums()
        'Affichage des datums
        LDatums.Items.Clear()
        Dim i As Integer
        Dim D As MyDatum
        For i = 0 To Declarations.Datums.Count - 1
            D = Declarations.Datums.Item(i)
            LDatums.Items.Add(D.Nom)
        Next
    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first failure, so the user sees only one
    ''' warning at a time. VerifyKey is True for an addition, where a name that is already a key is
    ''' rejected; an edit passes False because its name must already exist.
    ''' </summary>
    Public Function IsValide(VerifyKey As Boolean) As Boolean
        If ENom.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.86")
            Return False
        End If
        'On vérifie la clé
        If VerifyKey Then
            If Declarations.Datums.CleExiste(ENom.Text) Then
                LANGMESSAGES.GetAvertissement("Carte.85")
                Return False
            End If
        End If
        If Not IsDouble(dx.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.84", "VAL", "dx")
            Return False
        End If
        If Not IsDouble(dy.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.84", "VAL", "dy")
            Return False
        End If
        If Not IsDouble(dz.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.84", "VAL", "dz")
            Return False
        End If
        If Not IsDouble(rx.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.84", "VAL", "rx")
            Return False
        End If
        If Not IsDouble(ry.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.84", "VAL", "ry")
            Return False
        End If
        If Not IsDouble(rz.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.84", "VAL", "rz")
            Return False
        End If
        If Not IsDouble(ScaleFactor.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.89")
            Return False
        End If
        ' Button1 looks up the ellipsoid by this text, so the text must be an existing key as well
        ' as non-empty.
        If LEllipses.Text = "" Or Not Declarations.Ellipses.CleExiste(LEllipses.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.87")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Dots become the culture's decimal separator before parsing, so under a comma culture "0.5"
    ''' and "0,5" reach Double.Parse as the same text.
    ''' Call only after IsDouble has accepted the text.
    ''' </summary>
    Private Function GetDouble(T As String) As Double
        T = T.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Dim L As Double = Double.Parse(T)
        Return L
    End Function

    ''' <summary>
    ''' Applies the same replacement as GetDouble, so any text accepted here will not throw
    ''' there. Any parse failure, including empty text, gives False.
    ''' </summary>
    Private Function IsDouble(T As String) As Boolean
        T = T.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Try
            Dim L As Double = Double.Parse(T)
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' The name typed in ENom, not the list selection, decides the action. An existing key means an
    ''' edit, and any other name means an addition. For an existing datum that is not custom, the
    ''' click does nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Declarations.Datums.CleExiste(ENom.Text) Then
            'Modification
            Dim D As Selrazo.Parseur.GeoProjections.MyDatum = Declarations.Datums.Item(ENom.Text)
            If D.IsCustom Then
                If Me.IsValide(False) Then
                    'Si custom
                    D.Libelle = ELibelle.Text
                    D.dx = GetDouble(dx.Text)
                    D.dy = GetDouble(dy.Text)
                    D.dz = GetDouble(dz.Text)
                    D.rx = GetDouble(rx.Text)
                    D.ry = GetDouble(ry.Text)
                    D.rz = GetDouble(rz.Text)
                    D.scale = GetDouble(ScaleFactor.Text)
                    ' Stores the ellipsoid object itself, found by its name in
                    ' Declarations.Ellipses.
                    D.Ellipsoide = Declarations.Ellipses(LEllipses.Text)
                    'Donc on ne peut modifier que les datums personnalisés...
                    InitDatums()
                    ' Rebuilding the list drops the selection, so the edited datum is selected
                    ' again by its name.
                    LDatums.Text = D.Nom
                End If
            End If
        Else
            'Ajout 
            If Me.IsValide(True) Then
                ' The ellipsoid is passed by name, which IsValide has already confirmed to be an
                ' existing key.
                Dim Datum As New Selrazo.Parseur.GeoProjections.MyDatum(ENom.Text, ELibelle.Text, LEllipses.Text, GetDouble(dx.Text), GetDouble(dy.Text), GetDouble(dz.Text), GetDouble(rx.Text), GetDouble(ry.Text), GetDouble(rz.Text), GetDouble(ScaleFactor.Text), 0, "Custom ellipsoïd")
                ' Marking the new datum as custom is what allows Button1 and Button3 to modify or
                ' delete it later.
                Datum.IsCustom = True
                Declarations.Datums.Add(Datum)
                InitDatums()
                LDatums.Text = Datum.Nom
                ' Refills the fields from the stored doubles. For example, typing "1.50" reads
                ' back as 1.5 and is displayed in the current culture's format.
                SetDatumsParams(Datum)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the datum selected in LDatums, whatever name ENom shows. For a built-in datum it
    ''' only shows a warning.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Suppression
        If Declarations.Datums.CleExiste(LDatums.Text) Then
            Dim D As MyDatum = Declarations.Datums.Item(LDatums.Text)
            If Not D.IsCustom Then
                LANGMESSAGES.GetAvertissement("Carte.88")
            Else
                Declarations.Datums.Remove(D.Nom)
                LDatums.Text = ""
                InitDatums()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the form when it has been shown modally.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Fermeture de la fenêtre
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Loads the selected datum into the fields and shows whether this form may change it. Names
    ''' that are not keys are ignored.
    ''' </summary>
    Private Sub LDatums_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LDatums.SelectedIndexChanged
        If Declarations.Datums.CleExiste(LDatums.Text) Then
            'Récupération du datum
            Dim D As MyDatum = Declarations.Datums.Item(LDatums.Text)
            SetDatumsParams(D)
            If D.IsCustom Then
                IsModifiable.Text = "Modifiable"
            Else
                IsModifiable.Text = "Non modifiable"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Numbers are written with the current culture's ToString. Under a comma culture, 0.5 appears
    ''' as "0,5", which IsDouble and GetDouble accept unchanged.
    ''' </summary>
    Public Sub SetDatumsParams(D As MyDatum)
        ENom.Text = D.Nom
        ELibelle.Text = D.Libelle
        dx.Text = D.dx.ToString
        dy.Text = D.dy.ToString
        dz.Text = D.dz.ToString
        rx.Text = D.rx.ToString
        ry.Text = D.ry.ToString
        rz.Text = D.rz.ToString
        ScaleFactor.Text = D.scale.ToString
        LEllipses.Text = D.Ellipsoide.Nom
    End Sub

    ''' <summary>
    ''' After the modal ellipsoid editor closes, Init rebuilds the ellipsoid list because ellipsoids
    ''' may have been added or changed. The selected datum is then reloaded so that LEllipses shows
    ''' its ellipsoid name again.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim L As New Ellipse
        L.ShowDialog()
        Init()
        If Declarations.Datums.CleExiste(LDatums.Text) Then
            'Récupération du datum
            Dim D As MyDatum = Declarations.Datums.Item(LDatums.Text)
            SetDatumsParams(D)
        End If
    End Sub

#End Region
#End Region
End Class
End Namespace
