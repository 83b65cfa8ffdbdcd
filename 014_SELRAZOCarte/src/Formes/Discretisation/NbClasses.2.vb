' Shows a dialog for choosing how a vector of values is split into classes: either a predefined
' profile (Q4 to Q7) or a custom one whose bounds are typed as percentiles or as values, together
' with the colour, puce or border scheme used to draw each class. Load calls Init, which puts
' eleven picture boxes, eleven percentile boxes and eleven value boxes into collections, wires
' their handlers, feeds the values to mInter and Stat, and restores any intervals passed to the
' constructor. Typing in a box is pushed into mInter by index. mInter's QuartileChanged,
' ValeursChanged and NbClassesChanged events write the results back into the boxes and into Nb.
' The eleven rows show a window of ten classes, and the window starts at Dizaine times ten. Locked
' stops a percentile from being written back into the boxes while one of them is being typed.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas

Namespace Formes.Discretisation
Public Class NbClasses

    Private mCC As CartesControl
    Private mVecteurValeurs As Double()
    ''' <summary>
    ''' Intervals passed in by the caller; Init restores the profile from them, and the save and
    ''' open buttons work on this same object.
    ''' </summary>
    Private mIntervals As MyIntervals
    Private mSchemaC As String = "Defaut"
    Private mSchemaP As String = "Defaut"
    Private mSchemaB As String = "Defaut"
    ''' <summary>
    ''' Picks which scheme family the list, the picture boxes and the scheme buttons work with.
    ''' </summary>
    Public mTypeSchema As Base.Divers.TypeDeSchemaEnum = Divers.TypeDeSchemaEnum.Couleurs
    ''' <summary>
    ''' Holds the working bounds; its events drive the refresh of Nb and of the Q and V boxes.
    ''' </summary>
    Public WithEvents mInter As New MyIntervallesQuartiles
    Public mCouleursSchema As New MySchemaCouleurs
    Public mPucesSchema As New MySchemaPuces
    Public mBorduresSchema As New MySchemaBordures

    Public BTempPerso As Double()
    Public Stat As New Base.Variables.MyStat
    Private PCollec As New Collection
    Private QCollec As New Collection
    Private VCollec As New Collection
    ''' <summary>
    ''' Starts as Q6 and is changed by the profile list, by Nb when the class count no longer fits
    ''' the profile, and by Init when intervals are given.
    ''' </summary>
    Private Profil As MyIntervals.ProfilIntervalle = MyIntervals.ProfilIntervalle.Q6
    ''' <summary>
    ''' Set by QTextChanged so that mInter_QuartileChanged does not rewrite the boxes while one of
    ''' them is being edited; the radio button handler also exits while it is set.
    ''' </summary>
    Private Locked As Boolean = False
    Private IsFlux As Boolean = False
    Private IsReseaux As Boolean = False

    ''' <summary>
    ''' Stores the inputs only; the border scheme keeps "Defaut" because no border name is passed
    ''' in.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Intervals As MyIntervals, ByVal VecteurValeurs As Double(), ByVal SchemaCouleur As String, ByVal SchemaPuce As String, ByVal T As Divers.TypeDeSchemaEnum)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque apr?s l'appel InitializeComponent()

        mCC = CC
        mIntervals = Intervals
        mVecteurValeurs = VecteurValeurs
        mSchemaP = SchemaPuce
        mSchemaC = SchemaCouleur
        mTypeSchema = T
    End Sub

    Private Sub NbClasses_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aide.Text = "Vous pouvez choisir d'appliquer type d'intervalle personnalisé ou bien en choisir un prédéfini (Q4, Q5, Q6, Q7). Pour le type personnalisé, vous devez définir le nombre de classes puis remplir les cellules concernant les percentiles. Si vous choisissez de remplir les cellules des valeurs, alors les percentiles associés sont directement calculés (cochez la case si vous voulez conserver les bornes sup et inf des intervalles. " & _
        vbCrLf & vbCrLf & "C'est ici aussi que vous pouvez choisir votre schéma de couleurs dans la liste proposée. La case à cocher vous permet d'inverser l'ordre des couleurs"
        Init()
        ' Parses the group list's text without regard to case, and sets a flag when it names the
        ' Flux or Reseau parent type.
        Dim t As Fonctions.TypeDeParent = CInt([Enum].Parse(GetType(Fonctions.TypeDeParent), mCC.mPanelDC.ListeGroupe.Text, True))
        If t = Fonctions.TypeDeParent.Flux Then IsFlux = True
        If t = Fonctions.TypeDeParent.Reseau Then IsReseaux = True
        Locked = False
    End Sub

    Public Sub Init()
        ' The box names carry their row index (P0 to P10, Q0 to Q10, V0 to V10), and the handlers
        ' read that index back from the name.
        PCollec.Add(P0)
        PCollec.Add(P1)
        PCollec.Add(P2)
        PCollec.Add(P3)
        PCollec.Add(P4)
        PCollec.Add(P5)
        PCollec.Add(P6)
        PCollec.Add(P7)
        PCollec.Add(P8)
        PCollec.Add(P9)
        PCollec.Add(P10)
        AddHandlerP()

        QCollec.Add(Q0)
        QCollec.Add(Q1)
        QCollec.Add(Q2)
        QCollec.Add(Q3)
        QCollec.Add(Q4)
        QCollec.Add(Q5)
        QCollec.Add(Q6)
        QCollec.Add(Q7)
        QCollec.Add(Q8)
        QCollec.Add(Q9)
        QCollec.Add(Q10)
        AddHandlerQ()

        VCollec.Add(V0)
        VCollec.Add(V1)
        VCollec.Add(V2)
        VCollec.Add(V3)
        VCollec.Add(V4)
        VCollec.Add(V5)
        VCollec.Add(V6)
        VCollec.Add(V7)
        VCollec.Add(V8)
        VCollec.Add(V9)
        VCollec.Add(V10)
        AddHandlerV()

        ' The values are loaded into mInter before the statistics, and Stat reads them back from
        ' mInter.Values.
        mInter.SetValues(GetVecteurValeur())
        Stat.AddValue(mInter.Values)
        Min.Text = Math.Round(Stat.Min, 6).ToString
        Max.Text = Math.Round(Stat.Max, 6).ToString
        N.Text = Math.Round(Stat.N, 6).ToString
        Var.Text = Math.Round(Stat.Variance, 6).ToString
        Et.Text = Math.Round(Stat.Std, 6).ToString
        Moy.Text = Math.Round(Stat.Moyenne, 6).ToString

        TI.Items.Clear()
        Dim s As String
        For Each s In [Enum].GetNames(GetType(MyIntervals.ProfilIntervalle))
            TI.Items.Add(s)
        Next
        ' Selects the third profile name as the default; this is overridden below when intervals
        ' were passed in.
        TI.Text = TI.Items.Item(2)

        ' Setting a radio button here raises its CheckedChanged handler, which rebuilds the scheme
        ' list before InitListeSchemas runs again.
        Select Case mTypeSchema
            Case Base.Divers.TypeDeSchemaEnum.Couleurs : RadioButton1.Checked = True
            Case Base.Divers.TypeDeSchemaEnum.Puces : RadioButton2.Checked = True
        End Select
        InitListeSchemas()
        If mIntervals IsNot Nothing Then
            TI.Text = mIntervals.Profil.ToString
            Profil = mIntervals.Profil
            ' A custom profile restores its class count first and then any saved percentile and
            ' value bounds; a predefined profile only needs its enum value.
            Select Case Profil
                Case MyIntervals.ProfilIntervalle.Personalisé
                    mInter.Init(mIntervals.Count)
                    If mIntervals.BornesPCT IsNot Nothing Then mInter.SetBornesPCT(mIntervals.BornesPCT)
                    If mIntervals.BornesVAL IsNot Nothing Then mInter.SetBornesValeur(mIntervals.BornesVAL)
                Case Else
                    mInter.Init(Profil)
            End Select
        End If
        ' Repaints the picture boxes so they show the scheme that has just been loaded.
        InitColors()
    End Sub

    Public Sub InitListeSchemas()
        Dim t As ArrayList
        Dim S As String
        ' Each scheme type has its own list and its own remembered name, so switching type brings
        ' back the last name chosen for that type.
        Select Case mTypeSchema
            Case Divers.TypeDeSchemaEnum.Couleurs : t = MySchemaCouleurs.GetListe(False) : S = mSchemaC
            Case Divers.TypeDeSchemaEnum.Puces : t = MySchemaPuces.GetListe(False) : S = mSchemaP
            Case Divers.TypeDeSchemaEnum.Bordures : t = MySchemaBordures.GetListe(False) : S = mSchemaB
        End Select
        SchCoul.Items.Clear()
        For i As Integer = 0 To t.Count - 1
            SchCoul.Items.Add(t.Item(i))
        Next
        If S <> Nothing Then SchCoul.Text = S
    End Sub

    Public Sub AddHandlerV()
        Dim V As SELRAZO.Windows.Forms.TextBoxNumber
        For Each V In VCollec
            AddHandler V.TextChanged, AddressOf VTextChanged
        Next
    End Sub

    Public Sub AddHandlerQ()
        Dim V As SELRAZO.Windows.Forms.TextBoxNumber
        For Each V In QCollec
            AddHandler V.TextChanged, AddressOf QTextChanged
        Next
    End Sub

    Public Sub AddHandlerP()
        Dim V As PictureBox
        For Each V In PCollec
            AddHandler V.Paint, AddressOf PPaint
        Next
    End Sub

    ''' <summary>
    ''' Runs for each P box; the drawing depends on the active scheme type.
    ''' </summary>
    Private Sub PPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Select Case mTypeSchema
            Case Divers.TypeDeSchemaEnum.Puces : PPaintPuces(sender, e)
            Case Divers.TypeDeSchemaEnum.Couleurs : PPaintCouleurs(sender, e)
            Case Divers.TypeDeSchemaEnum.Bordures : PPaintBordures(sender, e)
        End Select
    End Sub

    Private Sub PPaintPuces(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim P As PictureBox = sender
        ' Row index comes from the control name, so "P3" gives 3; with Dizaine at 1 the puce used
        ' is 13, or 20-1-10-3 = 6 when the order is inverted and the scheme holds 20 puces.
        Dim I As Integer = CInt(P.Name.Replace("P", ""))
        Dim D As Integer = CInt(Dizaine.Value * 10)
        Dim Puce As MyPuce
        Dim rect As New Rectangle(0, 0, P.Width, P.Height)
        Dim j As Integer = D + I
        If IsInvCol.Checked Then j = mPucesSchema.Count - 1 - D - I
        Puce = mPucesSchema.Item(j)
        If Puce IsNot Nothing Then
            ' Rows past the end of the scheme are only cleared, and any error thrown by Draw is
            ' swallowed so that painting carries on.
            If D + I < mPucesSchema.Count Then
                e.Graphics.FillRectangle(Brushes.Transparent, rect)
                Try
                    Puce.Draw(e.Graphics, P.Width / 2, P.Height / 2)
                Catch ex As Exception
                End Try
            Else
                e.Graphics.FillRectangle(Brushes.Transparent, rect)
            End If
        Else
            e.Graphics.FillRectangle(Brushes.Transparent, rect)
        End If
    End Sub

    Public Sub VTextChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim V As SELRAZO.Windows.Forms.TextBoxNumber = Sender
        VTextChanged(V)
    End Sub

    ''' <summary>
    ''' Converts a typed value into a value bound; for example, V4 with Dizaine at 2 sets bound 24.
    ''' The dot is swapped for a comma before IsNumeric and CDbl, which parse with the current
    ''' culture.
    ''' </summary>
    Public Sub VTextChanged(ByVal V As SELRAZO.Windows.Forms.TextBoxNumber)
        Dim idx As Integer = CInt(V.Name.Replace("V", ""))
        If IsNumeric(V.Text.Replace(".", ",")) Then
            Dim v2 As Double = CDbl(V.Text.Replace(".", ","))
            Dim d As Integer = CInt(Dizaine.Value * 10)
            ' Passes RAuto's state along; when RAuto is off, the LookFor button is shown so that
            ' CalculPCT can be run by hand.
            mInter.SetBornesValeur(idx + d, v2, RAuto.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Works like VTextChanged but for percentile bounds, and raises Locked around the update so
    ''' that the QuartileChanged echo does not overwrite the box being typed into.
    ''' </summary>
    Public Sub QTextChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Locked = True
        Dim Q As SELRAZO.Windows.Forms.TextBoxNumber = Sender
        Dim idx As Integer = CInt(Q.Name.Replace("Q", ""))
        If IsNumeric(Q.Text.Replace(".", ",")) Then
            Dim Q2 As Double = CDbl(Q.Text.Replace(".", ","))
            Dim d As Integer = CInt(Dizaine.Value * 10)
            mInter.SetBornesPCT(idx + d, Q2)
        End If
        Locked = False
    End Sub

    ''' <summary>
    ''' GetP, GetQ, GetV, GetLQ and GetLV each scan GroupBox1 for a control named prefix plus index
    ''' and return Nothing when there is no match.
    ''' </summary>
    Private Function GetP(ByVal I As Short) As PictureBox
        Dim c As Control
        For Each c In GroupBox1.Controls
            If c.Name = "P" & I.ToString Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Private Function GetQ(ByVal I As Short) As SELRAZO.Windows.Forms.TextBoxNumber
        Dim c As Control
        For Each c In GroupBox1.Controls
            If c.Name = "Q" & I.ToString Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Private Function GetV(ByVal I As Short) As SELRAZO.Windows.Forms.TextBoxNumber
        Dim c As Control
        For Each c In GroupBox1.Controls
            If c.Name = "V" & I.ToString Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Private Function GetLQ(ByVal I As Short) As Label
        Dim c As Control
        For Each c In GroupBox1.Controls
            If c.Name = "LQ" & I.ToString Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Private Function GetLV(ByVal I As Short) As Label
        Dim c As Control
        For Each c In GroupBox1.Controls
            If c.Name = "LV" & I.ToString Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Public Function GetVecteurValeur() As Double()
        Return mVecteurValeurs
    End Function

    Private Sub Dizaine_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dizaine.ValueChanged
        Try
            ' Only custom profiles page through ten-class windows; Dizaine at 2 gives the title
            ' "Intervalles de 21 à 30" and refreshes the percentile boxes for that window. Any
            ' error is ignored.
            If Profil = MyIntervals.ProfilIntervalle.Personalisé Then
                InitIntervalles()
                Dim A As Integer = CInt(Dizaine.Value * 10)
                Dim debut As String = A + 1
                Dim fin As String = A + 10
                GroupBox1.Text = "Intervalles de " & debut & " à " & fin
                mInter_QuartileChanged(mInter.GetBornesPCT)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Nb_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged

        ' A predefined profile turns custom as soon as Nb no longer matches its class count, so Q5
        ' with Nb at 8 re-creates mInter with 8 classes.
        If Profil <> MyIntervals.ProfilIntervalle.Personalisé Then
            Select Case Profil
                Case MyIntervals.ProfilIntervalle.Q4
                    If Nb.Value <> 4 Then Profil = MyIntervals.ProfilIntervalle.Personalisé
                Case MyIntervals.ProfilIntervalle.Q5
                    If Nb.Value <> 5 Then Profil = MyIntervals.ProfilIntervalle.Personalisé
                Case MyIntervals.ProfilIntervalle.Q6
                    If Nb.Value <> 6 Then Profil = MyIntervals.ProfilIntervalle.Personalisé
                Case MyIntervals.ProfilIntervalle.Q7
                    If Nb.Value <> 7 Then Profil = MyIntervals.ProfilIntervalle.Personalisé
            End Select
        End If
        If Profil = MyIntervals.ProfilIntervalle.Personalisé Then
            mInter.Init(CInt(Nb.Value))
            InitIntervalles()
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged, RadioButton2.CheckedChanged, RadioButton1.CheckedChanged
        If Locked Then Exit Sub
        Dim R As RadioButton = sender
        If R.Checked Then
            Select Case R.Text.ToUpper
                Case "COULEURS" : mTypeSchema = Base.Divers.TypeDeSchemaEnum.Couleurs
                Case "PUCES" : mTypeSchema = Base.Divers.TypeDeSchemaEnum.Puces
                Case "BORDURES" : mTypeSchema = Base.Divers.TypeDeSchemaEnum.Bordures
            End Select
            InitListeSchemas()
            GetColors()
        End If
    End Sub

    Private Sub RAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RAuto.CheckedChanged
        LookFor.Visible = Not RAuto.Checked
    End Sub

    Private Sub Lookfor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookFor.Click
        mInter.CalculPCT()
    End Sub

    Private Sub TI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TI.SelectedIndexChanged
        ' An empty or unparsable profile name falls back to custom, using the current Nb as the
        ' class count.
        If TI.Text = "" Then
            Profil = MyIntervals.ProfilIntervalle.Personalisé
        Else
            Try
                Profil = CInt([Enum].Parse(GetType(MyIntervals.ProfilIntervalle), TI.Text))
            Catch ex As Exception
                Profil = MyIntervals.ProfilIntervalle.Personalisé
            End Try
        End If
        If Profil <> MyIntervals.ProfilIntervalle.Personalisé Then
            mInter.Init(Profil)
        Else
            mInter.Init(CInt(Nb.Value))
        End If
        InitIntervalles()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Select Case mTypeSchema
            Case Divers.TypeDeSchemaEnum.Couleurs : mSchemaC = SchCoul.Text
            Case Divers.TypeDeSchemaEnum.Puces : mSchemaP = SchCoul.Text
            Case Divers.TypeDeSchemaEnum.Bordures : mSchemaB = SchCoul.Text
        End Select
        GetColors()
    End Sub

    Private Sub IsInvCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsInvCol.CheckedChanged
        GetColors()
    End Sub

    ''' <summary>
    ''' Shows only the rows that exist for the current window. Bound boxes are visible up to index
    ''' Nb, because N classes have N+1 bounds, while picture boxes stop one earlier. With Nb at 4
    ''' and Dizaine at 0, Q0 to Q4 are shown with P0 to P3.
    ''' </summary>
    Public Sub InitIntervalles()
        Dim d As Integer = CInt(Dizaine.Value * 10)
        Dim c As Control
        For Each c In GroupBox1.Controls
            If TypeOf c Is SELRAZO.Windows.Forms.TextBoxNumber Then
                Dim i As Integer = CInt(c.Name.Substring(1))
                If (d + i) <= Nb.Value Then c.Visible = True Else c.Visible = False
            ElseIf TypeOf c Is PictureBox Then
                Dim i As Integer = CInt(c.Name.Substring(1))
                If (d + i) < Nb.Value Then c.Visible = True Else c.Visible = False
            ElseIf TypeOf c Is Label Then
                ' Only labels whose text starts with Q or V and whose name ends in a number (for
                ' example "LQ3") are renumbered, so "Q3" reads "Q13" when Dizaine is 1.
                If c.Text.Substring(0, 1) = "Q" Or c.Text.Substring(0, 1) = "V" Then
                    If IsNumeric(c.Name.Substring(2)) Then
                        Dim i As Integer = CInt(c.Name.Substring(2))
                        If (d + i) <= Nb.Value Then
                            c.Visible = True
                            c.Text = c.Text.Substring(0, 1) & (d + i).ToString
                        Else
                            c.Visible = False
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks only that each percentile bound is not below the one before it; at the first decrease
    ''' it warns and returns False, the default value that Exit Function leaves in place.
    ''' </summary>
    Public Function GetBornesPersoPCT() As Boolean
        Dim v() As Double = mInter.GetBornesPCT
        For i As Integer = 0 To UBound(v)
            If i > 0 AndAlso v(i) < v(i - 1) Then
                MsgBox("Les bornes doivent être comprises entre 0 et 1.01 et en ordre croissant !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Réessayez")
                Exit Function
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns 0 when no box has that number or when its text is not numeric.
    ''' </summary>
    Private Function GetValueQ(ByVal num As Integer) As Double
        Dim t As SELRAZO.Windows.Forms.TextBoxNumber
        For Each t In QCollec
            If t.Name = "Q" & num.ToString Then
                If IsNumeric(t.Text.Replace(".", ",")) Then
                    Return CDbl(t.Text.Replace(".", ","))
                End If
            End If
        Next
        Return 0.0
    End Function

    ''' <summary>
    ''' Reopens the scheme named in the list. When it cannot be opened, an empty scheme takes its
    ''' place and nothing is repainted; for borders, the schemes are left as they are.
    ''' </summary>
    Public Sub GetColors()
        Select Case mTypeSchema
            Case Base.Divers.TypeDeSchemaEnum.Couleurs
                mCouleursSchema = MySchemaCouleurs.Open(SchCoul.Text)
                If mCouleursSchema IsNot Nothing Then
                    InitColors()
                Else
                    mCouleursSchema = New MySchemaCouleurs
                End If
            Case Base.Divers.TypeDeSchemaEnum.Puces
                mPucesSchema = MySchemaPuces.Open(SchCoul.Text)
                If mPucesSchema IsNot Nothing Then
                    InitColors()
                Else
                    mPucesSchema = New MySchemaPuces
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Invalidating P0 to P10 makes each box raise Paint, which redraws it through PPaint.
    ''' </summary>
    Private Sub InitColors()
        For i As Short = 0 To 10
            GetP(i).Invalidate()
        Next
    End Sub

#Region "Boutons"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog closes with OK only when the percentile bounds are in order.
        If GetBornesPersoPCT() Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Spreads the percentile bounds evenly; with Nb at 4 they become 0, 0.25, 0.5, 0.75 and 1.
        If Profil = MyIntervals.ProfilIntervalle.Personalisé Then
            mInter.SetBornesPCT(0, 0.0)
            For i As Integer = 1 To CInt(Nb.Value)
                mInter.SetBornesPCT(i, i / Nb.Value)
            Next
        Else
            MsgBox("Vous devez sélectionner ""personnalisé"" comme type d'intervalles !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Réessayez")
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Profil <> MyIntervals.ProfilIntervalle.Personalisé Then
            MsgBox("Vous devez sélectionner ""personnalisé"" comme type d'intervalles !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Réessayez")
            Exit Sub
        End If
        If IsNumeric(Pas.Text.Replace(".", ",")) AndAlso CDbl(Pas.Text.Replace(".", ",")) > 0 Then
            Dim valPas As Double = CDbl(Pas.Text.Replace(".", ","))
            ' Nb is set before any bound is written, because a changed Nb in Personalisé mode
            ' reinitialises mInter. With Min 0, Max 100 and step 25, x = 100/25+1 = 5 and bounds
            ' 0, 25, ... 125 are written. A step that is not positive is rejected.
            Dim Etendu As Double = Stat.Max - Stat.Min
            ' Math.Min caps the class count at Nb.Maximum, and the bounds loop below then stops at
            ' that capped count.
            Dim x As Integer = CInt(Math.Min(Etendu / valPas + 1, CDbl(Nb.Maximum)))
            If x > Nb.Maximum Then
                Nb.Value = Nb.Maximum
                x = CInt(Nb.Maximum)
            Else
                Nb.Value = x
            End If
            For i As Integer = 0 To x
                mInter.SetBornesValeur(i, Stat.Min + i * valPas, False)
            Next
            ' Runs the same CalculPCT as the LookFor button, once every value bound has been
            ' written with False as the third argument.
            mInter.CalculPCT()
        Else
            MsgBox("La valeur du pas n'est pas valide !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Réessayez")
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Select Case mTypeSchema
            ' Each scheme editor is shown modally and then disposed; the list is rebuilt
            ' afterwards so that schemes added in the editor show up.
            Case Divers.TypeDeSchemaEnum.Couleurs : With New SchemaCouleurs(mCC) : .ShowDialog() : .Dispose() : End With
            Case Divers.TypeDeSchemaEnum.Puces : With New SchemaPuces(mCC) : .ShowDialog() : .Dispose() : End With
            Case Divers.TypeDeSchemaEnum.Bordures : With New SchemaBordures(mCC) : .ShowDialog() : .Dispose() : End With
        End Select
        InitListeSchemas()
    End Sub
#End Region

#Region "Gestion des évênements des intervalles"

    Private Sub mInter_NbClassesChanged(ByVal nbClasses As Integer) Handles mInter.NbClassesChanged
        ' Setting Nb.Value raises Nb_ValueChanged, which in custom mode calls Init on mInter
        ' again, so the value is only written when it actually differs.
        If Nb.Value <> nbClasses Then
            Nb.Value = nbClasses
            InitIntervalles()
        End If
    End Sub

    ''' <summary>
    ''' Fills the percentile boxes of the current window with the bounds rounded to 6 decimals, and
    ''' skips rows past the last bound; Bornes index A+i goes to box i.
    ''' </summary>
    Private Sub mInter_QuartileChanged(ByVal Bornes() As Double) Handles mInter.QuartileChanged
        If Locked Then Exit Sub
        Dim A As Integer = CInt(Dizaine.Value * 10)
        For i As Integer = 0 To 10
            If A + i <= Bornes.Length - 1 Then
                GetQ(i).Text = Math.Round(Bornes(A + i), 6).ToString
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors mInter_QuartileChanged for the value boxes, but without rounding and without the
    ''' Locked check.
    ''' </summary>
    Private Sub mInter_ValeursChanged(ByVal Bornes() As Double) Handles mInter.ValeursChanged
        Dim A As Integer = CInt(Dizaine.Value * 10)
        For i As Integer = 0 To 10
            If A + i <= Bornes.Length - 1 Then
                GetV(i).Text = Bornes(A + i).ToString
            End If
        Next
    End Sub
#End Region

#Region "Sauvegarder/Ouvrir"
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim f As New Windows.Forms.Librairies.SaveFile
        f.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        f.Filter = "Fichier XML (*.xml)|*.xml"
        Dim r As System.Windows.Forms.DialogResult = f.ShowDialog
        If r = System.Windows.Forms.DialogResult.OK Then
            ' Saves the intervals given to the constructor, not the working copy held in mInter.
            mIntervals.SaveXML(f.FileName)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim f As New Windows.Forms.Librairies.OpenFile
        f.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        f.Filter = "Fichier XML (*.xml)|*.xml"
        Dim r As System.Windows.Forms.DialogResult = f.ShowDialog
        If r = System.Windows.Forms.DialogResult.OK Then
            ' A load error is reported and the dialog is left as it was.
            Try
                mIntervals.OpenXML(f.FileName)
            Catch ex As Exception
                MsgBox("Le fichier n'est pas un fichier d'intervalles valide !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Réessayez")
                Exit Sub
            End Try
            ' ResetInit has to run before Init, because Init adds the controls to the collections
            ' again and attaches the handlers again.
            ResetInit()
            Init()
        End If
    End Sub

    ''' <summary>
    ''' Removes the handlers so that a reload does not attach a second one that would fire twice on
    ''' each event. It clears the collections so the same controls are not added again, and replaces
    ''' Stat so the values are not added to the old statistics.
    ''' </summary>
    Private Sub ResetInit()
        For Each P As PictureBox In PCollec
            RemoveHandler P.Paint, AddressOf PPaint
        Next
        For Each Q As SELRAZO.Windows.Forms.TextBoxNumber In QCollec
            RemoveHandler Q.TextChanged, AddressOf QTextChanged
        Next
        For Each V As SELRAZO.Windows.Forms.TextBoxNumber In VCollec
            RemoveHandler V.TextChanged, AddressOf VTextChanged
        Next
        PCollec.Clear()
        QCollec.Clear()
        VCollec.Clear()
        Stat = New Base.Variables.MyStat
    End Sub

#End Region

End Class
End Namespace
