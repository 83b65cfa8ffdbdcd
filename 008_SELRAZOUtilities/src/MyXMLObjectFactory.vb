' Abstract base for a drawable item that is read from and written to XML and exposed through
' IClipBoardable. Each concrete type reports its TypeXMLObject, which ties it to its catalogue
' through MyInstanceFactory.Instance; naming and equality both go through that link and through
' the subclass's Egale. An item counts as named only when the catalogue holds its Nom and the
' stored entry is Egale to it, so changing a named item's contents makes IsNamed return False.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Déclarations

<Serializable()> Public MustInherit Class MyXMLObjectFactory
    Implements IClipBoardable, IEquatable(Of MyXMLObjectFactory)
    Public MustOverride ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
    ''' <summary>
    ''' HasInit is passed straight to each constructor; the catalogue loaders pass False because
    ''' SetXMLBulk fills the fields right after. Nothing is returned only for a value outside the
    ''' enum.
    ''' </summary>
    Public Shared ReadOnly Property GetNewInstance(ByVal T As MyInstanceFactory.TypeXMLObject, ByVal HasInit As Boolean) As MyXMLObjectFactory
        Get
            Select Case T
                Case MyInstanceFactory.TypeXMLObject.Bords
                    Return New MyBord(HasInit)
                Case MyInstanceFactory.TypeXMLObject.Background
                    Return New MyBackground(HasInit)
                Case MyInstanceFactory.TypeXMLObject.Interieur
                    Return New MyInterieur(HasInit)
                Case MyInstanceFactory.TypeXMLObject.Puce
                    Return New MyPuce(HasInit)
                Case MyInstanceFactory.TypeXMLObject.SchemaCouleurs
                    Return New Selrazo.Utilities.Schemas.MySchemaCouleur(HasInit)
                Case MyInstanceFactory.TypeXMLObject.Texte
                    Return New MyTexte(HasInit)
                Case MyInstanceFactory.TypeXMLObject.SchemaBords
                    Return New Selrazo.Utilities.Schemas.MySchemaBord(HasInit)
                Case MyInstanceFactory.TypeXMLObject.SchemaPuces
                    Return New Selrazo.Utilities.Schemas.MySchemaPuce(HasInit)
                Case MyInstanceFactory.TypeXMLObject.Fleche
                    Return New MyFleche(HasInit)
                Case MyInstanceFactory.TypeXMLObject.SchemaFleches
                    Return New Selrazo.Utilities.Schemas.MySchemaFleche(HasInit)
                Case MyInstanceFactory.TypeXMLObject.Bornes
                    Return New MyBorne(HasInit)
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property
    Public MustOverride Function GetXMLAll(ByVal niveau As Integer) As String

    Public MustOverride Sub SetXMLBulk(ByVal It As XPathNodeIterator)
    Public MustOverride Sub SetColor(ByVal c As Color)
    Private mNom As String
    Public Property Nom() As String
        Get
            Return mNom
        End Get
        Set(ByVal value As String)
            mNom = value
        End Set
    End Property
    ''' <summary>
    ''' These casts throw InvalidCastException when the item is of another concrete type.
    ''' </summary>
    Public ReadOnly Property ToFleche() As MyFleche
        Get
            Return CType(Me, MyFleche)
        End Get
    End Property
    Public ReadOnly Property ToBord() As MyBord
        Get
            Return CType(Me, MyBord)
        End Get
    End Property
    Public ReadOnly Property ToBackground() As MyBackground
        Get
            Return CType(Me, MyBackground)
        End Get
    End Property
    Public ReadOnly Property ToInterieur() As MyInterieur
        Get
            Return CType(Me, MyInterieur)
        End Get
    End Property
    Public MustOverride Overloads Function Egale(ByVal Ob As IClipBoardable) As Boolean Implements IClipBoardable.Egale
    Public MustOverride Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath, ByVal Closed As Boolean) Implements IClipBoardable.Draw
    Public MustOverride Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean) Implements IClipBoardable.Draw
    Public MustOverride Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double) Implements IClipBoardable.Draw
    Public MustOverride Sub GetProprietesFrom(ByVal Ob As IClipBoardable) Implements IClipBoardable.GetProprietesFrom
    Public MustOverride Function CloneSansPositions(ByVal Ob As Object) As Object Implements IClipBoardable.CloneSansPositions
    Public MustOverride Function Clone() As Object Implements IClipBoardable.Clone
    ''' <summary>
    ''' After the fields are read, a name that does not match an equal catalogue entry is tried as a
    ''' System.Drawing colour name. It is applied through SetColor when Color.FromName gives back
    ''' the same Name, and is cleared in either case. Because And does not short-circuit, IsNamed
    ''' runs first and may itself fill an empty Nom from an equal entry.
    ''' </summary>
    Public Sub SetXMLAll(ByVal It As XPathNodeIterator)
        Me.SetXMLBulk(It)
        If Not IsNamed() And Not Nom = "" Then
            Dim c As Color = Color.FromName(Nom)
            If c.Name = Nom Then
                SetColor(c)
            End If
            Nom = ""
        ElseIf IsNamed() And Nom = "" Then
            Nom = MyInstanceFactory.Instance(TypeObject).GetName(Me)
        End If
    End Sub
    ''' <summary>
    ''' "Sans nom" is shown whenever IsNamed fails, even if Nom holds text.
    ''' </summary>
    Public Overrides Function ToString() As String
        If IsNamed() Then Return Nom
        Return "Sans nom"
    End Function
    ''' <summary>
    ''' This check has a side effect: when Nom is empty, it looks up an equal entry through GetName
    ''' and adopts that name. When Nom is set, it checks both presence and content, comparing
    ''' against a clone of the stored entry. Reaching Instance may load the catalogue on first use.
    ''' </summary>
    Public Function IsNamed() As Boolean
        Dim b As Boolean = False
        If Not Me.Nom = "" Then
            If MyInstanceFactory.Instance(TypeObject).ContainsKey(Me.Nom) AndAlso _
            CType(MyInstanceFactory.Instance(TypeObject).Item(Me.Nom).Clone, MyXMLObjectFactory).Egale(Me) Then
                b = True
            End If
        Else
            Me.Nom = MyInstanceFactory.Instance(TypeObject).GetName(Me)
            If Not Me.Nom = "" Then b = True
        End If
        Return b
    End Function
    ''' <summary>
    ''' An override that returns True makes MyInstanceFactory.Remove refuse to delete the entry.
    ''' </summary>
    Public Overridable Function IsInterne() As Boolean
        Return False
    End Function
#Region "Overrides Methodes"

    ''' <summary>
    ''' The same reference, including both Nothing, is equal; otherwise a single Nothing makes them
    ''' unequal, and if neither is Nothing, Equals decides.
    ''' </summary>
    Public Shared Operator =(ByVal left As MyXMLObjectFactory, ByVal right As MyXMLObjectFactory) As Boolean
        If ReferenceEquals(left, right) Then
            Return True
        End If
        If left Is Nothing OrElse right Is Nothing OrElse Not left.Equals(right) Then
            Return False
        End If
        Return True
    End Operator
    Public Shared Operator <>(ByVal left As MyXMLObjectFactory, ByVal right As MyXMLObjectFactory) As Boolean
        Return Not (left = right)
    End Operator

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf (obj) Is MyXMLObjectFactory OrElse Not Equals(CType(obj, MyXMLObjectFactory)) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Two items are equal only when both report the same TypeObject and Egale agrees, so items of
    ''' different types never compare equal.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As MyXMLObjectFactory) As Boolean Implements IEquatable(Of MyXMLObjectFactory).Equals
        Dim b As Boolean = (Not other Is Nothing)
        If b Then
            b = (Me.TypeObject = other.TypeObject)
            If b Then
                Return Me.Egale(other)
            End If
        End If
        Return b
    End Function
#End Region
End Class
