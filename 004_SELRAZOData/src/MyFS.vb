Option Strict On
Option Explicit On

Imports Selrazo.Parseur.MyVariable

''' <summary>
''' One equivalence class: ClasseBrute holds the raw key values, and Lignes holds the indexes of
''' the rows that share them. The comparison methods read TableauClasse and TableauType, which
''' FormatClasses fills.
''' </summary>
Public Class MyFS
    Implements ICloneable

    Public ClasseBrute() As String
    Public Classe As String = ""
    '''<summary>Colection des index des lignes possédant la classe d'équivalence</summary>
    Public Lignes As New MyLignes

    Public TableauClasse() As String
    Public TableauType() As TypeDeVariable

    Public Sub AddLigne(ByVal Index As Integer)
        Lignes.Add(Index)
    End Sub

#Region "Comparaisons Operators"

    ''' <summary>Tests if this instance of MyFS is less or equal to ToCompare (object reference)</summary>
    ''' <param name="ToCompare">object to compare to.</param>
    ''' <returns>True if this instance of MyFS is less or equal to ToCompare (object reference), False if not.</returns>
    Public Function InferieurOuEgal(ByVal ToCompare As MyFS) As Boolean
        ' If either side lacks its arrays, the result is False, so SuperieurStrict then
        ' returns True.
        If Me.TableauClasse Is Nothing Then Return False
        If Me.TableauType Is Nothing Then Return False
        If ToCompare.TableauClasse Is Nothing Then Return False
        If ToCompare.TableauType Is Nothing Then Return False

        ' Fields are compared left to right and the first differing field decides. ToCompare
        ' must have at least as many fields as this instance.
        For b As Integer = 0 To TableauClasse.Length - 1
            If IsTypeNumeric(TableauType(b)) And IsTypeNumeric(ToCompare.TableauType(b)) Then
                ' In a numeric field, "," sorts before any number, and two "," values are
                ' equal, so the next field decides.
                If TableauClasse(b) = "," Then
                    If ToCompare.TableauClasse(b) <> "," Then Return True
                Else
                    If ToCompare.TableauClasse(b) = "," Then Return False
                    Dim Var1, Var2 As Double
                    ' Numeric field text is converted to Double; text that is not a number
                    ' raises an exception here.
                    Var1 = CType(TableauClasse(b), Double)
                    Var2 = CType(ToCompare.TableauClasse(b), Double)
                    If Var1 < Var2 Then Return True
                    If Var1 > Var2 Then Return False
                End If
            ElseIf Not IsTypeNumeric(TableauType(b)) And Not IsTypeNumeric(ToCompare.TableauType(b)) Then
                ' Text fields compare as strings, so "10" sorts before "9".
                If TableauClasse(b) < ToCompare.TableauClasse(b) Then Return True
                If TableauClasse(b) > ToCompare.TableauClasse(b) Then Return False
            ElseIf Not IsTypeNumeric(TableauType(b)) And IsTypeNumeric(ToCompare.TableauType(b)) Then
                If TableauClasse(b) < ToCompare.TableauClasse(b) Then Return True
                If TableauClasse(b) > ToCompare.TableauClasse(b) Then Return False
            ElseIf IsTypeNumeric(TableauType(b)) And Not IsTypeNumeric(ToCompare.TableauType(b)) Then
                If TableauClasse(b) < ToCompare.TableauClasse(b) Then Return True
                If TableauClasse(b) > ToCompare.TableauClasse(b) Then Return False
            End If
        Next

        ' All fields are equal here, so less-or-equal is True, while InferieurStrict returns
        ' False in the same case.
        Return True
    End Function

    ''' <summary>Tests if this instance of MyFS is equal to ToCompare (object reference)</summary>
    ''' <param name="ToCompareBrute">object to compare to.</param>
    ''' <returns>True if this instance of MyFS is equal to ToCompare (object reference), False if not.</returns>
    Public Function Equal(ByVal ToCompareBrute() As String) As Boolean
        ' Compares raw values field by field and ignores types. ToCompareBrute needs at least
        ' as many entries as ClasseBrute.
        For b As Integer = 0 To Me.ClasseBrute.Length - 1
            If Me.ClasseBrute(b) <> ToCompareBrute(b) Then Return False
        Next

        Return True
    End Function

    ''' <summary>Tests if this instance of MyFS is less than ToCompare (object reference)</summary>
    ''' <param name="ToCompareBrute">object to compare to.</param>
    ''' <returns>True if this instance of MyFS is less than ToCompare (object reference), False if not.</returns>
    Public Function InferieurStrict(ByVal ToCompareBrute() As String) As Boolean
        If Me.TableauClasse Is Nothing Then Return False
        If Me.TableauType Is Nothing Then Return False

        Dim ToCompare As String() = ToCompareBrute

        For b As Integer = 0 To TableauClasse.Length - 1
            ' The other side is given this instance's field type, so there is no mixed-type
            ' case here.
            If IsTypeNumeric(TableauType(b)) Then
                If TableauClasse(b) = "," Then
                    If ToCompare(b) <> "," Then Return True
                Else
                    If ToCompare(b) = "," Then Return False
                    Dim Var1, Var2 As Double
                    Var1 = CType(TableauClasse(b), Double)
                    Var2 = CType(ToCompare(b), Double)
                    If Var1 < Var2 Then Return True
                    If Var1 > Var2 Then Return False
                End If
            Else
                If TableauClasse(b) < ToCompare(b) Then Return True
                If TableauClasse(b) > ToCompare(b) Then Return False
            End If
        Next

        ' Equal keys are not strictly less.
        Return False
    End Function

    ''' <summary>Tests if this instance of MyFS is less than ToCompare (object reference)</summary>
    ''' <param name="ToCompare">object to compare to.</param>
    ''' <returns>True if this instance of MyFS is less than ToCompare (object reference), False if not.</returns>
    Public Function InferieurStrict(ByVal ToCompare As MyFS) As Boolean
        If Me.TableauClasse Is Nothing Then Return False
        If Me.TableauType Is Nothing Then Return False
        If ToCompare.TableauClasse Is Nothing Then Return False
        If ToCompare.TableauType Is Nothing Then Return False

        For b As Integer = 0 To TableauClasse.Length - 1
            If IsTypeNumeric(TableauType(b)) And IsTypeNumeric(ToCompare.TableauType(b)) Then
                If TableauClasse(b) = "," Then
                    If ToCompare.TableauClasse(b) <> "," Then Return True
                Else
                    If ToCompare.TableauClasse(b) = "," Then Return False
                    Dim Var1, Var2 As Double
                    Var1 = CType(TableauClasse(b), Double)
                    Var2 = CType(ToCompare.TableauClasse(b), Double)
                    If Var1 < Var2 Then Return True
                    If Var1 > Var2 Then Return False
                End If
            ElseIf Not IsTypeNumeric(TableauType(b)) And Not IsTypeNumeric(ToCompare.TableauType(b)) Then
                If TableauClasse(b) < ToCompare.TableauClasse(b) Then Return True
                If TableauClasse(b) > ToCompare.TableauClasse(b) Then Return False
            ElseIf Not IsTypeNumeric(TableauType(b)) And IsTypeNumeric(ToCompare.TableauType(b)) Then
                If TableauClasse(b) < ToCompare.TableauClasse(b) Then Return True
                If TableauClasse(b) > ToCompare.TableauClasse(b) Then Return False
            ElseIf IsTypeNumeric(TableauType(b)) And Not IsTypeNumeric(ToCompare.TableauType(b)) Then
                If TableauClasse(b) < ToCompare.TableauClasse(b) Then Return True
                If TableauClasse(b) > ToCompare.TableauClasse(b) Then Return False
            End If
        Next

        Return False
    End Function

    ''' <summary>Tests if this instance of MyFS is greater or equal to ToCompare (object reference)</summary>
    ''' <param name="ToCompare">object to compare to.</param>
    ''' <returns>True if this instance of MyFS is greater or equal to ToCompare (object reference), False if not.</returns>
    Public Function SuperieurOuEgal(ByVal ToCompare As MyFS) As Boolean
        ' Also True when either side lacks its arrays, since InferieurStrict then returns
        ' False.
        Return Not Me.InferieurStrict(ToCompare)
    End Function

    ''' <summary>Tests if this instance of MyFS is greater than ToCompare (object reference)</summary>
    ''' <param name="ToCompare">object to compare to.</param>
    ''' <returns>True if this instance of MyFS is greater than ToCompare (object reference), False if not.</returns>
    Public Function SuperieurStrict(ByVal ToCompare As MyFS) As Boolean
        Return Not Me.InferieurOuEgal(ToCompare)
    End Function

#End Region

#Region "Methodes Héritées"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim MyClone As New MyFS

        ' The ClasseBrute array is shared with the clone. Lignes, TableauClasse and
        ' TableauType are copied, and the last two must be set or Clone fails.
        MyClone.ClasseBrute = Me.ClasseBrute
        MyClone.Classe = Me.Classe
        MyClone.Lignes = CType(Me.Lignes.Clone, MyLignes)

        MyClone.TableauClasse = CType(Me.TableauClasse.Clone, String())
        MyClone.TableauType = CType(Me.TableauType.Clone, TypeDeVariable())

        Return MyClone
    End Function
#End Region

End Class

''' <summary>
''' Classes are keyed by Integer. Add(FS) and TriClasses use keys 0 to Count-1, so keys are
''' expected to stay contiguous from 0.
''' </summary>
Public Class MyFSs
    Inherits System.Collections.DictionaryBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As MyFS
        Get
            ' Returns Nothing for a key that is absent.
            If Dictionary.Contains(Index) Then Return DirectCast(Dictionary.Item(Index), MyFS)
            Return Nothing
        End Get
        Set(ByVal value As MyFS)
            Dictionary.Item(Index) = value
        End Set
    End Property

    Public Sub Add(ByVal Index As Integer, ByVal ClasseBrute As String)
        ' A repeated index keeps the first class and drops the new string.
        If Not Dictionary.Contains(Index) Then
            Dim FS As New MyFS
            ' Key values are joined with "§", so "a§b" gives two fields.
            FS.ClasseBrute = ClasseBrute.Split("§"c)

            Dictionary.Add(Index, FS)
        End If
    End Sub

    Public Sub Add(ByVal FS As MyFS)
        ' The new key is the current count: after keys 0, 1 and 2, the new class goes to 3.
        Dictionary.Add(Dictionary.Count, FS)
    End Sub

    ''' <summary>Effectue un tri des classes classes suivant le tri de la matrice et sur le type de la variable.</summary>
    Public Sub TriClasses()
        Dim TableauIndices() As Integer
        Dim TableauMyFS(Count - 1) As MyFS
        For b As Integer = 0 To Count - 1
            TableauMyFS(b) = Item(b)
        Next
        ' TableauIndices(b) is read as the old key of the class placed at sorted position b.
        FonctionsDivers.TriMyFS(TableauMyFS, TableauIndices)

        Dim NewFSs As New MyFSs
        For b As Integer = 0 To Count - 1
            NewFSs.Add(DirectCast(Item(TableauIndices(b)).Clone, MyFS))
        Next

        ' The dictionary is rebuilt from the sorted copy, so keys again run from 0 to Count-1
        ' in sorted order.
        Dictionary.Clear()
        For b As Integer = 0 To NewFSs.Count - 1
            Me.Add(DirectCast(NewFSs.Item(b).Clone, MyFS))
        Next
    End Sub

    ''' <summary>Adapte les classes en fonction du tri de la matrice.</summary>
    Public Sub FormatClasses(ByVal TableauIndicesVariablesTri() As Integer, ByVal Ta As MyTable)
        For b As Integer = 0 To Count - 1
            Dim FS As MyFS = Item(b)

            ' Sizes both arrays to the number of raw fields.
            ReDim FS.TableauType(FS.ClasseBrute.Length - 1), FS.TableauClasse(FS.ClasseBrute.Length - 1)
            ' TableauClasse now refers to the ClasseBrute array itself, so a change to one
            ' shows in the other.
            FS.TableauClasse = FS.ClasseBrute

            'On trie les classes en fonction du tri de la matrice
            For c As Integer = 0 To FS.ClasseBrute.Length - 1
                ' Field c takes the type of variable TableauIndicesVariablesTri(c) in Ta, so
                ' that array needs an entry for each field.
                FS.TableauType(c) = Ta.mVariables(TableauIndicesVariablesTri(c)).mType
            Next
        Next
    End Sub
End Class
