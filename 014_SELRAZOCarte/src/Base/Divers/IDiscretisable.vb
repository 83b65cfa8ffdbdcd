' Declares an object whose values are classed into intervals or categories and shown through the
' Couleurs, Puces, Bordures and Fleches schemes. It extends IRapportable, so implementers must
' also supply the IRapportable and ILegendable members.
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Parseur

Namespace Base.Divers
Public Interface IDiscretisable
    Inherits IRapportable

    Property ValeurIndex() As Integer

    Property Variables() As Base.Variables.MyVariables

    Property Intervals() As MyIntervals

    Property SchemaDeCouleurs() As String
    ''' <summary>
    ''' Holds one of the six TypeDeSchemaEnum values.
    ''' </summary>
    Property TypeDeSchema() As TypeDeSchemaEnum
    Property SchemaDePuces() As String
    Property SchemaDeBordures() As String
    Property SchemaDeFleches() As String

    'Non Ordered or Ordered
    Property ValueType() As Fonctions.TypeValeur


    Function CategorieExiste(ByVal Categorie As String) As Boolean
    Function SetClasseQuartile() As Boolean
    Function IsAllMissingValues() As Boolean
    ''' <summary>
    ''' Takes an Index, whereas ICoucheItemMSH.SetValeurIndex and ICoucheItemMSH.SetCategorieIndex
    ''' take no arguments.
    ''' </summary>
    Sub SetValeurIndex(ByVal Index As Integer)
    Sub SetCategorieIndex(ByVal Index As Integer)
    Sub ClearValeurs(ByVal Redessine As Boolean)
    Sub AppliquerIntervallesSansRedraw()
    Function GetIDByCategorie(ByVal Categorie As String) As List(Of Integer)
    Sub AppliquerCategoriesSansRedraw()
    ''' <summary>
    ''' The parameterless overload returns Double(); the other takes a MyVariable and returns an
    ''' untyped ArrayList.
    ''' </summary>
    Function GetVecteurValeur() As Double()
    Function GetVecteurValeur(ByVal Var As Base.Variables.MyVariable) As ArrayList
    Function GetNbNonMissing() As Integer
    Sub CreeClasseQuartilesSansRedraw(ByVal NomBornes As String)

    ''' <summary>
    ''' Each scheme kind has two loaders: one by file path with redraw and inverse flags, and one by
    ''' a Short index.
    ''' </summary>
    Sub OuvreSchemaCouleur(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaCouleur(ByVal Index As Short)
    Sub OuvreSchemaPuce(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaPuce(ByVal Index As Short)
    Sub OuvreSchemaBordure(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaBordure(ByVal Index As Short)
    Sub OuvreSchemaFleche(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaFleche(ByVal Index As Short)


    Sub CalculeSTATS()

    Sub RedrawDiagrammes()


End Interface
End Namespace
