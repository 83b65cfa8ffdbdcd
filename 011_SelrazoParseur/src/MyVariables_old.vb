' Holds MyVariable_old entries in a DictionaryBase keyed by their integer index, and looks them up
' by name, ignoring case, with linear scans. Raw ASCII record bytes, values from another
' collection, and CR-separated "name=value" text for labels, formats and renames are all written
' into the stored variables. GetValue decrypts on demand, and GetMyVariables converts the entries
' to the MyVariables form. Entries are walked by index from 0 to Count-1, so the keys are expected
' to run contiguously from 0.
Option Strict On
Option Explicit On

Imports System
Imports System.Text
Imports System.Math

''' <summary>
''' Ajout Recherche, Tri 
''' </summary>
Public Class MyVariables_old
    Inherits DictionaryBase
    Implements ICloneable

#Region "Proprietes"
    Default Public Property Item(ByVal Index As Integer) As MyVariable_old
        Get
            ' A missing key returns Nothing instead of throwing.
            If Dictionary.Contains(Index) Then
                Return CType(Dictionary.Item(Index), MyVariable_old)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As MyVariable_old)
            Dictionary.Item(Index) = Value
        End Set
    End Property
#End Region

#Region "Methodes publiques"
    Public Sub Add(ByVal Index As Integer, ByVal V As MyVariable_old)
        ' A duplicate index is ignored, and the variable already stored there is kept.
        If Not Dictionary.Contains(Index) Then
            Dictionary.Add(Index, V)
            TriVariablesLongueur()
        End If
    End Sub

    ''' <summary>
    ''' The key is the current Count, so repeated calls fill 0, 1, 2 and so on. Dictionary.Add
    ''' throws if that key is already taken.
    ''' </summary>
    Public Sub Add(ByVal V As MyVariable_old)
        Dictionary.Add(Count, V)
    End Sub

    ''' <summary>
    ''' Reads ASCII text for C fields and a flagged Double for N fields, each starting one byte
    ''' after Position. NonDefini entries are skipped.
    ''' </summary>
    Public Sub SetValues(ByVal B() As Byte)
        Dim Ascii As New ASCIIEncoding()
        Dim i As Integer
        Dim V As MyVariable_old
        For i = 0 To Count - 1
            V = Item(i)
            Select Case V.mType
                Case MyVariable_old.TypeDeVariable.C
                    V.Valeur = Ascii.GetString(B, V.Position + 1, V.Longueur)
                Case MyVariable_old.TypeDeVariable.N
                    ' Flag byte 1 marks an empty number, stored as ",". That is the same
                    ' placeholder Clear encrypts.
                    If B(V.Position) = 1 Then
                        V.Valeur = ","
                    Else
                        V.Valeur = CStr(BitConverter.ToDouble(B, V.Position + 1))
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies both plain and encrypted values by name. Names missing here are skipped.
    ''' </summary>
    Public Sub SetValues(ByVal Vars As MyVariables_old)
        Dim i As Integer
        Dim V, Va As MyVariable_old
        For i = 0 To Vars.Count - 1
            V = Vars(i)
            If VariableExiste(V.Nom) Then
                Va = Variable(V.Nom)
                Va.Valeur = V.Valeur
                Va.ValeurCryptee = V.ValeurCryptee
            End If
        Next
    End Sub

    Public Function IsNouvelleVariable(ByVal Nom As String) As Boolean
        Dim i As Integer
        Dim V As MyVariable_old
        For i = 0 To Count - 1
            V = Item(i)
            If V.Nom.ToUpper = Nom.ToUpper Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function Variable(ByVal Nom As String) As MyVariable_old
        Dim i As Integer
        Dim V As MyVariable_old
        For i = 0 To Count - 1
            V = Item(i)
            If V.Nom.ToUpper = Nom.ToUpper Then
                Return V
            End If
        Next
        Return Nothing
    End Function

    Public Function VariableExiste(ByVal Nom As String) As Boolean
        Dim i As Integer
        Dim V As MyVariable_old
        For i = 0 To Count - 1
            V = Me.Item(i)
            If V.Nom.ToUpper = Nom.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function IndiceVariable(ByVal Nom As String) As Integer
        Dim i As Integer
        For i = 0 To Count - 1
            If CStr(Item(i).Nom).ToUpper = Nom.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns a new collection of clones in the order given by Ind, as filled by
    ''' Cryptage.TriLongueurDecroissante. The current collection keeps its order.
    ''' </summary>
    Public Function TriVariablesLongueur() As MyVariables_old
        Dim T() As String
        Dim Ind() As Integer
        ReDim T(Count - 1)
        Dim j As Integer
        For j = 0 To Count - 1
            T(j) = Item(j).Nom
        Next
        Cryptage.TriLongueurDecroissante(T, Ind)
        Dim Vs As New MyVariables_old
        For j = 0 To Count - 1
            Vs.Add(CType(Item(Ind(j)).Clone, MyVariable_old))
        Next
        Return Vs
    End Function

    ''' <summary>
    ''' Each CR-separated line "name=value" labels the named variable. Only the text up to a second
    ''' "=" is used, and lines without "=" or with unknown names are skipped.
    ''' </summary>
    Public Sub SetLabels(ByVal Labels As String)
        Dim StrTab1() As String = Labels.Split(Chr(13))
        Dim i As Integer
        For i = 0 To StrTab1.Length - 1
            Dim StrTab2() As String = StrTab1(i).Split("="c)
            If StrTab2.Length > 1 Then
                If VariableExiste(StrTab2(0).Trim) Then Variable(StrTab2(0).Trim).SetLabel(StrTab2(1).Trim)
            End If
        Next
    End Sub
    Public Sub SetFormats(ByVal Formats As String)
        Dim StrTab1() As String = Formats.Split(Chr(13))
        Dim i As Integer
        For i = 0 To StrTab1.Length - 1
            Dim StrTab2() As String = StrTab1(i).Split("="c)
            If StrTab2.Length > 1 Then
                If VariableExiste(StrTab2(0).Trim) Then Variable(StrTab2(0).Trim).SetFormat(StrTab2(1).Trim)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renames go through SetName, so the new name is upper-cased and ignored when invalid.
    ''' </summary>
    Public Sub SetRenames(ByVal Renames As String)
        Dim StrTab1() As String = Renames.Split(Chr(13))
        Dim i As Integer
        For i = 0 To StrTab1.Length - 1
            Dim StrTab2() As String = StrTab1(i).Split("="c)
            If StrTab2.Length > 1 Then
                If VariableExiste(StrTab2(0).Trim) Then Variable(StrTab2(0).Trim).SetName(StrTab2(1).Trim)
            End If
        Next
    End Sub

    Public Sub ClearValeurs()
        Dim i As Integer
        Dim Va As MyVariable_old
        For i = 0 To Count - 1
            Va = Me.Item(i)
            Va.Clear()
        Next
    End Sub


    Public Function GetMyVariables() As MyVariables
        Dim Vars As New MyVariables
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Vars.Add(Me.Item(i).GetMyVariable)
        Next
        Return Vars
    End Function

    Public Function GetLigneCryptee() As String()
        Dim i As Integer
        Dim Valeurs(Count - 1) As String
        Dim V As MyVariable_old
        For i = 0 To Count - 1
            V = Item(i)
            Valeurs(i) = V.ValeurCryptee
        Next
        Return Valeurs
    End Function

    ''' <summary>
    ''' Utilisé pour les requetes optimisées, pour la validation de condition
    ''' </summary>
    Public Function GetValue(ByVal Nom As String) As String
        Dim i As Integer
        Dim V As MyVariable_old
        For i = 0 To Count - 1
            V = Me.Item(i)
            If V.Nom.ToUpper = Nom.ToUpper Then Return V.GetValue
        Next
        Return ""
    End Function

    Public Function GetValideVarName(ByVal Name As String) As String
        ' Gives back Name unchanged if it is valid and unused. Otherwise it returns the first free
        ' "VARn": with VAR0 and VAR1 taken, that is VAR2.
        If Not IsValidNomVariable(Name) Then Return GetFreeName()
        If VariableExiste(Name) Then Return GetFreeName()
        Return Name
    End Function
#End Region

#Region "Methodes privees"
    Private Function GetFreeName() As String
        Dim i As Integer = 0
        While VariableExiste("VAR" & i.ToString)
            i = i + 1
        End While
        Return "VAR" & i.ToString
    End Function
    Private Function IsValidNomVariable(ByVal Name As String) As Boolean
        ' For strings, comparing with Nothing is also true for "", so an empty name is rejected
        ' here, unlike in MyVariable_old.IsValidNom.
        If Name = Nothing Then Return False
        'Identification de la validité
        Name = Name.ToUpper
        Dim i, Value As Integer
        Dim V As String
        For i = 0 To Name.Length - 1
            V = Name.Substring(i, 1)
            Value = Asc(V)
            If Value < Asc("A") Or Value > Asc("Z") Then
                'Accepter le underscore
                If Value <> Asc("_") Then
                    If i = 0 Then Return False
                    If Value < Asc("0") Or Value > Asc("9") Then Return False
                End If
            End If
        Next
        Return True
    End Function
#End Region

#Region "Interface"
    ''' <summary>
    ''' Each variable is cloned and re-added with Add, so the copy is keyed 0 to Count-1 in the
    ''' original order.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim i As Integer
        Dim Vs As New MyVariables_old
        For i = 0 To Count - 1
            Vs.Add(CType(Item(i).Clone, MyVariable_old))
        Next
        Return Vs
    End Function
#End Region
End Class
