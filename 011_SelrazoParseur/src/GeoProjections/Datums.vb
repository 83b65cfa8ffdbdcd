' Builds the catalogue of geodetic datums. MyDatum holds one datum's translations (dx, dy, dz),
' rotations stored in radians, scale, Greenwich shift and an ellipsoid looked up in
' Declarations.Ellipses; MyDatums is an ordered list of them. MyDatums(True) first reads an
' embedded three-parameter resource, then an embedded seven-parameter resource, then appends the
' entries of CustomDatums.prj from the application root, flagging those as custom. Lookups by name
' scan the list in insertion order and stop at the first match, so a custom datum that repeats a
' built-in name is reached only by index. GetCustomDatums gathers the flagged entries, and
' serializing a datum is handed to MySerialiseur.
Imports System
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections

#Region "Déclaration des datums"
''' <summary>
''' Because the class implements ISerializable, the binary formatter calls the protected constructor
''' and GetObjectData below instead of copying the fields itself.
''' </summary>
<Serializable()> _
Public Class MyDatum
    Implements IDatum
    Implements ISerializable

    Private mNom As String
    Private mLibelle As String
    Private mEllipsoide As MyEllipsoide
    Private mRemarque As String
    ''' <summary>
    ''' The transformation starts as the identity: zero shifts, zero rotations, scale 1 and no
    ''' Greenwich shift. The three-parameter constructor leaves rotations and scale at these values.
    ''' </summary>
    Private mdx As Double = 0
    Private mdy As Double = 0
    Private mdz As Double = 0
    Private mrx As Double = 0
    Private mry As Double = 0
    Private mrz As Double = 0
    Private mscale As Double = 1
    Private mshiftGreenwitch As Double = 0
    ''' <summary>
    ''' In this file only SetCustomDatums sets this to True, and GetCustomDatums selects on it.
    ''' </summary>
    Private mIsCustom As Boolean = False

    ''' <summary>
    ''' Leaves the strings and Ellipsoide as Nothing and the numeric fields at their identity
    ''' defaults.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Three-parameter datum: only the translations and the Greenwich shift are given, so rx, ry
    ''' and rz stay 0 and scale stays 1. Nom, Libelle and EllipsoideID must not be Nothing because
    ''' Trim is called on them. Remarque is stored untrimmed.
    ''' </summary>
    Public Sub New(ByVal Nom As String, ByVal Libelle As String, ByVal EllipsoideID As String, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, ByVal shiftGreenwitch As Double, ByVal Remarque As String)
        Me.Nom = Nom.Trim
        Me.Libelle = Libelle.Trim
        Ellipsoide = Declarations.Ellipses(EllipsoideID.Trim)
        Me.Remarque = Remarque
        Me.dx = dx
        Me.dy = dy
        Me.dz = dz
        Me.shiftGreenwitch = shiftGreenwitch
    End Sub

    ''' <summary>
    ''' Seven-parameter form: the same steps as above, plus rotations given in arc seconds and a
    ''' scale stored as passed, with no conversion.
    ''' </summary>
    Public Sub New(ByVal Nom As String, ByVal Libelle As String, ByVal EllipsoideID As String, ByVal dx As Double, ByVal dy As Double, ByVal dz As Double, ByVal rx As Double, ByVal ry As Double, ByVal rz As Double, ByVal scale As Double, ByVal shiftGreenwitch As Double, ByVal Remarque As String)
        Me.Nom = Nom.Trim
        Me.Libelle = Libelle.Trim
        Ellipsoide = Declarations.Ellipses(EllipsoideID.Trim)
        Me.Remarque = Remarque
        Me.dx = dx
        Me.dy = dy
        Me.dz = dz
        ' Rotations arrive in arc seconds: divided by 3600 they are degrees, then radians. For
        ' example, 0.5 seconds is 0.5 / 3600, about 0.000139 degree.
        Me.rx = MyANGLE.DegresToRadians(rx / 3600)
        Me.ry = MyANGLE.DegresToRadians(ry / 3600)
        Me.rz = MyANGLE.DegresToRadians(rz / 3600)
        Me.scale = scale
        Me.shiftGreenwitch = shiftGreenwitch
    End Sub

#Region " implémentation de l'interface IDatum"
    ''' <summary>
    ''' dx, dy and dz are stored exactly as read from the source line, with no unit conversion or
    ''' validation.
    ''' </summary>
    Public Property dx() As Double Implements IDatum.dx
        Get
            Return mdx
        End Get
        Set(ByVal Value As Double)
            mdx = Value
        End Set
    End Property

    Public Property dy() As Double Implements IDatum.dy
        Get
            Return mdy
        End Get
        Set(ByVal Value As Double)
            mdy = Value
        End Set
    End Property

    Public Property dz() As Double Implements IDatum.dz
        Get
            Return mdz
        End Get
        Set(ByVal Value As Double)
            mdz = Value
        End Set
    End Property

    Public Property Ellipsoide() As MyEllipsoide Implements IDatum.Ellipsoide
        Get
            Return mEllipsoide
        End Get
        Set(ByVal Value As MyEllipsoide)
            mEllipsoide = Value
        End Set
    End Property

    Public Property Libelle() As String Implements IDatum.Libelle
        Get
            Return mLibelle
        End Get
        Set(ByVal Value As String)
            mLibelle = Value
        End Set
    End Property

    ''' <summary>
    ''' Nom is the key for Item(Key), CleExiste and Remove in MyDatums, so renaming a datum already
    ''' in a list changes which lookups find it.
    ''' </summary>
    Public Property Nom() As String Implements IDatum.Nom
        Get
            Return mNom
        End Get
        Set(ByVal Value As String)
            mNom = Value
        End Set
    End Property

    Public Property Remarque() As String Implements IDatum.Remarque
        Get
            Return mRemarque
        End Get
        Set(ByVal Value As String)
            mRemarque = Value
        End Set
    End Property

    ''' <summary>
    ''' rx, ry and rz are read and written here in radians, unlike the arc-second values taken by
    ''' the seven-parameter constructor and written by ToString.
    ''' </summary>
    Public Property rx() As Double Implements IDatum.rx
        Get
            Return mrx
        End Get
        Set(ByVal Value As Double)
            mrx = Value
        End Set
    End Property

    Public Property ry() As Double Implements IDatum.ry
        Get
            Return mry
        End Get
        Set(ByVal Value As Double)
            mry = Value
        End Set
    End Property

    Public Property rz() As Double Implements IDatum.rz
        Get
            Return mrz
        End Get
        Set(ByVal Value As Double)
            mrz = Value
        End Set
    End Property

    Public Property scale() As Double Implements IDatum.scale
        Get
            Return mscale
        End Get
        Set(ByVal Value As Double)
            mscale = Value
        End Set
    End Property

    Public Property shiftGreenwitch() As Double Implements IDatum.shiftGreenwitch
        Get
            Return mshiftGreenwitch
        End Get
        Set(ByVal Value As Double)
            mshiftGreenwitch = Value
        End Set
    End Property

    Public Property IsCustom As Boolean Implements IDatum.IsCustom
        Get
            Return mIsCustom
        End Get
        Set(ByVal Value As Boolean)
            mIsCustom = Value
        End Set
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' Semicolon-separated line, with rotations back in arc seconds. Ellipsoide must be set,
        ' otherwise Ellipsoide.Nom throws. Numbers use the current culture's format.
        Return Me.Nom & ";" & Me.Libelle & ";" & Me.Ellipsoide.Nom & ";" & Me.dx.ToString & ";" & Me.dy.ToString & ";" & Me.dz.ToString & ";" & (MyANGLE.RadiansToDegres(Me.rx) * 3600).ToString & ";" & (MyANGLE.RadiansToDegres(Me.ry) * 3600).ToString & ";" & (MyANGLE.RadiansToDegres(Me.rz) * 3600).ToString & ";" & Me.scale.ToString & ";" & Me.shiftGreenwitch.ToString & "; ;" & Me.Remarque
    End Function

    'Les 2 méthodes pour la sérialisation
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New() 'on doit initialiser avec les valeurs par défaut
        'récupère les valeurs depuis info en utilisant le type de données pour faire cast
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
    ''' <summary>
    ''' Writes this object into info through MySerialiseur.GetValues, passing the same type and
    ''' flags that the deserializing constructor passes to SetValues.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
End Class

''' <summary>
''' Ordered list of MyDatum built on CollectionBase. Add appends without checking names, so
''' duplicates are possible.
''' </summary>
Public Class MyDatums
    Inherits CollectionBase

    'constructeur
    Public Sub New(ByVal Init As Boolean)
        ' With False the collection stays empty, which GetCustomDatums relies on to avoid
        ' reloading. With True the built-in entries load before the custom ones, and that order
        ' decides which entry a name lookup finds.
        If Init = True Then
            SetDatums()
            SetCustomDatums()
        End If
    End Sub

    'Propriétés (indexeur seulement)
    'indexeur par clé, ici custom type nom
    Default Public ReadOnly Property Item(ByVal Key As String) As MyDatum
        Get
            ' Linear scan in insertion order that returns the first datum whose Nom equals Key
            ' exactly, with no trimming. Returns Nothing when no datum matches.
            For Each D As MyDatum In List
                If D.Nom = Key Then Return D
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Index must be from 0 to Count - 1; otherwise the underlying list throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As MyDatum
        Get
            Return CType(List(Index), MyDatum)
        End Get
    End Property

    'Méthodes
    Public Sub SetDatums()

        ' GetManifestResourceStream returns Nothing for an unknown resource name, and the
        ' StreamReader constructor then throws. The text is decoded as ISO-8859-1.
        Dim File As New System.IO.StreamReader(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Parseur.Datums3Params.txt"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim contents As String = File.ReadToEnd
        File.Close()
        ' Splitting on CR handles both CR and CRLF endings, and the LF left at the start of each
        ' piece is stripped below. Lines must therefore end with a CR.
        Dim Lignes() As String = contents.Split(ControlChars.Cr)
        Dim I As Integer
        Dim T() As String
        Dim Nom, Libelle, EllipsoideID, Remarque As String
        Dim dx, dy, dz, shiftGreenwitch As Double
        Dim D As MyDatum
        For I = 0 To Lignes.Length - 1
            contents = Lignes(I).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
            ' Skips blank lines and comment lines, which are lines that start with a double quote
            ' followed by two dashes.
            If contents <> "" AndAlso contents.StartsWith(Chr(34) & "--") = False Then
                ' A three-parameter line needs at least 8 fields. For example,
                ' 'A;Label;E1;10;-20;30;0;note' gives dx 10, dy -20, dz 30 and a Greenwich shift
                ' of 0. Fewer fields throw IndexOutOfRangeException, and CDbl parses with the
                ' current culture's decimal separator.
                T = contents.Split(";")
                Nom = T(0) : Libelle = T(1) : EllipsoideID = T(2)
                dx = CDbl(T(3)) : dy = CDbl(T(4)) : dz = CDbl(T(5)) : shiftGreenwitch = CDbl(T(6))
                Remarque = T(7)
                ' The constructor trims the name, the label and the ellipsoid ID, so padding in
                ' the file does not affect later lookups.
                D = New MyDatum(Nom, Libelle, EllipsoideID, dx, dy, dz, shiftGreenwitch, Remarque)
                Me.Add(D)
            End If
        Next

        ' Second pass, over the seven-parameter resource, reusing contents. Its entries come after
        ' all the three-parameter ones in the list.
        File = New System.IO.StreamReader(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Parseur.Datums7Params.txt"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        contents = File.ReadToEnd
        File.Close()
        Dim Lignes7P() As String = contents.Split(ControlChars.Cr)
        Dim J As Integer
        Dim T7() As String
        Dim Nom7, Libelle7, EllipsoideID7, Remarque7 As String
        Dim dx7, dy7, dz7, shiftGreenwitch7, rx7, ry7, rz7, scale7 As Double
        Dim D7 As MyDatum
        For J = 0 To Lignes7P.Length - 1
            contents = Lignes7P(J).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
            If contents <> "" AndAlso contents.StartsWith(Chr(34) & "--") = False Then
                ' Needs 12 fields: name, label, ellipsoid, dx, dy, dz, rx, ry, rz in arc seconds,
                ' scale, Greenwich shift and remark. The Greenwich shift is column 10 here but
                ' column 6 in the three-parameter layout.
                T7 = contents.Split(";")
                Nom7 = T7(0) : Libelle7 = T7(1) : EllipsoideID7 = T7(2)
                dx7 = CDbl(T7(3)) : dy7 = CDbl(T7(4)) : dz7 = CDbl(T7(5)) : rx7 = CDbl(T7(6)) : ry7 = CDbl(T7(7)) : rz7 = CDbl(T7(8)) : scale7 = CDbl(T7(9)) : shiftGreenwitch7 = CDbl(T7(10))
                Remarque7 = T7(11)
                D7 = New MyDatum(Nom7, Libelle7, EllipsoideID7, dx7, dy7, dz7, rx7, ry7, rz7, scale7, shiftGreenwitch7, Remarque7)
                Me.Add(D7)
            End If
        Next
    End Sub

    Public Sub SetCustomDatums()
        ' A missing custom file simply means there are no custom datums. When present, the file
        ' uses the same 12-column layout as the seven-parameter resource.
        If System.IO.File.Exists(System.IO.Path.Combine(Selrazo.Config.Déclarations.AppRacine, "CustomDatums.prj")) = False Then Exit Sub
        Dim File As System.IO.StreamReader = New System.IO.StreamReader(System.IO.Path.Combine(Selrazo.Config.Déclarations.AppRacine, "CustomDatums.prj"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Contents As String = File.ReadToEnd
        File.Close()
        Dim I As Integer
        Dim Lignes() As String = Contents.Split(ControlChars.Cr)
        Dim T As String()
        Dim Nom, Libelle, EllipsoideID, Remarque As String
        Dim dx, dy, dz, shiftGreenwitch, rx, ry, rz, scale As Double
        Dim D As MyDatum, D3 As MyDatum
        For I = 0 To Lignes.Length - 1
            Contents = Lignes(I).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
            If Contents <> "" AndAlso Contents.StartsWith(Chr(34) & "--") = False Then
                T = Contents.Split(";")
                Nom = T(0) : Libelle = T(1) : EllipsoideID = T(2)
                dx = CDbl(T(3)) : dy = CDbl(T(4)) : dz = CDbl(T(5)) : rx = CDbl(T(6)) : ry = CDbl(T(7)) : rz = CDbl(T(8)) : scale = CDbl(T(9)) : shiftGreenwitch = CDbl(T(10))
                Remarque = T(11)
                D = New MyDatum(Nom, Libelle, EllipsoideID, dx, dy, dz, rx, ry, rz, scale, shiftGreenwitch, Remarque)
                ' The custom entry is appended after the built-in ones. When its name repeats a
                ' built-in name, Item(Key), CleExiste and Remove still reach the built-in entry
                ' first.
                Me.Add(D)
                ' The datum just added is the entry flagged as custom.
                If Me.CleExiste(D.Nom) Then
                    D3 = D
                    D3.IsCustom = True
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends at the end without checking for an existing Nom.
    ''' </summary>
    Public Sub Add(ByVal V As MyDatum)
        List.Add(V)
    End Sub

    ''' <summary>
    ''' Returns True at the first Nom equal to Cle. Return Nothing converts to False in a Boolean
    ''' function.
    ''' </summary>
    Public Function CleExiste(ByVal Cle As String) As Boolean
        Dim I As Integer
        For I = 0 To List.Count - 1
            Dim D As MyDatum = Item(I)
            If D.Nom = Cle Then Return True
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes only the first datum whose Nom equals Cle and does nothing when none matches. Exit
    ''' For is needed because RemoveAt shifts the later items down while the loop bound stays fixed.
    ''' </summary>
    Public Sub Remove(ByVal Cle As String)
        Dim I As Integer
        For I = 0 To List.Count - 1
            Dim D As MyDatum = Item(I)
            If D.Nom = Cle Then
                RemoveAt(I)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a new, unloaded collection holding the same MyDatum objects whose IsCustom is True,
    ''' in list order. A change to one of those objects shows in both collections.
    ''' </summary>
    Public Function GetCustomDatums() As MyDatums
        Dim Pays As New MyDatums(False)
        Dim I As Integer
        Dim E As IDatum
        For I = 0 To List.Count - 1
            E = Item(I)
            If E.IsCustom = True Then Pays.Add(CType(E, MyDatum))
        Next
        Return Pays
    End Function

End Class
#End Region
End Namespace
