' Defines reference ellipsoids and their catalogue. MyEllipsoide keeps the semi-axes a and b and
' derives the flattening, the inverse flattening and both eccentricities from them in Calcule.
' MyEllipsoides(True) loads the embedded ellipsoid resource, then appends the entries of
' CustomEllipses.prj from the application root and flags those as custom. Name lookups return the
' first match in that order. Serializing one ellipsoid is handed to MySerialiseur.
Imports System

Namespace GeoProjections
#Region "Déclaration des ellipses"
<Serializable()> _
Public Class MyEllipsoide
    Implements System.Runtime.Serialization.ISerializable

    Public Nom As String
    Public Libelle As String
    Public Remarque As String
    Public a As Double      'grand Axe
    Public b As Double      'petit Axe
    ''' <summary>
    ''' InvF, F and the eccentricity fields are derived values and match a and b only after Calcule
    ''' has run. The five-argument constructor calls Calcule, but assigning a or b directly does
    ''' not.
    ''' </summary>
    Public InvF As Double
    Public F As Double
    Public e As Double  '1er excentricite
    Public e2 As Double
    Public eprime As Double '2eme excentricite
    Public eprime2 As Double
    Public IsCustom As Boolean = False

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Nom and Libelle are trimmed, so they must not be Nothing. Remarque is kept as given.
    ''' </summary>
    Public Sub New(ByVal Nom As String, ByVal Libelle As String, ByVal a As Double, ByVal b As Double, ByVal Remarque As String)
        Me.Nom = Nom.Trim
        Me.Libelle = Libelle.Trim
        Me.Remarque = Remarque
        Me.a = a
        Me.b = b
        Calcule()
    End Sub
    ''' <summary>
    ''' Worked example with a = 10 and b = 8: F = 2/10 = 0.2 and InvF = 10/2 = 5. e2 = (100 -
    ''' 64)/100 = 0.36, so e = 0.6, and eprime2 = 36/64 = 0.5625, so eprime = 0.75. When a equals b,
    ''' F is 0 and InvF divides a Double by zero, giving Infinity.
    ''' </summary>
    Sub Calcule()
        F = (a - b) / a
        InvF = a / (a - b)
        e = Math.Sqrt((a ^ 2 - b ^ 2) / a ^ 2)
        e2 = e ^ 2
        eprime = Math.Sqrt((a ^ 2 - b ^ 2) / b ^ 2)
        eprime2 = eprime ^ 2
    End Sub

    ''' <summary>
    ''' Writes six semicolon-separated fields, Nom;Libelle;a;b;F;Remarque. This matches the column
    ''' layout the loaders read, where the F column is skipped because Calcule recomputes it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nom & ";" & Libelle & ";" & a.ToString & ";" & b.ToString & ";" & F.ToString & ";" & Remarque
    End Function

    'Les 2 méthodes pour la sérialisation
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New() 'on doit initialiser avec les valeurs par défaut
        'récupère les valeurs depuis info en utilisant le type de données pour faire cast
        Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
    ''' <summary>
    ''' Writes this object into info through MySerialiseur.GetValues, passing the same type and
    ''' flags that the deserializing constructor passes to SetValues.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
End Class

''' <summary>
''' Ordered list of MyEllipsoide built on CollectionBase. Add appends without name checks, so when
''' names repeat, the earliest entry wins in lookups.
''' </summary>
Public Class MyEllipsoides
    Inherits CollectionBase

    'constructeur
    Public Sub New(ByVal Init As Boolean)
        If Init = True Then
            SetEllipsoides()
            SetCustomEllipsoides()
        End If
    End Sub

    'Propriétés (indexeur seulement)
    'indexeur par clé, ici custom type nom
    Default Public ReadOnly Property Item(ByVal Key As String) As MyEllipsoide
        Get
            ' Linear scan in insertion order. Returns Nothing when no Nom equals Key exactly.
            For Each D As MyEllipsoide In List
                If D.Nom = Key Then Return D
            Next
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As MyEllipsoide
        Get
            Return CType(List(Index), MyEllipsoide)
        End Get
    End Property

    'Méthodes
    Public Sub SetEllipsoides()
        ' Uses the same line rules as the datum loaders: ISO-8859-1 text, CR-terminated lines, and
        ' blank lines or lines starting with a quote and two dashes skipped.
        Dim File As New System.IO.StreamReader(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Parseur.Ellipsoides.txt"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim contents As String = File.ReadToEnd
        File.Close()
        Dim I As Integer
        Dim Lignes() As String = contents.Split(ControlChars.Cr)
        Dim T() As String
        Dim Nom, Libelle, Remarque As String
        Dim a, b As Double
        Dim E As MyEllipsoide
        For I = 0 To Lignes.Length - 1
            contents = Lignes(I).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
            If contents <> "" AndAlso contents.StartsWith(Chr(34) & "--") = False Then
                T = contents.Split(";")
                ' Each line needs at least six fields. For example, 'E1;Label;10;8;0.2;note'
                ' yields a = 10, b = 8 and Remarque 'note'; the fifth column is not read because
                ' Calcule derives F.
                Nom = T(0) : Libelle = T(1) : a = CDbl(T(2)) : b = CDbl(T(3)) : Remarque = T(5)
                E = New MyEllipsoide(Nom, Libelle, a, b, Remarque)
                Add(E)
            End If
        Next
    End Sub

    Public Sub SetCustomEllipsoides()
        ' A missing custom file is skipped without error. The file uses the same six-column layout
        ' as the built-in resource.
        If System.IO.File.Exists(System.IO.Path.Combine(Selrazo.Config.Déclarations.AppRacine, "CustomEllipses.prj")) = False Then Exit Sub
        Dim File As System.IO.StreamReader = New System.IO.StreamReader(System.IO.Path.Combine(Selrazo.Config.Déclarations.AppRacine, "CustomEllipses.prj"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Contents As String = File.ReadToEnd
        File.Close()
        Dim I As Integer
        Dim Lignes() As String = Contents.Split(ControlChars.Cr)
        Dim T() As String
        Dim Nom, Libelle, Remarque As String
        Dim a, b As Double
        Dim E As MyEllipsoide, E2 As MyEllipsoide
        For I = 0 To Lignes.Length - 1
            Contents = Lignes(I).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
            If Contents <> "" AndAlso Contents.StartsWith(Chr(34) & "--") = False Then
                T = Contents.Split(";")
                Nom = T(0) : Libelle = T(1) : a = CDbl(T(2)) : b = CDbl(T(3)) : Remarque = T(5)
                E = New MyEllipsoide(Nom, Libelle, a, b, Remarque)
                Add(E)
                ' Flags the ellipsoid just added, even when an earlier entry carries the same name.
                If Me.CleExiste(E.Nom) Then
                    E2 = E
                    E2.IsCustom = True
                End If
            End If
        Next

    End Sub
    Public Sub Add(ByVal V As MyEllipsoide)
        List.Add(V)
    End Sub
    ''' <summary>
    ''' Return Nothing yields False for a Boolean function.
    ''' </summary>
    Public Function CleExiste(ByVal Cle As String) As Boolean
        Dim I As Integer
        For I = 0 To List.Count - 1
            Dim D As MyEllipsoide = Item(I)
            If D.Nom = Cle Then Return True
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes the first ellipsoid with that Nom and returns True. When none matches, the
    ''' function's return variable keeps its default of False. Exit For matters because RemoveAt
    ''' shifts the later items while the loop bound is fixed.
    ''' </summary>
    Public Function Remove(ByVal Cle As String) As Boolean
        Dim I As Integer
        For I = 0 To List.Count - 1
            Dim D As MyEllipsoide = Item(I)
            If D.Nom = Cle Then
                RemoveAt(I)
                Remove = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Collects the flagged ellipsoids into a new collection built with Init False, so nothing is
    ''' reloaded. The same objects are shared, not copied.
    ''' </summary>
    Public Function GetCustomEllipses() As MyEllipsoides
        Dim Pays As New MyEllipsoides(False)
        Dim I As Integer
        Dim E As MyEllipsoide
        For I = 0 To List.Count - 1
            E = Item(I)
            If E.IsCustom = True Then Pays.Add(E)
        Next
        Return Pays
    End Function
End Class
#End Region

End Namespace
