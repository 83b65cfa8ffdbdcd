Imports System.Runtime.Serialization
Imports SELRAZO.Config.Serialisation

Namespace Outils
''' <summary>
''' Défini la collection de liens entre outils
''' </summary>
<Serializable()> Public Class MyLiens
    Inherits CollectionBase
    Implements System.Runtime.Serialization.ISerializable
    Implements System.ICloneable

    Public Sub New()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As MyLien
        Get
            Try
                ' An out-of-range index returns Nothing instead of throwing.
                Return CType(List.Item(Index), MyLien)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MyLien)
            list.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Ajoute un objet de type MyLien, si celui ci n'existe pas deja
    ''' </summary>
    Public Sub Add(ByVal Lig As MyLien)
        ' A duplicate is ignored silently and its Texte is left untouched.
        If Not LienExiste(Lig) Then
            ' Any name the caller set is overwritten by a generated one.
            Lig.Texte = GetFreeName()
            List.Add(Lig)
        End If
    End Sub

    ''' <summary>
    ''' Retourne true si le lien existe (vrai si un lien relie deux objets de la collection)
    ''' </summary>
    Public Function LienExiste(ByVal L As MyLien) As Boolean
        Dim i As Integer
        Dim Lig As MyLien
        For i = 0 To List.Count - 1
            Lig = Me.Item(i)
            ' Identity is by reference and direction, so A to B and B to A are separate links.
            If Lig.Origine Is L.Origine And Lig.Destination Is L.Destination Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Retourne true si un lien avec le nom Texte existe
    ''' </summary>
    Public Function LienExiste(ByVal Texte As String) As Boolean
        Dim i As Integer
        Dim Lig As MyLien
        For i = 0 To List.Count - 1
            Lig = Me.Item(i)
            ' The comparison ignores case, so "lien 1" matches "Lien 1".
            If Lig.Texte.ToUpper = Texte.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Supprime un Lien de la collection par son index
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        ' An out-of-range index is ignored. Unlike removal by MyLien, this path does not notify
        ' the two tools.
        If Index >= 0 And Index < Me.Count Then
            Try
                List.RemoveAt(Index)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Supprime tous les liens relatifs un outilIO
    ''' </summary>
    ''' <param name="IO">Outil à supprimer de la collection des liens</param>
    Public Sub Remove(ByVal IO As Interfaces.IOutil)
        'Supprime tous les liens egale à IO
        Dim i As Integer
        ' The loop runs backward because removal shifts later entries down. Links where IO is
        ' either end are removed.
        For i = List.Count - 1 To 0 Step -1
            Dim l As MyLien = Me.Item(i)
            If l.Origine Is IO Or l.Destination Is IO Then
                Remove(l)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Supprime un Lien de la collection un objet MyLien
    ''' </summary>
    ''' <param name="L">Lien</param>
    Public Sub Remove(ByVal L As MyLien)
        Dim i As Integer
        ' Only the first entry that is the same object is removed. If L is absent, the tools are
        ' not notified.
        For i = List.Count - 1 To 0 Step -1
            Dim l2 As MyLien = Me.Item(i)
            If l2 Is L Then
                ' Both tools drop their side of the link before the entry leaves the list.
                L.Origine.RemoveLienOut(L.Destination)
                L.Destination.RemoveLienIn(L.Origine)
                RemoveAt(i)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Retourne le nom d'un lien libre (attribue un Id au Lien)
    ''' (aelectionne un nom non existant  dans la collection)
    ''' </summary>
    Public Function GetFreeName() As String
        ' This picks the smallest free number, so freed names are reused. With "Lien 1" and "Lien
        ' 3" present it returns "Lien 2".
        Dim i As Integer = 1
        While LienExiste("Lien " & i.ToString)
            i = i + 1
        End While
        Return "Lien " & i.ToString
    End Function

    ''' <summary>
    ''' Retourne le Lien reliant les deux IOutil IOin et IOout encas d'existance
    ''' </summary>
    Friend Function GetLien(ByVal IOin As Interfaces.IOutil, ByVal IOout As Interfaces.IOutil) As MyLien
        'Récupere le lien entre Iin et Iout
        Dim i As Integer
        Dim L As MyLien
        For i = 0 To Me.Count - 1
            L = CType(Me.Item(i), MyLien)
            ' The search is directional: IOin must be the origin and IOout the destination.
            If L.Origine Is IOin And L.Destination Is IOout Then
                Return L
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Dessine les Liens dans un Graphics
    ''' </summary>
    ''' <param name="g">Graphics</param>
    Public Sub Draw(ByVal g As Graphics)
        Dim i As Integer
        Dim Lig As MyLien
        ' Links are drawn in list order, so later ones cover earlier ones.
        For i = 0 To List.Count - 1
            Lig = Me.Item(i)
            Lig.Draw(g)
        Next
    End Sub

    ''' <summary>
    ''' Retourne true si le point(x,y) est sur l'un des liens
    ''' </summary>
    Public Function IsOnLien(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim i As Integer
        Dim L As MyLien
        For i = 0 To List.Count - 1
            L = Me.Item(i)
            If L.IsOnLien(x, y) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Retourne le Lien (encas d'existance) passant par le point(x,y) 
    ''' </summary>
    Public Function GetLien(ByVal x As Integer, ByVal y As Integer) As MyLien
        Dim i As Integer
        Dim L As MyLien
        ' When links overlap, the first in list order wins.
        For i = 0 To List.Count - 1
            L = Me.Item(i)
            If L.IsOnLien(x, y) Then
                Return L
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Retourne true si Le point(x,y) est sur le texte les Liens
    ''' </summary>
    Public Function IsOnTexte(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim i As Integer
        Dim L As MyLien
        For i = 0 To List.Count - 1
            L = Me.Item(i)
            If L.IsOnTexte(x, y) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Retourne le Lien (encas d'existance) dont le texte est sous le point(x,y) 
    ''' </summary>
    Public Function GetLienTexte(ByVal x As Integer, ByVal y As Integer) As MyLien
        Dim i As Integer
        Dim L As MyLien
        For i = 0 To List.Count - 1
            L = Me.Item(i)
            If L.IsOnTexte(x, y) Then
                Return L
            End If
        Next
        Return Nothing
    End Function

#Region "Serialisation"
    '''' <summary>
    '''' Utilisée par la Serialisation: permet de redéfinir le Constructeur à la déserialisation
    '''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        'on deserialise en assignant directement les valeurs aux variables
        MySerialiseur.SetValues(Me, info, GetType(MyLien), True, False)
    End Sub
    '''' <summary>
    '''' Utilisée par la Serialisation
    '''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        'on serialise les attributs de l'objet sans verification (le Type générique)
        MySerialiseur.GetValues(Me, info, GetType(MyLien), True, False)
    End Sub
#End Region

    ''' <summary>
    ''' Retourne une clone de la collection
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewC As New MyLiens
        For i As Integer = 0 To Me.List.Count - 1
            ' Going through Add renames every clone and drops duplicates. Names "Lien 1" and "Lien
            ' 5" become "Lien 1" and "Lien 2". The clones still point to the same tools.
            NewC.Add(CType(Me.Item(i).Clone, MyLien))
        Next
        Return NewC
    End Function
End Class
End Namespace
