' Holds the statistics and drawing settings attached to data variables, and a collection that
' keeps those variables under integer keys. MyStat takes a set of numbers, computes min, max,
' mean, standard deviation, variance, count and median through Stats, and fills text templates
' from them. MyVariables looks variables up by name, imports parser variables, copies values or
' properties across by matching names, reorders by name length, and picks out the numeric extra
' variables. MyVariable extends the parser variable with a diagram, a background, a bullet,
' statistics and an optional symbol. It writes its diagram settings to XML and reads them back,
' produces a layer syntax line, and deep-copies itself for the collection's Clone.
Imports System.Text
Imports System.Runtime.Serialization
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Config.MyXML
Imports System.Drawing
Imports System.Xml

Namespace Base.Variables
    ''' <summary>
    ''' Statistics over one array of doubles. Each AddValue overload replaces TVal and then calls
    ''' Calcule, so the summary fields always match the last non-empty array.
    ''' </summary>
    <Serializable()> Public Class MyStat
        Implements ICloneable
        Implements IDisposable
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Q1 and Q2 (default 0 and 1), VraiMin and VraiMax are never set by Calcule; they are only
        ''' read by GetTexte and copied by Clone.
        ''' </summary>
        Public Q1 As Double = 0
        Public Q2 As Double = 1
        Public Min As Double
        Public VraiMin As Double
        Public Max As Double
        Public VraiMax As Double
        Public N As Integer = 0
        Public Moyenne As Double = 0
        Public Variance As Double = 0
        Public Mediane As Double = 0
        Public Std As Double = 0
        Public TVal As Double()

        ''' <summary>
        ''' Only drops the values; Min, Max, N and the other results keep their last computed
        ''' numbers.
        ''' </summary>
        Public Sub Clear()
            TVal = Nothing
        End Sub

        ''' <summary>
        ''' Each element is converted from Object to Double on assignment, so a non-numeric element
        ''' raises a cast error. An empty list gives an empty array, Calcule returns early, and the
        ''' previous results remain.
        ''' </summary>
        Public Sub AddValue(ByVal V As ArrayList)
            Dim A As Object() = V.ToArray
            ReDim TVal(A.Length - 1)
            For I As Integer = 0 To TVal.Length - 1
                TVal(I) = A(I)
            Next
            Calcule()
        End Sub

        ''' <summary>
        ''' Appends rather than replaces: with 3 stored values and 2 new ones, the array grows to 5
        ''' and the new values land at positions 3 and 4. The statistics are then recomputed over
        ''' all 5.
        ''' </summary>
        Public Sub AddValueSansClear(ByVal V As ArrayList)
            If TVal Is Nothing Then
                AddValue(V)
                Exit Sub
            End If
            Dim A As Object() = V.ToArray
            ' ReDim Preserve keeps the old values; after it TVal.Length already counts the new
            ' items, which the offset below relies on.
            ReDim Preserve TVal(TVal.Length - 1 + A.Length)
            For I As Integer = 0 To A.Length - 1
                TVal(I + TVal.Length - A.Length) = A(I)
            Next
            Calcule()
        End Sub

        ''' <summary>
        ''' The array is kept by reference, not copied, so later changes by the caller show up here.
        ''' Nothing becomes a one-element array holding 0, giving N = 1 and Min = Max = Moyenne = 0.
        ''' </summary>
        Public Sub AddValue(ByVal V As Double())
            If Not IsNothing(V) Then
                TVal = V
            Else
                ReDim TVal(0)
            End If
            Calcule()
        End Sub

        ''' <summary>
        ''' Pct is a fraction, not a percentage: 0.5 gives the median and 0.25 the first quartile.
        ''' It returns 0 when there are no values.
        ''' </summary>
        Public Function Quartile(ByVal Pct As Double) As Double
            If TVal Is Nothing Then Return 0
            If TVal.Length = 0 Then Return 0
            Return Stats.Quartile(TVal, Pct)
        End Function

        ''' <summary>
        ''' Empty or missing data leaves every field unchanged instead of zeroing it.
        ''' </summary>
        Public Sub Calcule()
            If TVal Is Nothing Then Exit Sub
            If TVal.Length = 0 Then Exit Sub
            Min = Stats.Min(TVal)
            Max = Stats.Max(TVal)
            Moyenne = Stats.Moyenne(TVal)
            Std = Stats.EcartType(TVal)
            Variance = Stats.Variance(TVal)
            N = TVal.Length
            Mediane = Quartile(0.5)
        End Sub

        ''' <summary>
        ''' Replaces &amp;-codes with the current results, turning any comma decimal separator into
        ''' a dot. For example, "&amp;moyenne" with a mean of 12,5 becomes "12.5", and "&amp;somme"
        ''' is rebuilt as Moyenne times N.
        ''' </summary>
        Public Function GetTexte(ByVal St As String) As String
            If St = Nothing Then Return Nothing
            Dim TempTexte As String = St
            TempTexte = TempTexte.Replace("&min", Min.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&borneinf", VraiMin.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&max", Max.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&bornesup", VraiMax.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&variance", Variance.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&std", Std.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&moyenne", Moyenne.ToString.Replace(",", "."))
            ' "&n" runs after "&min", and no other code starts with "&n", so it cannot consume
            ' part of a longer code.
            TempTexte = TempTexte.Replace("&n", N.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&qmin", Q1.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&qmax", Q2.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&mediane", Mediane.ToString.Replace(",", "."))
            TempTexte = TempTexte.Replace("&somme", (Moyenne * N).ToString.Replace(",", "."))
            Dim I As Single = 99.5
            Dim Code As String
            Dim Code2 As String
            Do
                ' Whole percentiles use two digits, so the 5th percentile is written "&q05", not
                ' "&q5". Going downward means "&q25.5" is replaced before "&q25" could match its
                ' first characters.
                Code = "&q" & Format(I, "00")
                Code2 = "&q" & Format(I, "00")
                If Int(I) <> I Then
                    ' In a comma culture Format gives "&q02,5", so both that form and the dotted
                    ' form "&q02.5" are accepted.
                    Code = "&q" & Format(I, "00.0")
                    Code2 = Code.Replace(",", ".")
                End If
                If TempTexte.IndexOf(Code) > -1 Then
                    ' Example: "&q25" is replaced with Quartile(0.25).
                    TempTexte = TempTexte.Replace(Code, Quartile(I / 100).ToString.Replace(",", "."))
                End If
                If TempTexte.IndexOf(Code2) > -1 Then
                    TempTexte = TempTexte.Replace(Code2, Quartile(I / 100).ToString.Replace(",", "."))
                End If
                I -= 0.5
            Loop Until I < 0.5

            Return RemplaceFormat(TempTexte)
        End Function

        ''' <summary>
        ''' The scalar fields are copied, but TVal is the same array, so the copy and the original
        ''' share their raw values.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim H As New MyStat
            H.Q1 = Q1
            H.Q2 = Q2
            H.N = N
            H.Min = Min
            H.Max = Max
            H.VraiMax = VraiMax
            H.VraiMin = VraiMin
            H.Variance = Variance
            H.Moyenne = Moyenne
            H.Mediane = Mediane
            H.Std = Std
            If Not TVal Is Nothing Then H.TVal = TVal
            Return H
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            TVal = Nothing
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Deserialization constructor: the fields are filled by MySerialiseur from the
        ''' SerializationInfo, the counterpart of GetObjectData below.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(CType(Me, Object), info)
        End Sub

        Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(CType(Me, Object), info)
        End Sub

    End Class

    ''' <summary>
    ''' Keys are integers. Most members walk keys 0 to Count - 1 through Me(I), so they expect the
    ''' keys to be contiguous from 0. A missing key yields Nothing there, and reading .Nom on it
    ''' then throws.
    ''' </summary>
    Public Class MyVariables
        Inherits Collections.DictionaryBase
        Implements ICloneable
        Implements IDisposable
        ''' <summary>
        ''' IDIndex and ValeurIndex are keys of the identifier and value variables, which GetVarsSup
        ''' and GetVarsSupPotentielles leave out. -1 excludes nothing.
        ''' </summary>
        Public IDIndex As Integer = -1
        Public ValeurIndex As Integer = -1

        Default Public Property Item(ByVal Index As Integer) As MyVariable
            Get
                ' A missing key returns Nothing instead of throwing, because Dummy is never
                ' assigned.
                If Dictionary.Contains(Index) Then Return CType(Dictionary.Item(Index), MyVariable)

                'cas Pour Vars = Nothing ou vide
                Dim Dummy As MyVariable
                Return Dummy
            End Get

            Set(ByVal Value As MyVariable)
                Dictionary.Item(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Searches by each variable's Index field, not by dictionary key. After SetOrder the two
        ''' can differ, so this is how the user-chosen order is read.
        ''' </summary>
        Public ReadOnly Property ItemByPosition(ByVal Index As Integer) As MyVariable
            Get
                For Each de As DictionaryEntry In Me
                    Dim A As MyVariable = CType(de.Value, MyVariable)
                    If A.Index = Index Then Return CType(de.Value, MyVariable)
                Next
                Dim Dummy As MyVariable
                Return Dummy
            End Get
        End Property

        ''' <summary>
        ''' A key already in use leaves the collection unchanged. With Tri, every variable is
        ''' re-keyed 0..n-1 in the order given by TriTmp from TriLongueurDecroissante, and its Index
        ''' is updated to match.
        ''' </summary>
        Public Function Add(ByVal Index As Integer, ByVal V As MyVariable, ByVal Tri As Boolean)
            If Not Dictionary.Contains(Index) Then
                V.Index = Index
                Dictionary.Add(Index, V)
                If Tri Then
                    Dim TriTmp() As Integer
                    Dim TempArray(Count - 1) As String
                    Dim Originaux(Count - 1) As MyVariable
                    For I As Integer = 0 To Count - 1
                        TempArray(I) = Me(I).Nom
                        Originaux(I) = Me(I)
                    Next
                    Parseur.Cryptage.TriLongueurDecroissante(TempArray, TriTmp)
                    ' The dictionary is emptied before being refilled, so Originaux must already
                    ' hold every variable; TriTmp(I) is an index into that array.
                    Dictionary.Clear()
                    For I As Integer = 0 To Originaux.Length - 1
                        Originaux(TriTmp(I)).Index = I
                        Dictionary.Add(I, Originaux(TriTmp(I)))
                    Next
                End If
            End If
        End Function

        Public Function Add(ByVal Index As Integer, ByVal V As MyVariable)
            If Not Dictionary.Contains(Index) Then
                V.Index = Index
                Dictionary.Add(Index, V)
            End If
        End Function

        ''' <summary>
        ''' The key and Index are both Count, which keeps keys contiguous only if they already run
        ''' from 0 to Count - 1; otherwise the key may collide and Dictionary.Add throws.
        ''' </summary>
        Public Function Add(ByVal V As MyVariable)
            V.Index = Count
            Dictionary.Add(Count, V)
        End Function

        ''' <summary>
        ''' The parser variable is turned into a MyVariable through SetMyVariable, so its diagram,
        ''' background and statistics keep the constructor defaults. Duplicate names are refused
        ''' case-insensitively.
        ''' </summary>
        Private Function AddImport(ByVal Index As Integer, ByVal V As Parseur.MyVariable)
            If Not Dictionary.Contains(Index) And Not VariableExiste(V.Nom) Then
                Dim TempVariable As New MyVariable
                TempVariable.SetMyVariable(V)
                TempVariable.Index = Index
                Dictionary.Add(Index, TempVariable)
                TriVariablesLongueur()
            End If
        End Function

        ''' <summary>
        ''' Adds at key Count and skips names already present, so when Vs has repeated names only
        ''' the first is kept.
        ''' </summary>
        Public Function AddImport(ByVal V As Parseur.MyVariable)
            If Not VariableExiste(V.Nom) Then
                Dim TempVariable As New MyVariable
                TempVariable.SetMyVariable(V)
                AddImport(Count, V)
            End If
        End Function

        Public Function AddImport(ByVal Vs As Parseur.MyVariables)
            For I As Integer = 0 To Vs.Count - 1
                AddImport(Vs(I))
            Next
        End Function

        ''' <summary>
        ''' Matching is by name, case-insensitive. Every property of the matching variable is
        ''' overwritten, Nom included, so the casing of the incoming name wins. Names missing on
        ''' either side are ignored.
        ''' </summary>
        Public Function SetProprietes(ByVal Vs As MyVariables)
            For Each de As DictionaryEntry In Vs
                Dim V As MyVariable = CType(de.Value, MyVariable)
                If VariableExiste(V.Nom) Then
                    Dim TempVariable As MyVariable = Variable(V.Nom)
                    TempVariable.SetProprietes(V)
                End If
            Next
        End Function

        ''' <summary>
        ''' Only Valeur is copied across, and Vars must have contiguous keys because it is read with
        ''' Vars(I).
        ''' </summary>
        Public Function SetValues(ByVal Vars As MyVariables)
            For I As Integer = 0 To Vars.Count - 1
                Dim V As MyVariable = Vars(I)
                If VariableExiste(V.Nom) Then
                    Dim TempVariable As MyVariable = Variable(V.Nom)
                    TempVariable.Valeur = V.Valeur
                End If
            Next
        End Function

        ''' <summary>
        ''' Temp is one row of text values laid out in the order of Vs. Example: Vs holds A, B, C
        ''' and Temp = {"1","2"}; A gets "1", B gets "2", and C (position 2) is skipped because it
        ''' is not below Temp.Length.
        ''' </summary>
        Public Function SetValues(ByVal Temp() As String, ByVal Vs As Parseur.MyVariables)
            For I As Integer = 0 To Count - 1
                Dim V As MyVariable = Me(I)
                If Vs.VariableExiste(V.Nom) Then
                    Dim Ind As Integer = Vs.IndiceVariable(V.Nom)
                    If Ind >= 0 And Ind < Temp.Length Then
                        V.Valeur = Temp(Ind)
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' This is the reverse of VariableExiste, with the same case-insensitive comparison.
        ''' </summary>
        Public Function IsNouvelleVariable(ByVal Nom As String) As Boolean
            For I As Integer = 0 To Count - 1
                Dim V As MyVariable = Me(I)
                If V.Nom.ToUpper = Nom.ToUpper Then
                    Return False
                End If
            Next
            Return True
        End Function


        Public Function Variable(ByVal Nom As String) As MyVariable
            For I As Integer = 0 To Count - 1
                Dim V As MyVariable = Me(I)
                If V.Nom.ToUpper = Nom.ToUpper Then
                    Return V
                End If
            Next
            Return Nothing
        End Function

        Public Function VariableExiste(ByVal Nom As String) As Boolean
            For I As Integer = 0 To Count - 1
                Dim V As MyVariable = Me(I)
                If V.Nom.ToUpper = Nom.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the dictionary key where the name is found, or -1 if it is absent.
        ''' </summary>
        Public Function IndiceVariable(ByVal Nom As String) As Integer
            For I As Integer = 0 To Count - 1
                If Me(I).Nom.ToUpper = Nom.ToUpper Then Return I
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Builds a new collection and leaves this one unchanged. The clones are keyed 0..n-1 in
        ''' sorted order, and Add renumbers their Index. IDIndex and ValeurIndex are not carried
        ''' over and stay at -1.
        ''' </summary>
        Public Function TriVariablesLongueur() As MyVariables
            Dim TriTmp() As Integer
            Dim TempArray(Count - 1) As String
            For I As Integer = 0 To Count - 1
                TempArray(I) = Me(I).Nom
            Next
            Parseur.Cryptage.TriLongueurDecroissante(TempArray, TriTmp)
            'Reconstitution au bon ordre
            Dim V As New MyVariables
            For I As Integer = 0 To Count - 1
                V.Add(Me(TriTmp(I)).Clone)
            Next
            Return V

        End Function


        ''' <summary>
        ''' Clears the flag on every variable, so a later GetVarsSup returns an empty collection.
        ''' </summary>
        Public Sub ClearVarsSup()
            For I As Integer = 0 To Count - 1
                If Me(I).IsVariableSupplementaire Then
                    Me(I).IsVariableSupplementaire = False
                End If
            Next
        End Sub

        ''' <summary>
        ''' Keeps variables that are flagged as supplementary and are numeric, skipping the ID and
        ''' value keys. The nested single-line Ifs act as one AND. The copies are renumbered from 0
        ''' in H.
        ''' </summary>
        Public Function GetVarsSup() As MyVariables
            Dim H As New MyVariables
            For I As Integer = 0 To Count - 1
                If IDIndex <> I And ValeurIndex <> I Then If Me(I).IsVariableSupplementaire Then If MyVariable.IsTypeNumeric(Me(I).mType) Then H.Add(Me(I).Clone)
            Next
            Return H
        End Function

        ''' <summary>
        ''' Same filter as GetVarsSup without the flag test: every numeric variable other than the
        ''' ID and value keys is a candidate.
        ''' </summary>
        Public Function GetVarsSupPotentielles() As MyVariables
            Dim H As New MyVariables
            For I As Integer = 0 To Count - 1
                If IDIndex <> I And ValeurIndex <> I Then If MyVariable.IsTypeNumeric(Me(I).mType) Then H.Add(Me(I).Clone)
            Next
            Return H
        End Function

        ''' <summary>
        ''' Opens the ordering dialog. On OK, each variable takes its Index from the dialog's copy
        ''' with the same name, so every name must exist there. The dictionary keys do not change;
        ''' only Index does. The form is disposed when the Using block ends.
        ''' </summary>
        Public Function SetOrder() As Boolean
            Using Ord As New Formes.Variables.SetOrder(Me)
            If Ord.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                For Each de As DictionaryEntry In Me
                    Dim V As MyVariable = CType(de.Value, MyVariable)
                    V.Index = Ord.mVs.Variable(V.Nom).Index
                Next
                Return True
            End If
            End Using
            Return False
        End Function

        ''' <summary>
        ''' Each variable is deep-copied through MyVariable.Clone and re-added with Add. Keys and
        ''' Index are therefore reassigned 0..n-1 in the dictionary's enumeration order, while
        ''' IDIndex and ValeurIndex are copied as they are.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim v As New MyVariables
            v.IDIndex = IDIndex
            v.ValeurIndex = ValeurIndex
            For Each de As DictionaryEntry In Me
                Dim V1 As MyVariable = CType(de.Value, MyVariable)
                v.Add(CType(V1.Clone, MyVariable))
            Next
            Return v
        End Function

        ''' <summary>
        ''' Disposes every variable before emptying the dictionary, so the variables must not be
        ''' used afterwards.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            For Each de As DictionaryEntry In Me
                Dim V As MyVariable = CType(de.Value, MyVariable)
                V.Dispose()
            Next
            Clear()
        End Sub

    End Class

    Public Class MyVariable
        Inherits Parseur.MyVariable
        Implements IDisposable

        ''' <summary>
        ''' Index mirrors the dictionary key whenever the variable is inserted through
        ''' MyVariables.Add; SetOrder and ItemByPosition use it as a display position.
        ''' </summary>
        Public Index As Integer                             'Valeurs supplémentaires pour faire des diagrammes
        Public PathIcone As String
        Public mBack As Dessin.MyBackground
        Public mDiag As MyDiagramme
        Public IsVariableSupplementaire As Boolean
        Public LargeurMax As Single
        Public HauteurMax As Single
        Public HauteurMin As Single

        Public PuceSemi As Dessin.MyPuce                    'Puce pour les diagrammes semi
        Public Stat As MyStat

        Public mSymbol As Selrazo.Utilities.Symboles.MySymbole

        Public IsPositionLibre As Boolean                   'Déplacement libre des diagrammes
        Public PositionLibre As Point

        ''' <summary>
        ''' Each variable carries its diagram, background, semi bullet and statistics, which Clone,
        ''' SetProprietes, GetXML and Dispose read.
        ''' </summary>
        Public Sub New()
            mBack = New Dessin.MyBackground
            mDiag = New MyDiagramme
            PuceSemi = New Dessin.MyPuce
            Stat = New MyStat
        End Sub

        ''' <summary>
        ''' Writes a Graph element indented by niveau tabs, with child elements one level deeper, in
        ''' the names that SetXML reads back. Only Nom is XML-escaped. The numbers use the current
        ''' culture's ToString, which is why SetXML accepts a comma.
        ''' </summary>
        Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim H As New StringBuilder
            Dim offsetGlobal As String = ""
            For I As Integer = 1 To niveau
                offsetGlobal &= vbTab
            Next
            Dim offset As String = offsetGlobal & vbTab
            If IsHeader Then
                ' The XML declaration is written only for the outermost call, so nested calls can
                ' embed the result inside a larger document.
                H.Append("<?xml version='1.0' encoding='UTF-8'?>")
                H.Append(vbNewLine)
                H.Append(vbNewLine)
            End If
            H.Append(offsetGlobal & "<Graph Nom='" & System.Security.SecurityElement.Escape(Nom) & "'>" & vbNewLine)
            SetBalise(H, niveau + 1, "IsVariableSupplementaire", IsVariableSupplementaire.ToString)
            SetBalise(H, niveau + 1, "Type", mDiag.mTypeDiagramme.ToString)
            SetBalise(H, niveau + 1, "Largeur", LargeurMax.ToString)
            SetBalise(H, niveau + 1, "Hauteur", HauteurMax.ToString)
            SetBalise(H, niveau + 1, "HauteurMin", HauteurMin.ToString)
            SetBalise(H, niveau + 1, "IsPositionLibre", IsPositionLibre.ToString)
            SetBalise(H, niveau + 1, "PositionLibre", GetXMLPoint(PositionLibre))
            H.Append(mBack.GetXML(False, niveau + 1))
            SetBaliseFerme(H, niveau, "Graph")
            Return H.ToString

        End Function

        ''' <summary>
        ''' Every element except Background must be present. Largeur, Hauteur and HauteurMin are
        ''' read as Single, with either a comma or a dot as decimal separator.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPath.XPathNodeIterator)
            Dim Inodes As XPath.XPathNodeIterator = It.Current.Select("IsVariableSupplementaire")
            Inodes.MoveNext()
            IsVariableSupplementaire = Boolean.Parse(Inodes.Current.Value)
            Inodes = It.Current.Select("Type")
            Inodes.MoveNext()
            mDiag.mTypeDiagramme = CType([Enum].Parse(GetType(MyDiagramme.TypeDiagramme), Inodes.Current.Value), MyDiagramme.TypeDiagramme)
            Inodes = It.Current.Select("Largeur")
            Inodes.MoveNext()
            LargeurMax = Single.Parse(Inodes.Current.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
            Inodes = It.Current.Select("Hauteur")
            Inodes.MoveNext()
            HauteurMax = Single.Parse(Inodes.Current.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
            Inodes = It.Current.Select("HauteurMin")
            Inodes.MoveNext()
            HauteurMin = Single.Parse(Inodes.Current.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
            Inodes = It.Current.Select("IsPositionLibre")
            Inodes.MoveNext()
            IsPositionLibre = Boolean.Parse(Inodes.Current.Value)
            Inodes = It.Current.Select("PositionLibre")
            Inodes.MoveNext()
            PositionLibre = GetPointFromXML(Inodes.Current.Value)
            Inodes = It.Current.Select("Background")
            If Inodes.MoveNext() Then mBack.SetXMLAll(Inodes)
        End Sub

        Public Sub OpenSymbole()
            mSymbol = Utilities.Symboles.MySymbole.Open
        End Sub

        ''' <summary>
        ''' Builds one space-separated line. A variable that is not supplementary is written only as
        ''' "Var = NAME Masquer ". For a supplementary one, CInt rounds halves to even, so 12.5
        ''' gives 12 and 13.5 gives 14. A symbol, when set, replaces the border syntax from the
        ''' background.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH() As String
            Dim H As String = ""
            H += "Var = " & Nom & " "
            If IsVariableSupplementaire Then
                H += "LMax = " & CInt(LargeurMax).ToString & " "
                H += "HMax = " & CInt(HauteurMax).ToString & " "
                H += "HMin = " & CInt(HauteurMin).ToString & " "
                If mSymbol IsNot Nothing Then
                    H += "Symbole = '" & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mSymbol.Fichier) & "'"
                Else
                    H += mBack.GetSyntaxeCOUCHEMSH("BORD")
                End If

            Else
                H += "Masquer "
            End If
            Return H
        End Function

        ''' <summary>
        ''' Copies only the fields inherited from the parser variable and leaves the diagram,
        ''' background, statistics and Index untouched.
        ''' </summary>
        Public Sub SetMyVariable(ByVal V As Parseur.MyVariable)
            Nom = V.Nom
            mType = V.mType
            mFormat = V.mFormat
            Label = V.Label
            Position = V.Position
            Longueur = V.Longueur
            Valeur = V.Valeur
            IsDrop = V.IsDrop
            IsKeep = V.IsKeep
            IsRetain = V.IsRetain
            IsSupplementaire = V.IsSupplementaire
        End Sub

        ''' <summary>
        ''' Copies everything except Index, which keeps this variable's position. The diagram,
        ''' background, bullet and statistics are cloned rather than shared, but the cloned Stat
        ''' still shares its value array. A missing symbol on V leaves the current mSymbol in place.
        ''' </summary>
        Public Function SetProprietes(ByVal V As MyVariable)
            Valeur = V.Valeur
            Nom = V.Nom
            mType = V.mType
            mFormat = V.mFormat
            Label = V.Label
            Position = V.Position
            Longueur = V.Longueur
            IsDrop = V.IsDrop
            IsKeep = V.IsKeep
            IsRetain = V.IsRetain
            IsSupplementaire = V.IsSupplementaire
            PathIcone = V.PathIcone
            mDiag = CType(V.mDiag.Clone, MyDiagramme)
            IsVariableSupplementaire = V.IsVariableSupplementaire
            LargeurMax = V.LargeurMax
            HauteurMax = V.HauteurMax
            HauteurMin = V.HauteurMin
            mBack = CType(V.mBack.Clone, Dessin.MyBackground)
            PuceSemi = CType(V.PuceSemi.Clone, Dessin.MyPuce)
            Stat = CType(V.Stat.Clone, MyStat)
            IsPositionLibre = V.IsPositionLibre
            PositionLibre = V.PositionLibre
            If V.mSymbol IsNot Nothing Then mSymbol = CType(V.mSymbol.Clone, Utilities.Symboles.MySymbole)
        End Function

        Public Overrides Function ToString() As String
            Return Nom & " = " & Valeur & " ," & mType.ToString & ", " & mFormat & " ," & Label & ", " & Longueur.ToString
        End Function

        ''' <summary>
        ''' Unlike SetProprietes, this copies Index, although MyVariables.Add overwrites it when the
        ''' clone is added to a collection.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim H As New MyVariable
            H.Index = Index
            H.Valeur = Valeur
            H.Nom = Nom
            H.mType = mType
            H.mFormat = mFormat
            H.Label = Label
            H.Position = Position
            H.Longueur = Longueur
            H.IsDrop = IsDrop
            H.IsKeep = IsKeep
            H.IsRetain = IsRetain
            H.IsSupplementaire = IsSupplementaire
            H.PathIcone = PathIcone
            H.mDiag = CType(mDiag.Clone, MyDiagramme)
            H.IsVariableSupplementaire = IsVariableSupplementaire
            H.LargeurMax = LargeurMax
            H.HauteurMax = HauteurMax
            H.HauteurMin = HauteurMin
            H.mBack = CType(mBack.Clone, Dessin.MyBackground)
            H.PuceSemi = CType(PuceSemi.Clone, Dessin.MyPuce)
            H.Stat = CType(Stat.Clone, MyStat)
            H.IsPositionLibre = IsPositionLibre
            H.PositionLibre = PositionLibre
            If mSymbol IsNot Nothing Then H.mSymbol = CType(mSymbol.Clone, Utilities.Symboles.MySymbole)
            Return H
        End Function

        ''' <summary>
        ''' Releases only the statistics and the symbol; the diagram and background are left as they
        ''' are.
        ''' </summary>
        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Stat.Dispose()
            If mSymbol IsNot Nothing Then mSymbol.Dispose()
        End Sub

        ''' <summary>
        ''' Drawing options for one variable's diagram. The defaults are a bar chart with a legend
        ''' and disc points of width 4.
        ''' </summary>
        Public Class MyDiagramme
            Implements ICloneable
            Implements IDisposable

            Public mIsLegend As Boolean = True
            <VBA(False)> Public mPts As Point()
            Public mDensite As Integer = 10
            Public mPtsWidth As Integer = 4
            Public mTypeDeSemi As Couches.Diagrammes.MyGraphItemFactory.TypeDeSemiDePoint = Couches.Diagrammes.MyGraphItemFactory.TypeDeSemiDePoint.UnPointEgalN
            Public mTypeDiagramme As TypeDiagramme = TypeDiagramme.Barres
            Public mTypePt As TypeDePoint = TypeDePoint.Disque

            ''' <summary>
            ''' mPts is shared by reference with the copy; the other fields are value types copied
            ''' one by one.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim H As New MyVariable.MyDiagramme
                If Not IsNothing(mPts) Then H.mPts = mPts
                H.mDensite = mDensite
                H.mPtsWidth = mPtsWidth
                H.mIsLegend = mIsLegend
                H.mTypeDiagramme = mTypeDiagramme
                H.mTypeDeSemi = mTypeDeSemi
                H.mTypePt = mTypePt
                Return H
            End Function

            Public Sub Dispose() Implements System.IDisposable.Dispose
                mPts = Nothing
            End Sub

            ''' <summary>
            ''' GetXML stores these values by name and SetXML reads them back with Enum.Parse, so
            ''' renaming a member breaks saved files, while reordering members does not.
            ''' </summary>
            Public Enum TypeDiagramme
                Barres
                Disques
                NuageDePoints
                Secteurs
                Icones
                DemisCerclesAffrontes
                DisquesPleins
            End Enum

            Public Enum TypeDePoint
                Disque
                Carre
                Diamant
                Etoile
                Plus
                Moins
                Croix
                Triangle
                TriangleInverse
            End Enum

        End Class

    End Class
End Namespace
