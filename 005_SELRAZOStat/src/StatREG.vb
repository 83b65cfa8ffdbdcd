''' <summary>
''' Collects the settings of a regression (an individual identifier, a response variable, a list of
''' regressors, a list of modal regressors and a set of excluded individuals) and turns them into
''' script text through GetSyntaxe. The selection buttons do not fill anything themselves; they
''' raise events so the host can show a picker and then call SetVar, SetModal, SetIndi or SetReg.
''' The host must set mLib and mFile before calling GetSyntaxe, because they name the source table.
''' Excluded individuals build up in mIndivExclus through VireIndividu, and nothing in the class
''' clears that array.
''' </summary>
Public Class StatREG
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Joined as mLib.mFile to name the source table in the generated script.
    ''' </summary>
    Public mFile As String
    Public mLib As String

    ''' <summary>
    ''' Stays Nothing until the first VireIndividu call. Once it is set, GetSyntaxe first builds a
    ''' filtered copy of the table.
    ''' </summary>
    Public mIndivExclus() As String
    Event GetVar()
    Event GetIndi()
    Event GetReg()
    Event GetModal()


    '---> Création
    Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '--> Sélectionne les individus
        RaiseEvent GetIndi()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '--> Sélectionne les régresseurs
        RaiseEvent GetVar()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '--> Sélectionne le régressé
        RaiseEvent GetReg()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '--> Sélectionne les régresseurs modaux
        RaiseEvent GetModal()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '--> Enleve un régresseur
        Dim J As Short

        ' The loop runs backwards so that RemoveAt does not shift items not yet visited. With four
        ' items and items 1 and 2 selected, 2 is removed first and 1 still sits at index 1.
        For J = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items.Item(J).Selected = True Then LVar.Items.RemoveAt(J)
        Next J
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '--> Enleve un régresseur modal
        Dim J As Short

        For J = LMod.Items.Count - 1 To 0 Step -1
            If LMod.Items.Item(J).Selected = True Then LMod.Items.RemoveAt(J)
        Next J
    End Sub

    Public Sub SetVar(ByVal V() As String)
        '--> Initialise les régresseurs
        Dim I As Short

        For I = 0 To V.Length - 1
            ' A name is added only if it is in neither list and does not match, ignoring case, the
            ' individual or the response. This keeps a variable out of both lists at once. Repeats
            ' inside V are also dropped, because IsNewVar sees items added earlier in this loop.
            If IsNewVar(V(I)) = True And IsNewMod(V(I)) = True And V(I).ToUpper <> Ind.Text.ToUpper And V(I).ToUpper <> VReg.Text.ToUpper Then
                LVar.Items.Add(V(I))
            End If
        Next I
    End Sub
    Public Sub SetModal(ByVal V() As String)
        '--> Initialise les régresseurs modaux
        Dim I As Short

        For I = 0 To V.Length - 1
            If IsNewVar(V(I)) = True And IsNewMod(V(I)) = True And V(I).ToUpper <> Ind.Text.ToUpper And V(I).ToUpper <> VReg.Text.ToUpper Then
                LMod.Items.Add(V(I))
            End If
        Next I
    End Sub
    ''' <summary>
    ''' Does a linear scan that ignores case. IsNewMod does the same over LMod.
    ''' </summary>
    Private Function IsNewVar(ByVal V As String) As Boolean
        '--> RECHERCHE SI L'ELEMENT EXISTE DEJA VARS
        Dim A As ListViewItem

        For Each A In LVar.Items
            If A.Text.ToUpper = V.ToUpper Then Return False
        Next A
        Return True
    End Function
    Private Function IsNewMod(ByVal V As String) As Boolean
        '--> RECHERCHE SI L'ELEMENT EXISTE DEJA MODS
        Dim A As ListViewItem

        For Each A In LMod.Items
            If A.Text.ToUpper = V.ToUpper Then Return False
        Next A
        Return True
    End Function
    Public Sub SetIndi(ByVal V As String)
        '--> Initialise l'individu
        Ind.Text = V
    End Sub
    Public Sub SetReg(ByVal V As String)
        '--> Initialise le régressé
        VReg.Text = V
    End Sub

    Public Sub VireIndividu(ByVal Indiv As String)
        '--> Vire un individu

        If mIndivExclus Is Nothing Then
            ' The array grows by one per call and keeps duplicates: the first call gives length 1,
            ' the second length 2.
            ReDim mIndivExclus(0)
        Else
            ReDim Preserve mIndivExclus(UBound(mIndivExclus) + 1)
        End If
        mIndivExclus(UBound(mIndivExclus)) = Indiv
    End Sub

    Public Function GetSyntaxe() As String
        '--> Retourne la syntaxe M2k de l'analyse
        Dim S As String
        Dim I As Integer
        Dim J As Short

        ' With no regressor or no response, an empty string is returned for the caller to test.
        If LVar.Items.Count = 0 Or VReg.Text = "" Then Return ""

        S = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf

        If Not mIndivExclus Is Nothing Then
            AddCode(S, "Tab Temp.SourceReg ;")

            '--> Ouvre le fichier
            AddCode(S, "  Ouvre " & mLib & "." & mFile & " ;")

            For I = 0 To UBound(mIndivExclus)
                If Ind.Text <> "" Then
                    ' Compares the identifier column to a quoted value. With Ind "CODE" and
                    ' exclusion "A12" this gives "If CODE = 'A12' Then ;".
                    AddCode(S, "  If " & Ind.Text & " = '" & mIndivExclus(I) & "' Then ;")
                    AddCode(S, "    Delete ;")
                    AddCode(S, "  EndIf ;")
                Else
                    ' Without an identifier, the row number _N_ is compared unquoted, so the
                    ' entries should be numbers.
                    AddCode(S, "  If _N_ = " & mIndivExclus(I) & " Then ;")
                    AddCode(S, "    Delete ;")
                    AddCode(S, "  EndIf ;")
                End If
            Next I
            AddCode(S, "  Fintab ;")
        End If

        AddCode(S, "Proc REG ;")
        If Not mIndivExclus Is Nothing Then
            AddCode(S, "  Table Temp.SourceReg ;")
        Else
            AddCode(S, "  Table " & mLib & "." & mFile & " ;")
        End If
        If Ind.Text <> "" Then
            AddCode(S, "  Ind " & Ind.Text & " ;")
        End If
        AddCode(S, "  Y " & VReg.Text & " ;")

        ' The X line is built inline and ends with a space before the semicolon, for example "  X
        ' AGE POIDS ;".
        S &= "  X "
        For J = 0 To LVar.Items.Count - 1
            S &= LVar.Items(J).Text & " "
        Next J
        S &= ";" & vbCrLf
        If LMod.Items.Count > 0 Then
            S &= "  Mod "
            For J = 0 To LMod.Items.Count - 1
                S &= LMod.Items(J).Text & " "
            Next J
            S &= ";" & vbCrLf
        End If
        ' Leaving IsConst unchecked emits NoInt.
        If IsConst.Checked = False Then AddCode(S, "  NoInt ;")
        AddCode(S, "  Sorties Residus='WORK.Residus' Estimes='WORK.Estimes' ;")
        AddCode(S, "FinProc ;")

        Return S
    End Function
    ''' <summary>
    ''' Appends the code and a CRLF to the caller's string, which is passed ByRef.
    ''' </summary>
    Public Sub AddCode(ByRef St As String, ByVal Code As String)
        St &= Code & vbCrLf
    End Sub
End Class
