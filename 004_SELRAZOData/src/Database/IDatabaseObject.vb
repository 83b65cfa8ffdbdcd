' Declares what every database object exposes: an integer ID, a read-only kind taken from the
' nested enum, and methods that produce create and drop SQL text or set properties.
Namespace Database
    Public Interface IDatabaseObject

#Region "Enum"
        Enum TypeDatabaseObjet
            Database
            [Table]
            Colonne
            PrimaryKey
            ForeignKey
            CheckConstraint
            DefaultValue
            Databases
            Index
            Requete
            Vue
        End Enum
#End Region

#Region "Declaration"
        Property ID_OBJECT() As Integer
        ''' <summary>
        ''' This is ReadOnly, so callers cannot change an object's kind through this interface.
        ''' </summary>
        ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet
#End Region

#Region "Methods"
        ''' <summary>
        ''' WrithDrop is kept as named; GetDropSyntaxe returns the drop statement alone.
        ''' </summary>
        Function GetCreateSyntaxe(ByVal WrithDrop As Boolean) As String
        Function GetDropSyntaxe() As String
        Sub SetProprietes()
#End Region
    End Interface
End Namespace
