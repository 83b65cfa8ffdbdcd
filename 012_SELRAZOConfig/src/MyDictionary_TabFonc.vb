' Keeps a table of function descriptions (name, return type, parameters, definition, category),
' keyed by an integer and filled either from strings or from XML nodes. MyTabFoncs finds entries
' by key, by case-insensitive name, or by which function name starts a piece of text. Each
' MyTabFonc built from XML holds a MyTabFoncParams list of MyTabFoncParam objects, one per "Param"
' child. These objects build a signature string and a block of parameter comments. Entries built
' from strings instead keep their raw comma-separated parameter list.
Imports System.Collections.Generic
Imports System.Xml.XPath

Public Class MyTabFoncs
    Inherits System.Collections.DictionaryBase

    Default Public ReadOnly Property Item(ByVal Key As Integer) As MyTabFonc
        Get
            ' A missing key gives Nothing instead of an exception, so callers must test the
            ' result.
            If MyBase.Dictionary.Contains(Key) Then Return DirectCast(MyBase.Dictionary(Key), MyTabFonc) Else Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Scans every entry and compares upper-cased names, so "left" finds "Left". Fonction must not
    ''' be Nothing, because ToUpper would throw. When two entries share a name, the one the
    ''' underlying Hashtable enumerates first wins.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Fonction As String) As MyTabFonc
        Get
            Dim de As DictionaryEntry
            Dim Obj As MyTabFonc

            For Each de In Me
                Obj = DirectCast(de.Value, MyTabFonc)
                If Obj.NomDeLaFonctionUpper = Fonction.ToUpper Then Return Obj
            Next
            Return Nothing
        End Get
    End Property

    Public Sub add(ByVal Numero As Integer, ByVal Nom As String, ByVal Type As String, ByVal ListeParms As String, ByVal Definition As String, ByVal FoncType As MyTabFonc.TypeDeFonction)
        ' Hashtable.Add throws ArgumentException when Numero is already present.
        MyBase.Dictionary.Add(Numero, New MyTabFonc(Nom, Type, ListeParms, Definition, FoncType))
    End Sub

    ''' <summary>
    ''' Each node needs an "Indice" child whose text converts to an integer key. A repeated key is
    ''' skipped silently, so the first node with that key wins, unlike add, which throws.
    ''' </summary>
    Public Sub addXML(ByVal Node As XPath.XPathNodeIterator, ByVal FoncType As MyTabFonc.TypeDeFonction)
        Dim tmp As XPathNodeIterator
        Dim mIndice As Integer
        While Node.MoveNext()
            tmp = Node.Current.Select("Indice")
            tmp.MoveNext()
            mIndice = CInt(tmp.Current.Value)


            If Not MyBase.Dictionary.Contains(mIndice) Then
                MyBase.Dictionary.Add(mIndice, _
                                            New MyTabFonc(Node.Current, FoncType))
            End If
        End While
    End Sub

    ''' <summary>
    ''' Returns the key of an entry whose lowercase name plus "(" begins the lower-cased text, or -1
    ''' when none does. For example, "LEFT(x,3)" becomes "left(x,3)" and matches "Left". The first
    ''' match follows Hashtable enumeration order, which is not insertion order.
    ''' </summary>
    Public Function StartsWithAvecParentheseIndex(ByVal Chaine As String) As Integer
        Dim de As DictionaryEntry
        Dim Obj As MyTabFonc
        For Each de In Me
            Obj = DirectCast(de.Value, MyTabFonc)
            If Obj.StartsWithAvecParenthese(Chaine) Then
                Return CInt(de.Key)
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Matches the bare name without "(", so a shorter name can match text that begins with a
    ''' longer one.
    ''' </summary>
    Public Function StartsWithIndex(ByVal Chaine As String) As Integer
        Dim de As DictionaryEntry
        Dim Obj As MyTabFonc
        For Each de In Me
            Obj = DirectCast(de.Value, MyTabFonc)
            If Obj.StartsWith(Chaine) Then
                Return CInt(de.Key)
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' True only when the entry exists and its return type is "STRING" or "C", in any case.
    ''' Otherwise the function falls through to its default value, False.
    ''' </summary>
    Public Function IsReturnTypeDeLaFonctionCaractere(ByVal Index As Integer) As Boolean
        If MyBase.Dictionary.Contains(Index) Then
            If Me.Item(Index).ReturnTypeDeLaFonction.ToUpper = "STRING" Or Me.Item(Index).ReturnTypeDeLaFonction.ToUpper = "C" Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' True for the OperateurLogique and Operateur categories, and False for a missing index or any
    ''' other category.
    ''' </summary>
    Public Function IsOperateurLogique(ByVal Index As Integer) As Boolean
        If MyBase.Dictionary.Contains(Index) Then
            If Me.Item(Index).TypeDeLaFonction = MyTabFonc.TypeDeFonction.OperateurLogique Or Me.Item(Index).TypeDeLaFonction = MyTabFonc.TypeDeFonction.Operateur Then
                Return True
            End If
        End If
    End Function

End Class

Public Class MyTabFonc

    Private mNameNormal As String 'le nom de la fonction
    Private mLongueur As Integer 'la longueur de la fonction : Longueur de la chaine
    Private mDef As String
    ''' <summary>
    ''' Only the string constructor fills mParams and only the XML constructor fills mParams2.
    ''' GetParams picks whichever one holds data.
    ''' </summary>
    Private mParams As ArrayList = New ArrayList
    Private mParams2 As MyTabFoncParams = New MyTabFoncParams
    Private mType As TypeDeFonction
    Private mReturnType As String
    Public Enum TypeDeFonction
        ChaineDeCaracteres
        Numerique
        Statistique
        DateHeure
        OperateurLogique
        Operateur
        Matricielle
        Divers
        Spatiale
    End Enum

    Public Sub New(ByVal Nom As String, ByVal ReturnType As String, ByVal ListeParms As String, ByVal Definition As String, ByVal FoncType As TypeDeFonction)
        mNameNormal = Nom
        mDef = Definition
        mReturnType = ReturnType
        mType = FoncType
        SetParams(ListeParms)
    End Sub

    ''' <summary>
    ''' Reads the "nom" attribute and the first "Definition" and "TypeRetour" children. Every
    ''' "Param" child becomes a parameter, kept in document order.
    ''' </summary>
    Public Sub New(ByVal Node As XPath.XPathNavigator, ByVal FoncType As TypeDeFonction)
        Dim tmp2 As XPath.XPathNodeIterator
        mNameNormal = Node.GetAttribute("nom", "")
        mType = FoncType
        tmp2 = Node.Select("Definition")
        tmp2.MoveNext()
        mDef = tmp2.Current.Value
        tmp2 = Node.Select("TypeRetour")
        tmp2.MoveNext()
        mReturnType = tmp2.Current.Value

        Dim tmp3 As XPathNodeIterator = Node.Select("Param")
        mParams2.Add(tmp3)
    End Sub

    Public ReadOnly Property NomDeLaFonction() As String
        Get
            Return mNameNormal
        End Get
    End Property
    ''' <summary>
    ''' Used by StartsWithAvecParenthese, so that a name matches only when it is directly followed
    ''' by "(".
    ''' </summary>
    Public ReadOnly Property NomDeLaFonctionAvecParenthese() As String
        Get
            Return mNameNormal.ToLower & "("
        End Get
    End Property

    Public ReadOnly Property NomDeLaFonctionLower() As String
        Get
            Return mNameNormal.ToLower
        End Get
    End Property
    Public ReadOnly Property NomDeLaFonctionUpper() As String
        Get
            Return mNameNormal.ToUpper
        End Get
    End Property
    Public ReadOnly Property TypeDeLaFonction() As MyTabFonc.TypeDeFonction
        Get
            Return mType
        End Get
    End Property
    Public ReadOnly Property ReturnTypeDeLaFonction() As String
        Get
            Return mReturnType
        End Get
    End Property
    Public ReadOnly Property ParametresDeLaFonction() As String
        Get
            Return GetParams()
        End Get
    End Property
    Public ReadOnly Property DefinitionDeLaFonction() As String
        Get
            Return mDef
        End Get
    End Property
    Public ReadOnly Property CommentairesDesParametres() As String
        Get
            Return GetComments()
        End Get
    End Property
    ''' <summary>
    ''' Len returns 0 when the name is Nothing.
    ''' </summary>
    Public ReadOnly Property LongueurDeLaFonction() As Integer
        Get
            Return Len(mNameNormal)
        End Get
    End Property
    Public ReadOnly Property HasParamsComments() As Boolean
        Get
            Return mParams2.HasParamsComments
        End Get
    End Property
    Public ReadOnly Property NbParamsComments() As Integer
        Get
            Return mParams2.NbParamsComments
        End Get
    End Property
    Public ReadOnly Property Parametres() As MyTabFoncParams
        Get
            Return mParams2
        End Get
    End Property

    Private Function GetParams() As String
        Dim ChaineRES As String = ""
        Dim tmp As MyTabFoncParam
        ' For string-built entries the list is joined back with "," and no spaces, so "a, b" split
        ' earlier comes back as "a, b" again.
        If mParams2.Count = 0 AndAlso mParams.Count > 0 Then Return String.Join(",", DirectCast(mParams.ToArray(GetType(String)), String()))
        For i As Integer = 0 To mParams2.Count - 1
            tmp = mParams2(i)
            If tmp.IsOptionel Then
                ChaineRES &= tmp.GetShortDescription & ", "
            Else
                If tmp.IsMultiple Then
                    ChaineRES &= tmp.GetShortDescription & ", "
                Else
                    ChaineRES &= tmp.GetShortDescription & ", "
                End If
            End If
        Next
        ' Drops the trailing ", " left by the loop. An empty result is left unchanged. For
        ' example, x as Integer plus an optional y as String gives "x as Integer, [y as String]".
        If ChaineRES.Length > 1 Then ChaineRES = ChaineRES.Remove(ChaineRES.Length - 2, 2)

        Return ChaineRES
    End Function

    ''' <summary>
    ''' Gives one line per parameter that has a comment: the name, ":", two tabs, the comment, then
    ''' CRLF. The result is empty when no parameter has a comment.
    ''' </summary>
    Private Function GetComments() As String
        Dim ChaineRES As String = ""
        Dim tmp As MyTabFoncParam
        For i As Integer = 0 To mParams2.Count - 1
            tmp = mParams2(i)
            If Not tmp.Comment = "" Then
                ChaineRES &= tmp.Nom & ":" & ControlChars.Tab & ControlChars.Tab & tmp.Comment & ControlChars.CrLf
            End If
        Next

        Return ChaineRES
    End Function

    Private Sub SetParams(ByVal Liste As String)
        ' In VB, comparing a string to Nothing with = is also true for "", so both an empty and a
        ' missing list leave mParams empty. Split keeps any spaces around items.
        If Liste = Nothing Then Exit Sub

        Dim tmp() As String
        tmp = Liste.Split(","c)
        For i As Integer = 0 To tmp.Length - 1
            mParams.Add(tmp(i))
        Next
    End Sub

    ''' <summary>
    ''' Chaine must not be Nothing. When there is no match the function returns its default value,
    ''' False.
    ''' </summary>
    Public Function StartsWithAvecParenthese(ByVal Chaine As String) As Boolean
        If Chaine.ToLower.StartsWith(NomDeLaFonctionAvecParenthese) Then Return True
    End Function

    Public Function StartsWith(ByVal Chaine As String) As Boolean
        If Chaine.ToLower.StartsWith(NomDeLaFonctionLower) Then Return True
    End Function

End Class

Public Class MyTabFoncParams
    Inherits System.Collections.CollectionBase

    Public ReadOnly Property HasParamsComments() As Boolean
        Get
            For i As Integer = 0 To Count - 1
                ' Any non-empty comment is enough, so the scan stops at the first one.
                If Not Item(i).Comment = "" Then Return True
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property NbParamsComments() As Integer
        Get
            Dim ret As Integer = 0
            For i As Integer = 0 To Count - 1
                If Not Item(i).Comment = "" Then ret += 1
            Next
            Return ret
        End Get
    End Property

    Public Sub Add(ByVal Node As XPath.XPathNodeIterator)
        ' Consumes the iterator, adding one parameter per node in document order.
        While Node.MoveNext()
            Dim tmpTabFoncParam As New MyTabFoncParam(Node.Current)
            Me.List.Add(tmpTabFoncParam)
        End While
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As MyTabFoncParam
        Get
            Return DirectCast(Me.List.Item(Index), MyTabFoncParam)
        End Get
    End Property

End Class

Public Class MyTabFoncParam
    Public Nom As String
    Public Typ As String
    Public IsOptionel As Boolean
    Public IsMultiple As Boolean
    Public PlageValeurs As String
    Public Comment As String
    Public Sub New(ByVal Node As XPath.XPathNavigator)

        ' A node without attributes leaves every field Nothing or False.
        If Node.HasAttributes Then
            Nom = Node.GetAttribute("nom", "")
            Typ = Node.GetAttribute("type", "")
            ' A missing attribute leaves the flag False. Text that CBool cannot convert throws
            ' InvalidCastException.
            If Not Node.GetAttribute("multiple", "") = "" Then IsMultiple = CBool(Node.GetAttribute("multiple", ""))
            If Not Node.GetAttribute("optionel", "") = "" Then IsOptionel = CBool(Node.GetAttribute("optionel", ""))
            PlageValeurs = Node.GetAttribute("PlageValeurs", "")
            Comment = Node.GetAttribute("comment", "")
        End If
    End Sub

    ''' <summary>
    ''' Nom "x", Typ "Integer", PlageValeurs "1-10" gives "x as Integer 1-10". When optional it
    ''' becomes "[x as Integer 1-10]". Optional is checked first, so it overrides multiple.
    ''' </summary>
    Public Function GetShortDescription() As String
        Dim ReturnString As String = Nom & " as " & Typ
        If Not PlageValeurs = "" Then
            ReturnString &= " " & PlageValeurs
        End If
        If IsOptionel Then
            ReturnString = "[" & ReturnString & "]"
        Else
            If IsMultiple Then
                ' The right side uses the old value, so "x as Integer" becomes "x as Integer, x as
                ' Integer, ...".
                ReturnString &= ", " & ReturnString & ", ..."
            End If
        End If


        Return ReturnString
    End Function

End Class
