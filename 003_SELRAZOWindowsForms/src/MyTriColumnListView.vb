Imports System
Imports System.Collections

''' <summary>
''' Implémentation de l'interface IComparer pour indiquer comment
''' trier les colonnes d'une ListView.
''' </summary>
Public Class MyTriColumnListView
    Implements IComparer
    ''' <summary>
    ''' Columns 0 and 2 compare text without case and column 1 compares sizes; any other column
    ''' leaves all rows equal.
    ''' </summary>
    Private mColonneIndex As Integer = 0
    Private mSens As SortOrder = SortOrder.Ascending
    ''' <summary>
    ''' Also used to compare the two integers from column 1.
    ''' </summary>
    Private ObjectCompare As CaseInsensitiveComparer = New CaseInsensitiveComparer()

    ''' <summary>
    ''' Numéro de la colonne à trier.
    ''' </summary>
    Public Property ColonneIndex() As Integer
        Get
            Return Me.mColonneIndex
        End Get
        Set(ByVal value As Integer)
            Me.mColonneIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Indique si la méthode de tri utilise l'ordre croissant (Ascending), 
    ''' l'ordre décroissant (Descending).
    ''' </summary>
    ''' <remarks>Si le tri se fait dans l'ordre alphabétique, le tri en ordre 
    ''' décroissant signifiera inverser l'ordre de l'alphabet.  
    ''' Alors que si on la définit à None, toutes les lignes sont considérées
    ''' comme égales.</remarks>
    Public Property SensDuTri() As SortOrder
        Get
            Return Me.mSens
        End Get
        Set(ByVal value As SortOrder)
            Me.mSens = value
        End Set
    End Property

    ''' <summary>
    ''' Comparer les deux valeurs passées en argument et retourner un integer qui
    ''' décrit leur relation : zéro si elles sont égales, plus petit que zéro 
    ''' si x est plus petit que y, ou plus grand que zéro si x est plus grand
    ''' que y.
    ''' </summary>
    ''' <param name="x">Premier objet à comparer.</param>
    ''' <param name="y">Deuxième objet à comparer.</param>
    ''' <returns>Valeur négative si x plus petit que y, zéro si x est égal à y,
    ''' positif si x plus grand que y.</returns>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements IComparer.Compare
        ' Initialisation de la valeur à retourner.
        Dim returnVal As Integer = 0
        Dim str1, str2 As String

        ' Cast de l'objet en ListViewItem pour avoir accès à la collection SubItems.
        Dim listviewX As ListViewItem = DirectCast(x, ListViewItem)
        Dim listviewY As ListViewItem = DirectCast(y, ListViewItem)

        ' Récupération des chaînes à comparer.
        str1 = listviewX.SubItems(mColonneIndex).Text
        str2 = listviewY.SubItems(mColonneIndex).Text

        ' Selon le numéro de colonne, compare deux Integer ou deux String.
        Select Case mColonneIndex
            ' Colonne contenant le nom (String)
            Case 0
                returnVal = ObjectCompare.Compare(str1, str2)
            Case 1
                Dim i1, i2 As Integer
                ' Upper-casing lets the MO suffix match whatever its case.
                i1 = GetTaille(str1.ToUpper)
                i2 = GetTaille(str2.ToUpper)
                returnVal = ObjectCompare.Compare(i1, i2)
                ' Colonne contenant la description (String)
            Case 2
                returnVal = ObjectCompare.Compare(str1, str2)
        End Select

        ' Détermine si le résultat est affecté par l'ordre de tri. 
        ' Par exemple, une description inversée.
        If mSens.Equals(SortOrder.Ascending) Then
            Return returnVal
        ElseIf mSens.Equals(SortOrder.Descending) Then
            Return -returnVal
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Drops the last three characters and any spaces, then multiplies by 1024 when the text ends
    ''' in MO. Example: "2 MO" gives 2048; text of three characters or fewer is parsed whole.
    ''' </summary>
    Private Function GetTaille(ByVal texte As String) As Integer
        Try
            Dim plop As String = texte
            If plop.Length > 3 Then
                plop = plop.Remove(plop.Length - 3, 3)
            End If
            plop = plop.Replace(" ", "")
            Dim counter As Integer = CInt(plop)
            If texte.EndsWith("MO") Then counter *= 1024
            Return counter
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class
