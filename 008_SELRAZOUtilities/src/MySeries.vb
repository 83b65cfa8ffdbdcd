' Keeps MySerie objects in a Hashtable keyed by the upper-cased series name, so lookups through
' Item and Contains ignore case and Add silently drops a second series with the same name.
' Enumeration follows Hashtable order, not insertion order, and that order fixes the sequence of
' names in ToStringSeries and the column order in GetTable. The collection can also be rebuilt
' from an editing dialog, saved as a Series XML element and read back from one.
Imports Selrazo.Data
Imports Selrazo.Utilities.Formes.Proprietes

Imports System.Text

''' <summary>Collection d'objets MySerie</summary>
''' <remarks>Il s'agit d'une sous-classe de Hashtable</remarks>
Public Class MySeries : Inherits Hashtable

    Default Overloads Property Item(ByVal Key As String) As MySerie
        Get
            If Contains(Key) Then
                Return CType(MyBase.Item(Key.ToUpper), MySerie)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As MySerie)
            ' Only replaces an existing entry; assigning to a name not yet present does nothing,
            ' so new series must go through Add.
            If Contains(Key) Then
                MyBase.Item(Key.ToUpper) = Value
            End If
        End Set
    End Property
    Public Sub Add(ByVal S As MySerie)
        If Not Contains(S.Nom) Then
            MyBase.Add(S.Nom.ToUpper, S)
        End If
    End Sub
    Public Overloads Function Contains(ByVal Key As String) As Boolean
        If MyBase.Contains(Key.ToUpper) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns whichever entry Hashtable enumeration yields first, which is not necessarily the
    ''' first one added.
    ''' </summary>
    Public Function GetFirstSerie() As MySerie
        Dim [mE] As DictionaryEntry
        For Each [mE] In Me
            Return CType([mE].Value, MySerie)
        Next
        Return Nothing
    End Function
    Public Function ToStringSeries() As String
        Dim l As String = ""
        Dim i As Integer = 0
        For Each L0 As DictionaryEntry In Me
            Dim S As MySerie = CType(L0.Value, MySerie)
            l += S.Nom
            If i < Count - 1 Then
                l += ","
            End If
            i += 1
        Next
        Return l
    End Function

    Public Function GetListeSeries() As List(Of String)
        Dim listeC As New List(Of String)
        For Each L0 As DictionaryEntry In Me
            Dim c As MySerie = CType(L0.Value, MySerie)
            listeC.Add(c.Nom)
        Next
        Return listeC
    End Function
    ''' <summary>
    ''' Writes every series as one column of a new table in a temporary .selrazo file, in
    ''' enumeration order. The row count is taken from whichever series lands first in the array, so
    ''' every series needs at least that many values. An empty collection fails when it reaches
    ''' Ma(0).
    ''' </summary>
    Public Function GetTable() As MyTable
        Dim NomFichier As String = Config.Fonctions.GetFreeFile("TEMP", "Serie", ".selrazo")

        Dim Ma(Count - 1) As MySerie
        Dim i As Integer = 0
        For Each L0 As DictionaryEntry In Me
            Ma(i) = CType(L0.Value, MySerie)
            i += 1
        Next

        Dim Ta As New MyTable
        Ta.NouveauFichier = NomFichier

        Ta.NouveauFichier = NomFichier
        Dim varT As New Parseur.MyVariables
        For j As Integer = 0 To Ma.Length - 1
            Dim S As MySerie = Ma(j)
            If Parseur.MyVariable.IsTypeNumeric(S.Type) Then
                varT.Add(S.Nom, S.Type, S.Format, S.Label)
            Else
                ' Non-numeric columns are declared with the longest value width, which is at least
                ' 1.
                varT.Add(S.Nom, S.Type, S.Format, S.Label, S.GetMaxlength())
            End If
        Next

        Ta.InitTab(varT)
        For k As Integer = 0 To Ma(0).Count - 1
            For x As Integer = 0 To Ma.Length - 1
                Dim V As MyValue = Ma(x).Item(k)
                ' varT columns were added in the same order as Ma, so position x in both refers to
                ' the same series.
                varT.Item(x).Valeur = V.Valeur
            Next
            Ta.RempliTab(varT, False, True)
        Next
        ' RempliFin runs after all rows are filled and before the table is returned.
        Ta.RempliFin() : Return Ta
    End Function

    ''' <summary>
    ''' Returns True only when the dialog is confirmed with OK, in which case the whole collection
    ''' is replaced by the dialog's series; on cancel nothing changes.
    ''' </summary>
    Public Function View(ByVal CanChangeRows As Boolean, ByVal CanChangeCols As Boolean) As Boolean
        Dim F As New DataSerie(Me)
        F.mCanChangeRows = CanChangeRows
        F.mCanChangeCols = CanChangeCols
        Dim Updated As Boolean = False
        Dim V0 As DictionaryEntry
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Updated = True
            Clear()
            For Each V0 In F.mSeries
                Add(CType(V0.Value, MySerie))
            Next
        End If
        Return Updated
    End Function

    ''' <summary>
    ''' Adds one series for each Serie child; a series whose name is already present is dropped.
    ''' </summary>
    Public Sub SetXML(ByVal Node As System.Xml.XPath.XPathNavigator)
        Dim L As System.Xml.XPath.XPathNodeIterator = Node.Select("Serie")
        While L.MoveNext
            Dim S As New MySerie
            S.SetXML(L.Current)
            Add(S)
        End While
    End Sub

    ''' <summary>
    ''' Wraps each series in a Serie element inside a Series element, the structure SetXML reads
    ''' back.
    ''' </summary>
    Public Function GetXML(ByVal niveau As Integer) As String
        Dim Str As New StringBuilder

        Config.MyXML.SetBaliseOuvre(Str, niveau, "Series")
        Dim V0 As DictionaryEntry
        For Each V0 In Me
            Dim S As MySerie = CType(V0.Value, MySerie)
            Str.Append(S.GetXML(niveau + 1, "Serie"))
        Next
        Config.MyXML.SetBaliseFerme(Str, niveau, "Series")
        Return Str.ToString
    End Function
    ''' <summary>
    ''' Each series is copied with MySerie.Clone and added under its upper-cased name again, so
    ''' value lists in the copy can change without affecting this collection.
    ''' </summary>
    Public Overloads Function clone() As MySeries
        Dim c As New MySeries

        For Each V0 As DictionaryEntry In Me
            c.Add(CType(CType(V0.Value, MySerie).Clone, MySerie))
        Next

        Return c
    End Function
End Class
