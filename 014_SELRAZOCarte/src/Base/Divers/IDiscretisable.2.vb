' Declares the classing contract: testing categories and listing IDs per category, building
' classes automatically, from Double arrays (Bpct, optionally with BVal) or from a
' MyIntervals.ProfilIntervalle, loading colour, bullet or border schemes, and extracting value
' vectors and statistics. It inherits ILegendable, so implementers also provide both legend
' redraws.
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Variables
Namespace Base.Divers
Public Interface IDiscretisable
    Inherits ILegendable


    Function CategorieExiste(ByVal Categorie As String) As Boolean
    Function SetClasseQuartile() As Boolean
    Function IsAllMissingValues() As Boolean
    Sub SetValeurIndex(ByVal Index As Integer)
    Sub SetCategorieIndex(ByVal Index As Integer)
    Sub ClearValeurs(ByVal Redessine As Boolean)
    Sub AppliquerIntervallesSansRedraw()
    Function GetIDByCategorie(ByVal Categorie As String) As ArrayList
    Sub AppliquerCategoriesSansRedraw()
    ''' <summary>
    ''' The overloads differ in return type too: no argument gives a Double array, the per-variable
    ''' form an untyped ArrayList whose elements callers must cast.
    ''' </summary>
    Function GetVecteurValeur() As Double()
    Function GetVecteurValeur(ByVal Var As MyVariable) As ArrayList
    Function GetNbNonMissing() As Integer
    Sub CreeClasseAutomatiques(ByVal n As Integer)
    Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double)
    Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double)
    Sub CreeClasseQuartilesSansRedraw(ByVal Profil As MyIntervals.ProfilIntervalle)
    ''' <summary>
    ''' Each scheme loader has two overloads: a path with Redessine and Inverse flags, or a Short
    ''' index.
    ''' </summary>
    Sub OuvreSchemaCouleur(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaCouleur(ByVal Index As Short)
    Sub OuvreSchemaPuce(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaPuce(ByVal Index As Short)
    Sub OuvreSchemaBordure(ByVal Path As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean)
    Sub OuvreSchemaBordure(ByVal Index As Short)
    Sub CalculeSTATS()
    Sub RedrawDiagrammes()
End Interface
End Namespace
