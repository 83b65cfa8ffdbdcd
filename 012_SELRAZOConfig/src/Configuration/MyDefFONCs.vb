' Keeps function definitions (MyDefFONC) in a list sorted by upper-cased name, with at most one
' entry per name ignoring case. Both Add overloads first drop any entry of the same name through
' Remove, then call SortBy, so lookups by position and by name see the sorted order.
Namespace Configuration
    Public Class MyDefFONCs
        Inherits System.Collections.CollectionBase

        ''' <summary>
        ''' Any failure, such as an index outside 0 to Count - 1, is swallowed and gives Nothing
        ''' instead of an exception.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As MyDefFONC
            Get
                Try
                    Return List.Item(Index)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Linear search on the stored upper-cased name. No match, or a Nothing argument whose
        ''' ToUpper fails inside the Try, returns Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Fonction As String) As MyDefFONC
            Get
                Try
                    For i As Int16 = 0 To List.Count - 1
                        If CType(List.Item(i), MyDefFONC).NomDeLaFonctionUpper = Fonction.ToUpper Then
                            Return CType(List.Item(i), MyDefFONC)
                        End If
                    Next
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
        End Property
        Public Overloads Sub Add(ByVal Nom As String, ByVal Type As String, ByVal ListeParms As String, ByVal Definition As String)
            If NomExist(Nom.ToUpper) Then
                Remove(Nom.ToUpper)
            End If
            Dim Fonction As New MyDefFONC()
            Fonction.NomDeLaFonction = Nom
            Fonction.NomDeLaFonctionUpper = Nom.ToUpper
            Fonction.TypeDeLaFonction = Type.ToUpper
            Fonction.ParametresDeLaFonction = ListeParms
            Fonction.DefinitionDeLaFonction = Definition
            List.Add(Fonction)
            SortBy()
        End Sub
        ''' <summary>
        ''' Relies on the caller having filled NomDeLaFonctionUpper, because that field alone
        ''' decides replacement and sort position.
        ''' </summary>
        Public Overloads Sub Add(ByVal Fonction As MyDefFONC)
            If NomExist(Fonction.NomDeLaFonctionUpper) Then
                Remove(Fonction.NomDeLaFonctionUpper)
            End If
            List.Add(Fonction)
            SortBy()
        End Sub
        Public Overloads Sub Remove(ByVal Fonction As String)
            For i As Int16 = 0 To List.Count - 1
                If CType(List.Item(i), MyDefFONC).NomDeLaFonctionUpper = Fonction.ToUpper Then
                    List.RemoveAt(i)
                    SortBy()
                    Exit For
                End If
            Next
        End Sub
        ''' <summary>
        ''' When no name matches, the function falls through to its default value, False.
        ''' </summary>
        Public Overloads Function NomExist(ByVal Fonction As String) As Boolean
            For i As Int16 = 0 To List.Count - 1
                If CType(List.Item(i), MyDefFONC).NomDeLaFonctionUpper = Fonction.ToUpper Then
                    Return True
                End If
            Next
        End Function
        Public Overloads Sub SortBy()
            Dim Tableau(List.Count - 1) As String
            Dim TabIndex(List.Count - 1) As MyDefFONC
            Dim Ordre(List.Count - 1) As Integer
            For i As Int16 = 0 To List.Count - 1
                Tableau(i) = CType(List.Item(i), MyDefFONC).NomDeLaFonctionUpper
                TabIndex(i) = CType(List.Item(i), MyDefFONC)
            Next
            ' The list is rebuilt as TabIndex(Ordre(0)), TabIndex(Ordre(1)) and so on, so the
            ' order comes entirely from what TriBulles2 writes into Ordre. With an empty list all
            ' three arrays have length zero and nothing is added.
            Fonctions.TriBulles2(Tableau, Ordre)
            List.Clear()
            For i As Int16 = 0 To Tableau.Length - 1
                List.Add(TabIndex(Ordre(i)))
            Next
        End Sub
    End Class
    
End Namespace
