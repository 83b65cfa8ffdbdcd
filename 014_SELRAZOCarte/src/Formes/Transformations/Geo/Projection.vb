' Edits the shared catalogue of map projections held in Parseur.GeoProjections.Declarations. On
' load it fills combo boxes for datums, countries, projection types and existing projections, and
' choosing a projection copies its fields into the form. Up to ten numeric parameters go through
' text boxes P0–P9 and labels L0–L9 in GroupBox1, which are found by name, and only as many as the
' current type or projection needs are made visible. Saving validates the form, then either
' updates an existing custom projection or adds a new one marked custom. Only custom projections
' can be changed or deleted, and the datum and country buttons open their own editors and then
' reload the lists.
Imports Selrazo.Config

Namespace Formes.Transformations.Geo
Public Class Projection
#Region "Initialisations du formulaire"

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs when the form loads. Each Init method clears its list first, so the same methods are
    ''' also called later to refresh.
    ''' </summary>
    Private Sub Datum_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Fill Datums
        InitDatums()
        InitPays()
        InitTypeProjection()
        InitProjections()
    End Sub

    Private Sub InitDatums()
        LDatums.Items.Clear()

        Dim K As Integer
        Dim Dat As Parseur.GeoProjections.MyDatum

        ' Datums are read by position from 0 to Count-1, so this list keeps the registry's own
        ' order, unlike the other lists, which come from GetSortedArray.
        For K = 0 To Parseur.GeoProjections.Declarations.Datums.Count - 1
            Dat = Parseur.GeoProjections.Declarations.Datums(K)
            LDatums.Items.Add(Dat.Nom)
        Next
    End Sub
    Private Sub InitPays()
        LPays.Items.Clear()

        Dim L() As Object
        Dim K As Integer

        L = Parseur.GeoProjections.Declarations.Pays.GetSortedArray()
        For K = 0 To L.Length - 1
            LPays.Items.Add(CStr(L(K)))
        Next
    End Sub
    ''' <summary>
    ''' Also called after every add, update or delete, so the list mirrors the registry.
    ''' </summary>
    Private Sub InitProjections()
        LProjections.Items.Clear()

        Dim L() As Object
        Dim K As Integer

        L = Parseur.GeoProjections.Declarations.Projections.GetSortedArray()
        For K = 0 To L.Length - 1
            LProjections.Items.Add(CStr(L(K)))
        Next
    End Sub
    Private Sub InitTypeProjection()
        TypeProj.Items.Clear()

        Dim L() As Object
        Dim K As Integer

        L = Parseur.GeoProjections.Declarations.ListeTypeProjections.GetSortedArray()
        For K = 0 To L.Length - 1
            TypeProj.Items.Add(CStr(L(K)))
        Next
    End Sub

#End Region
#Region "Check formulaire "

    ''' <summary>
    ''' Checks in a fixed order and stops at the first failure with one warning: the name is not
    ''' empty, the name is not already used (only when VerifyKey is True), the datum name is known
    ''' to the registry, and every parameter field parses. Updates pass False because their name is
    ''' expected to exist already.
    ''' </summary>
    Public Function IsValide(ByVal VerifyKey As Boolean) As Boolean
        If ENom.Text = "" Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.103")
            Return False
        End If

        If VerifyKey = True AndAlso Parseur.GeoProjections.Declarations.Projections.CleExiste(ENom.Text) = True Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.104")
            Return False
        End If

        If LDatums.Text = "" Or Parseur.GeoProjections.Declarations.Datums.CleExiste(LDatums.Text) = False Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.105")
            Return False
        End If

        Return ValideParams()

    End Function
    Private Function ValideParams() As Boolean
        ' The type is found by turning the combo text into an ID with GetProjID and indexing the
        ' list with it. If no type matches, the result is False and no warning is shown.
        Dim TypeProj As Parseur.GeoProjections.MyTypeDeProjection = Parseur.GeoProjections.Declarations.ListeTypeProjections(Parseur.GeoProjections.Declarations.ListeTypeProjections.GetProjID(Me.TypeProj.Text))
        Dim K As Integer

        If TypeProj IsNot Nothing Then
            ' Only the first NbParams fields are checked. For a type with 3 parameters, P0, P1 and
            ' P2 must parse, and P3 to P9 are ignored.
            For K = 0 To TypeProj.NbParams - 1
                If ValideParams(K) = False Then
                    Return False
                End If
            Next K

            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A missing text box counts as invalid without a message. A box whose text does not parse
    ''' shows Carte.106, with its index substituted for INDEX.
    ''' </summary>
    Private Function ValideParams(ByVal Index As Integer) As Boolean
        Dim T As Windows.Forms.TextBoxNumber = GetParamTextBox(Index)

        If T IsNot Nothing Then
            If IsDouble(T.Text) = False Then
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.106", "INDEX", Index.ToString)
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Looks only at direct children of GroupBox1 and matches the exact name, so index 3 finds the
    ''' control named P3. Returns Nothing when none matches.
    ''' </summary>
    Private Function GetParamTextBox(ByVal Index As Integer) As Windows.Forms.TextBoxNumber
        Dim T As System.Windows.Forms.Control


        For Each T In Me.GroupBox1.Controls
            If T.Name = "P" & Index.ToString Then
                Return T
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup as GetParamTextBox, for the caption labels L0 to L9.
    ''' </summary>
    Private Function GetParamLabel(ByVal Index As Integer) As System.Windows.Forms.Label
        Dim T As System.Windows.Forms.Control

        For Each T In Me.GroupBox1.Controls
            If T.Name = "L" & Index.ToString Then
                Return T
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Commas become dots and the invariant culture is used, so under any culture "12.5" and "12,5"
    ''' both give 12.5. Double.Parse throws on bad text, so callers must pass IsDouble first, as IsValide
    ''' does before GetParms runs.
    ''' </summary>
    Private Function GetDouble(ByVal T As String) As Double
        Dim D As Double
        T = T.Replace(",", ".")
        D = Double.Parse(T, System.Globalization.CultureInfo.InvariantCulture)

        Return D
    End Function
    ''' <summary>
    ''' Uses the same comma-to-dot rewrite as GetDouble, so any text accepted here also parses
    ''' there. The parsed value itself is discarded.
    ''' </summary>
    Private Function IsDouble(ByVal T As String) As Boolean
        Dim D As Double

        T = T.Replace(",", ".")

        Try
            D = Double.Parse(T, System.Globalization.CultureInfo.InvariantCulture)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Gathers the visible boxes in index order from P0 to P9 and skips hidden ones, so the list
    ''' length equals the number of visible fields. With P0 and P1 showing "2,5" and "10", the
    ''' result is 2.5 and 10.0.
    ''' </summary>
    Private Function GetParms() As ArrayList
        Dim A As New ArrayList
        Dim K As Integer

        For K = 0 To 9
            Dim TB As Windows.Forms.TextBoxNumber = GetParamTextBox(K)
            If TB IsNot Nothing AndAlso TB.Visible = True Then
                A.Add(GetDouble(TB.Text))
            End If
        Next

        Return A
    End Function

#End Region

    ''' <summary>
    ''' Save button. A name already in the registry is updated in place only when that projection is
    ''' custom, and a built-in name does nothing. A new name is validated with VerifyKey True, so
    ''' duplicates are refused.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click


        If Parseur.GeoProjections.Declarations.Projections.CleExiste(ENom.Text) = True Then
            Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.Item(ENom.Text)

            If Proj.IsCustom = True Then
                If IsValide(False) = True Then
                    Proj.Libelle = ELibelle.Text
                    Proj.Datum = Parseur.GeoProjections.Declarations.Datums(LDatums.Text)
                    Proj.PaysID = Parseur.GeoProjections.Declarations.Pays.GetIndexPays(LPays.Text)
                    Proj.TypeDeProjection = Parseur.GeoProjections.Declarations.ListeTypeProjections(Parseur.GeoProjections.Declarations.ListeTypeProjections.GetProjID(TypeProj.Text))

                    ' Visibility is reset to the chosen type's NbParams before GetParms runs,
                    ' because GetParms reads only visible boxes. Switching from a 5-parameter type
                    ' to a 3-parameter one therefore drops the values in P3 and P4.
                    Dim K As Int16
                    For K = 0 To 9
                        GetParamTextBox(K).Visible = False
                        GetParamLabel(K).Visible = False
                    Next

                    Dim T As Windows.Forms.TextBoxNumber
                    Dim L As System.Windows.Forms.Label

                    For K = 0 To Proj.TypeDeProjection.NbParams - 1
                        T = GetParamTextBox(K)
                        L = GetParamLabel(K)
                        T.Visible = True
                        L.Visible = True
                    Next

                    ' Old parameters are cleared first, so AddParams leaves exactly the values now
                    ' on screen.
                    Proj.Parms.Clear()
                    Proj.AddParams(GetParms())

                    ' Rebuilding the list clears its items, so the saved name is written back as
                    ' the selection afterwards.
                    InitProjections()
                    LProjections.Text = Proj.Nom
                End If
            End If
        Else
            If IsValide(True) = True Then
                ' A fresh ID comes from GetFreeProjID. The country is stored as its index, the
                ' datum is stored by name, and the parameters are read from the visible boxes.
                Parseur.GeoProjections.Declarations.Projections.Add(Parseur.GeoProjections.Declarations.Projections.GetFreeProjID, Parseur.GeoProjections.Declarations.Pays.GetIndexPays(LPays.Text), ENom.Text, Parseur.GeoProjections.Declarations.ListeTypeProjections(Parseur.GeoProjections.Declarations.ListeTypeProjections.GetProjID(TypeProj.Text)), LDatums.Text, GetParms)
                ' The new entry is fetched back by name to set IsCustom, which is what later
                ' allows editing and deleting it.
                Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.Item(ENom.Text)
                If Proj IsNot Nothing Then
                    Proj.IsCustom = True
                    InitProjections()
                    LProjections.Text = Proj.Nom
                    SetProjectionsParams(Proj)
                End If
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Delete button: a built-in projection only raises the Carte.102 warning, and a name not
        ' in the registry does nothing.
        If Parseur.GeoProjections.Declarations.Projections.CleExiste(LProjections.Text) = True Then
            Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.Item(LProjections.Text)

            If Proj.IsCustom = False Then
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.102")
            Else
                Parseur.GeoProjections.Declarations.Projections.Remove(Proj.Nom)
                LProjections.Text = ""
                InitProjections()
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' When the form is shown with ShowDialog, setting DialogResult to OK ends the dialog.
        ' Nothing is saved here, because changes go into the registry when they are made.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub LProjections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LProjections.SelectedIndexChanged
        ' Text that does not match a registered projection leaves the fields unchanged.
        If Parseur.GeoProjections.Declarations.Projections.CleExiste(LProjections.Text) = True Then
            Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.Item(LProjections.Text)
            SetProjectionsParams(Proj)
            If Proj.IsCustom = True Then
                IsModifiable.Text = "Modifiable"
            Else
                IsModifiable.Text = "Non modifiable"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies a projection into the form. The country is looked up by PaysID and left blank when
    ''' not found. The number of visible fields follows the projection's own Parms count rather than
    ''' its type's NbParams, and each label takes its text from GetTexteParam.
    ''' </summary>
    Public Sub SetProjectionsParams(ByVal D As Parseur.GeoProjections.IProjection)

        ENom.Text = D.Nom
        ELibelle.Text = D.Libelle
        LDatums.Text = D.Datum.Nom
        Dim Pa As Parseur.GeoProjections.MyPay = Parseur.GeoProjections.Declarations.Pays(D.PaysID)

        If Pa IsNot Nothing Then
            LPays.Text = Pa.Nom
        Else
            LPays.Text = ""
        End If

        TypeProj.Text = D.TypeDeProjection.Libelle


        ' All ten pairs P0–P9 and L0–L9 are expected to exist, since the lookups are used here
        ' without a null check.
        For K As Int16 = 0 To 9
            GetParamTextBox(K).Visible = False
            GetParamLabel(K).Visible = False
        Next

        Dim T As Windows.Forms.TextBoxNumber
        Dim L As System.Windows.Forms.Label

        For K As Int16 = 0 To D.Parms.Count - 1
            T = GetParamTextBox(K)
            L = GetParamLabel(K)
            T.Visible = True
            L.Visible = True
            ' CStr formats with the current culture, which may give a comma as the decimal
            ' separator. GetDouble and IsDouble accept either separator, so the values read back
            ' as the same numbers.
            T.Text = CStr(D.Parms(K))
            L.Text = D.GetTexteParam(K)
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The datum editor is modal. Once it closes, the list is rebuilt so new or renamed datums
        ' appear, and the selected projection is reloaded to show its fields again.
        Dim Dat As New Datum()

        Dat.ShowDialog()
        Dat.Dispose()
        InitDatums()

        If Parseur.GeoProjections.Declarations.Projections.CleExiste(LProjections.Text) = True Then
            Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.Item(LProjections.Text)
            SetProjectionsParams(Proj)
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Same refresh pattern as the datum button, applied to countries.
        Dim Pa As New Pays()

        Pa.ShowDialog()
        Pa.Dispose()
        InitPays()

        If Parseur.GeoProjections.Declarations.Projections.CleExiste(LProjections.Text) = True Then
            Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.Item(LProjections.Text)
            SetProjectionsParams(Proj)
        End If

    End Sub

    ''' <summary>
    ''' When the type changes, only label captions and visibility are updated. The text already in
    ''' the boxes is left as it was.
    ''' </summary>
    Private Sub TypeProj_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TypeProj.SelectedIndexChanged
        Dim P As Parseur.GeoProjections.MyTypeDeProjection = Parseur.GeoProjections.Declarations.ListeTypeProjections(Parseur.GeoProjections.Declarations.ListeTypeProjections.GetProjID(TypeProj.Text))

        If P IsNot Nothing Then
            For K As Int16 = 0 To 9
                GetParamTextBox(K).Visible = False
                GetParamLabel(K).Visible = False
            Next

            ' A projection named TEMP with an empty parameter list is built only to read the
            ' caption for each parameter index through GetTexteParam.
            Dim Proj As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.GetProjection(10000, 100, "TEMP", P, "WGS84", New ArrayList)

            If Proj IsNot Nothing Then
                Dim T As Windows.Forms.TextBoxNumber
                Dim L As System.Windows.Forms.Label

                For K As Int16 = 0 To P.NbParams - 1
                    T = GetParamTextBox(K)
                    L = GetParamLabel(K)
                    T.Visible = True
                    L.Visible = True
                    L.Text = Proj.GetTexteParam(K)
                Next
            End If
        End If

    End Sub

End Class
End Namespace
