' Lets the user choose, from a list of variables, which ones hold the X (longitude) and Y
' (latitude) coordinates, an optional identifier, and optionally a source projection. Assigning
' Variables fills the list and pre-fills X and Y from common names. Each of the three pick buttons
' copies the selected entry into its text box, runs IsOKForSuivant, shows any message in Info and
' raises OKForSuivant or NotOKForSuivant. The projection comes from the ChoixProj dialog or from
' SetProjection, and both update the labels and tick IsProj. Variables must be assigned before any
' button is used, because validation reads Vars.
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Public Class MMTSelectXYID
    Inherits UserControl
    ''' <summary>
    ''' Raised after each pick button when validation passes; NotOKForSuivant is raised when it
    ''' fails.
    ''' </summary>
    Event OKForSuivant()
    Event NotOKForSuivant()

    Private Vars As Base.Variables.MyVariables
    Public mPr As GeoProjections.IProjection

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Définir une couleur de transparence
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent


        ' Ajoutez du code d'initialisation après l'appel de InitializeComponent()

    End Sub


    Friend Property Variables() As Base.Variables.MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal Value As Base.Variables.MyVariables)
            ' Rebuilds the list immediately, so assigning the property is what populates the
            ' control.
            Vars = Value
            ListeVariables()
        End Set
    End Property

    Friend Property Projection() As GeoProjections.IProjection
        Get
            Return mPr
        End Get
        Set(ByVal Value As GeoProjections.IProjection)
            mPr = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the checkbox directly, so selecting a projection also ticks it on screen.
    ''' </summary>
    Friend Property IsProj() As Boolean
        Get
            Return IsProjection.Checked
        End Get
        Set(ByVal Value As Boolean)
            IsProjection.Checked = Value
        End Set
    End Property

    Private Sub ListeVariables()
        ' Columns and items are both cleared, so reassigning Variables gives a fresh list rather
        ' than appended rows.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()

        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        Dim a As Integer
        Dim s As String
        Dim sType As String
        Dim item As ListViewItem
        For a = 0 To Vars.Count - 1
            ' Names are upper-cased for display and for the name matching below, so the text boxes
            ' receive the upper-case form.
            s = Vars(a).Nom.ToUpper
            item = New ListViewItem(s)
            sType = Vars(a).mType.ToString
            item.SubItems.Add(sType)
            item.SubItems.Add(Vars(a).mFormat)
            item.SubItems.Add(Vars(a).Label)
            ' Image 0 marks numeric variables and image 1 marks all other types.
            If MyVariable.IsTypeNumeric(Vars(a).mType) Then
                ListVar.Items.Add(item).ImageIndex = 0
            Else
                ListVar.Items.Add(item).ImageIndex = 1
            End If

            ' Fills X only while it is still empty, so the first matching name wins; for example
            ' "Long" then "lng" leaves TX as "LONG".
            If TX.Text = "" AndAlso (s = "LONGITUDE" Or s = "LNG" Or s = "LONG") Then
                TX.Text = s
            End If
            If TY.Text = "" AndAlso (s = "LATITUDE" Or s = "LAT") Then
                TY.Text = s
            End If

        Next
        ListVar.EndUpdate()
    End Sub


    Private Sub AddLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLong.Click
        Dim a As Integer
        ' If several items are selected, the last one in list order is kept.
        For a = 0 To ListVar.Items.Count - 1
            If ListVar.Items(a).Selected Then
                TX.Text = ListVar.Items(a).Text
            End If
        Next

        Dim s As String = IsOKForSuivant()
        ' The function returns "" on success, and in VB comparing a string with Nothing treats ""
        ' as equal.
        If s = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = s
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    Private Sub AddLat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLat.Click
        Dim a As Integer
        For a = 0 To ListVar.Items.Count - 1
            If ListVar.Items(a).Selected Then
                TY.Text = ListVar.Items(a).Text
            End If
        Next
        Dim s As String = IsOKForSuivant()
        If s = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = s
            RaiseEvent NotOKForSuivant()
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim a As Integer
        For a = 0 To ListVar.Items.Count - 1
            If ListVar.Items(a).Selected Then
                ID.Text = ListVar.Items(a).Text
            End If
        Next
        Dim s As String = IsOKForSuivant()
        If s = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = s
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    Friend Function IsOKForSuivant() As String
        ' Checks run in a fixed order and only the first failure message is returned.
        If Not Vars.VariableExiste(TX.Text) Then
            Return "La variable '" & TX.Text & "' n'existe pas"
        End If
        If Not Vars.VariableExiste(TY.Text) Then
            Return "La variable '" & TY.Text & "' n'existe pas"
        End If
        ' An empty ID is accepted because the identifier is optional; a non-empty ID must name an
        ' existing variable.
        If Not ID.Text = "" And Not Vars.VariableExiste(ID.Text) Then
            Return "La variable '" & ID.Text & "' n'existe pas"
        End If
        ' The comparison ignores case, so "lat" and "LAT" are rejected together.
        If TX.Text.ToUpper = TY.Text.ToUpper Then
            Return "Les 2 variables ne peuvent pas avoir le même nom"
        End If
        Return ""
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Using dlg As New Formes.Transformations.ChoixProj(Nothing)
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' If the dialog returns OK with no projection, the labels reset to "Aucune" but IsProj
            ' is left as it was.
            mPr = dlg.mPr

            If mPr IsNot Nothing Then
                ProjectionSource.Text = mPr.Nom
                CoordSource.Text = mPr.TypeCoord.ToString
                IsProj = True
            Else
                ProjectionSource.Text = "Aucune"
                CoordSource.Text = ""
            End If
        End If
        End Using
    End Sub

    Friend Sub SetProjection(ByVal PR As GeoProjections.IProjection)
        If PR Is Nothing = False Then
            ' Stores the result of Clone rather than PR itself; a Nothing argument leaves the
            ' current projection and the labels unchanged.
            mPr = PR.Clone
            ProjectionSource.Text = mPr.Nom
            CoordSource.Text = mPr.TypeCoord.ToString
            IsProj = True
        End If
    End Sub
End Class
