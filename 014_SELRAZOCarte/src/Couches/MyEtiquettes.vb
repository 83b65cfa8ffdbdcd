' Keeps a case-insensitive collection of label definitions keyed by upper-cased identifier on top
' of DictionaryBase, and ties each one to the map set held in oC and to the layer or map that owns
' it. Add pushes a new label onto every item of its owner, while AddSimple, RemoveSimple and Clone
' only touch the dictionary. The fusion methods follow FusionID links between labels that share
' the same owner object to walk merged chains up or down. GetParentObjetFrom rebinds every label's
' owner to objects found in a given map set and descends one level into the per-item label
' collections.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base.Divers

Namespace Couches
    Partial Public Class MyEtiquettes
        Inherits DictionaryBase
        Implements System.ICloneable
        ''' <summary>
        ''' Map set given to each added label as oCartes; Remove also uses its ListeBMP.
        ''' SetParentCarte sets it, and Clone copies the reference.
        ''' </summary>
        Public oC As Base.MyCartes
        ''' <summary>
        ''' Holds upper-cased IDs, so visibility checks ignore case; adding an ID already present
        ''' does nothing.
        ''' </summary>
        Private mGrapheVisibles As New HashSet(Of String)

        ''' <summary>
        ''' Whether label ID of this item was drawn on the layer's last label pass (DrawEtiquettes
        ''' clears it on every item, then sets it on the items its index returns).
        ''' </summary>
        Public Property IsGrapheVisible(ByVal ID As String) As Boolean
            Get
                Return mGrapheVisibles.Contains(ID.ToUpper)
            End Get
            Set(ByVal value As Boolean)
                If value Then mGrapheVisibles.Add(ID.ToUpper) Else mGrapheVisibles.Remove(ID.ToUpper)
            End Set
        End Property

        Default Public Property Item(ByVal Cle As String) As IEtiquettes
            Get
                ' In VB a Nothing key also equals "", so both return Nothing here.
                If Cle = "" Then Return Nothing
                If CleExiste(Cle) Then
                    Return CType(Dictionary(Cle.ToUpper), IEtiquettes)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IEtiquettes)
                ' Adds or replaces under the upper-cased key without setting ID or oCartes and
                ' without pushing to the owner's items, unlike Add.
                Dictionary(Cle.ToUpper) = Value
            End Set
        End Property

        ''' <summary>
        ''' Positional access walks the dictionary's own enumeration order each time, so it costs
        ''' O(n); a negative or too large index returns Nothing.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As IEtiquettes
            Get
                'ne pas utiliser keys ou item car par ordre alphabétique!
                Dim i As Integer = 0
                For Each entry As DictionaryEntry In Me
                    If i = index Then
                        Return entry.Value
                    End If
                    i += 1
                Next
                Return Nothing
            End Get
            Set(ByVal Value As IEtiquettes)
                'ne pas utiliser keys ou item car par ordre alphabétique!
                Dim i As Integer = 0
                For Each entry As DictionaryEntry In Me
                    If i = index Then
                        Dictionary(entry.Key) = Value
                        ' Leaving right after the write matters, because changing the dictionary
                        ' invalidates the running enumerator.
                        Exit For
                    End If
                    i += 1
                Next
            End Set
        End Property

        ''' <summary>
        ''' Returns the first label, in enumeration order, whose owner's layer name matches P's,
        ''' ignoring case.
        ''' </summary>
        Public ReadOnly Property FirstOrNothing(ByVal P As MyCoucheFactory) As MyEtiquette
            Get
                For Each entry As DictionaryEntry In Me
                    If CType(entry.Value, MyEtiquette).ParentObjet.NomCouche.ToUpper = P.NomCouche.ToUpper Then Return CType(entry.Value, MyEtiquette)
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Prefers the label stored under ID when its owner's layer matches P; otherwise falls back
        ''' to the first label of that layer, as the single-argument form does.
        ''' </summary>
        Public ReadOnly Property FirstOrNothing(ByVal P As MyCoucheFactory, ByVal ID As String) As MyEtiquette
            Get
                Dim et As MyEtiquette
                If CleExiste(ID) Then
                    et = Me.Item(ID)
                    If et.ParentObjet.NomCouche.ToUpper = P.NomCouche.ToUpper Then Return et
                End If
                For Each entry As DictionaryEntry In Me
                    If CType(entry.Value, MyEtiquette).ParentObjet.NomCouche.ToUpper = P.NomCouche.ToUpper Then Return CType(entry.Value, MyEtiquette)
                Next
                Return Nothing

            End Get
        End Property

        ''' <summary>
        ''' A duplicate key is ignored and the first label kept. The ID is stored upper-cased before
        ''' the owner's items receive the label.
        ''' </summary>
        Public Sub Add(ByVal Cle As String, ByVal V As IEtiquettes)
            If Dictionary.Contains(Cle.ToUpper) = True Then Exit Sub
            V.ID = Cle.ToUpper
            V.oCartes = oC
            Dictionary.Add(Cle.ToUpper, V)
            If V.ParentObjet IsNot Nothing Then AddEtiquettesCouche(V.ID)
        End Sub


        Public Sub AddSimple(ByVal Cle As String, ByVal V As IEtiquettes)
            If Dictionary.Contains(Cle.ToUpper) = True Then Exit Sub
            V.ID = Cle.ToUpper
            V.oCartes = oC
            Dictionary.Add(Cle.ToUpper, V)
        End Sub

        ''' <summary>
        ''' Does nothing when Var is Nothing, the owner has no table, or the variable is not one of
        ''' its attributes. With Nom "Surface", format "0.00" and a numeric type, the macro becomes
        ''' "%format(&amp;surface,0.00)"; otherwise it is "&amp;surface".
        ''' </summary>
        Public Sub AddEtiquettes(ByVal IE As Selrazo.Carte.Base.Divers.IEtiquettable, ByVal Var As Parseur.MyVariable)
            If Var Is Nothing Then Exit Sub
            If IE.TableSELRAZO Is Nothing Then Exit Sub
            If IE.TableSELRAZO.VariablesAttributs.VariableExiste(Var.Nom) = False Then Exit Sub
            Dim E As IEtiquettes = GetNewEtiquettes(IE)
            If Var.mFormat <> "" And Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                E.MacroTexte = "%format(&" & Var.Nom.ToLower & "," & Var.mFormat & ")"
                E.IsAffiche = True
            Else
                E.MacroTexte = "&" & Var.Nom.ToLower
                E.IsAffiche = True
            End If
            ' A generated ID avoids clashing with labels already present.
            Add(GetFreeID, E)
        End Sub

        ''' <summary>
        ''' Besides the dictionary entry, drops the label's ID from oC.ListeBMP when a map set is
        ''' attached.
        ''' </summary>
        Public Sub Remove(ByVal Cle As String)
            If Dictionary.Contains(Cle.ToUpper) = False Then Exit Sub
            If oC IsNot Nothing Then
                Dim e As IEtiquettes = Item(Cle)
                If oC.ListeBMP.Contains(e.ID) Then oC.ListeBMP.Remove(e.ID)
            End If
            Dictionary.Remove(Cle.ToUpper)
        End Sub

        Public Sub RemoveSimple(ByVal Cle As String)
            If Dictionary.Contains(Cle.ToUpper) = False Then Exit Sub
            Dictionary.Remove(Cle.ToUpper)
        End Sub

        ''' <summary>
        ''' Asks the owner to remove this label at every index from 0 to CountEtiquette - 1; this is
        ''' the reverse of AddEtiquettesCouche.
        ''' </summary>
        Public Sub ClearEtiquettesCouche(ByVal Cle As String)
            If Dictionary.Contains(Cle.ToUpper) = False Then Exit Sub
            Dim IE As IEtiquettes = Item(Cle)
            Dim p As Selrazo.Carte.Base.Divers.IEtiquettable = IE.ParentObjet
            If p Is Nothing Then Exit Sub
            For i As Integer = 0 To p.CountEtiquette - 1
                p.RemoveEtiquette(Cle, i)
            Next
        End Sub

        ''' <summary>
        ''' Gives the label to the owner at every index from 0 to CountEtiquette - 1; a label
        ''' without owner is left alone.
        ''' </summary>
        Public Sub AddEtiquettesCouche(ByVal Cle As String)
            If Dictionary.Contains(Cle.ToUpper) = False Then Exit Sub
            Dim IE As IEtiquettes = Item(Cle)
            Dim p As Selrazo.Carte.Base.Divers.IEtiquettable = IE.ParentObjet
            If p Is Nothing Then Exit Sub
            For i As Integer = 0 To p.CountEtiquette - 1
                p.AddEtiquette(IE, i)
            Next
        End Sub

        ''' <summary>
        ''' IsItem False starts at the top collection and makes each matched label's owner rescan
        ''' its items' collections with IsItem True, which stops the recursion there. The descent
        ''' runs once per matching label, so two labels owned by the map set walk all maps twice.
        ''' </summary>
        Public Sub GetParentObjetFrom(ByVal Cs As Carte.Base.MyCartes, ByVal IsItem As Boolean)
            SetParentCarte(Cs)
            For Each Entry As DictionaryEntry In Dictionary
                Dim s As IEtiquettes = Entry.Value
                If TypeOf (s.ParentObjet) Is Carte.Base.MyCartes Then
                    s.ParentObjet = Cs
                    If Not IsItem Then
                        For j As Integer = 0 To Cs.Count - 1
                            Dim Carte As Carte.Base.MyCarte = Cs.Item(j)
                            Carte.Etiquettes.GetParentObjetFrom(Cs, True)
                        Next
                    End If
                Else
                    ' The layer name comparison is case-sensitive, and with no early exit the last
                    ' layer with a matching name wins.
                    For Each entry2 As KeyValuePair(Of String, MyCoucheFactory) In Cs.mListeCouches
                        If s.NomCoucheParent = entry2.Value.NomCouche Then
                            s.ParentObjet = entry2.Value
                            If Not IsItem Then
                                For i As Integer = 0 To entry2.Value.Count - 1
                                    Dim Couche As MyCoucheItemFactory = entry2.Value.Item(i)
                                    Couche.Etiquettes.GetParentObjetFrom(Cs, True)
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Updates oC and every label's oCartes together so both point at the same map set.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As Carte.Base.MyCartes)
            oC = Cs
            For Each Entry As DictionaryEntry In Dictionary
                Dim Eti As IEtiquettes = Entry.Value
                Eti.oCartes = Cs
            Next
        End Sub

        Public Function CleExiste(ByVal Cle As String) As Boolean
            ' True for Nothing and for "" alike, so both report the key as missing.
            If Cle = Nothing Then Return False
            If Dictionary.Contains(Cle.ToUpper) = True Then Return True Else Return False
        End Function

        ''' <summary>
        ''' True when another label with the same owner object, compared by reference, has a
        ''' FusionID equal to this label's ID, meaning this label is a child in a fusion chain.
        ''' </summary>
        Public Function IsFusionned(ByVal Cle As String) As Boolean
            Dim MyEti As MyEtiquette = Item(Cle)
            If MyEti IsNot Nothing Then
                For Each entry As DictionaryEntry In Me
                    If entry.Key <> Cle.ToUpper Then
                        Dim UnEti As MyEtiquette = entry.Value
                        If UnEti.ParentObjet Is MyEti.ParentObjet Then
                            If UnEti.FusionID = MyEti.ID Then
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' True when this label's FusionID names a label present here with the same owner object;
        ''' an unknown or empty FusionID gives False.
        ''' </summary>
        Public Function HasFusionnedChild(ByVal Cle As String) As Boolean
            Dim MyEti As MyEtiquette = Item(Cle)
            If MyEti IsNot Nothing Then
                Dim MyChild As MyEtiquette = Item(MyEti.FusionID)
                If MyChild IsNot Nothing Then
                    If MyEti.ParentObjet Is MyChild.ParentObjet Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Follows FusionID links downward while the owner stays the same. With A→B→C, the call for
        ''' A returns B then C.
        ''' </summary>
        Public Function GetListeFusionnedChilds(ByVal Cle As String) As List(Of String)
            Dim Liste As New List(Of String)
            Dim MyEti As MyEtiquette = Item(Cle)
            If MyEti IsNot Nothing Then
                Dim MyChild As MyEtiquette = Item(MyEti.FusionID)
                If MyChild IsNot Nothing Then
                    If MyEti.ParentObjet Is MyChild.ParentObjet Then
                        Liste.Add(MyChild.ID)
                        Dim AutreListe As List(Of String) = GetListeFusionnedChilds(MyChild.ID)
                        For j As Integer = 0 To AutreListe.Count - 1
                            Liste.Add(AutreListe(j))
                        Next
                    End If
                End If
            End If
            Return Liste
        End Function

        ''' <summary>
        ''' Climbs to the top of the chain. With A→B→C, the call for C finds B; B is itself a child
        ''' of A, so it climbs again and returns A. A label that is not a child returns Nothing.
        ''' </summary>
        Public Function GetFusionnedParent(ByVal Cle As String) As MyEtiquette
            Dim MyEti As MyEtiquette = Item(Cle)
            If MyEti IsNot Nothing Then
                For Each entry As DictionaryEntry In Me
                    If entry.Key <> Cle.ToUpper Then
                        Dim UnEti As MyEtiquette = entry.Value
                        If UnEti.ParentObjet Is MyEti.ParentObjet Then
                            If UnEti.FusionID = MyEti.ID Then
                                If IsFusionned(UnEti.ID) = True Then
                                    Return GetFusionnedParent(UnEti.ID)
                                Else
                                    Return UnEti
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' With no owner the label is returned bare; otherwise owner and NomCoucheParent are set so
        ''' GetParentObjetFrom can rebind it later by layer name.
        ''' </summary>
        Public Shared Function GetNewEtiquettes(ByVal IA As Carte.Base.Divers.IEtiquettable) As IEtiquettes
            If IA Is Nothing Then
                Dim E1 As New MyEtiquette
                Return CType(E1, IEtiquettes)
            End If
            Dim E As New MyEtiquette
            E.ParentObjet = IA
            E.NomCoucheParent = IA.NomCouche
            Return CType(E, IEtiquettes)
        End Function

        ''' <summary>
        ''' Returns the first free number. With "ETIQUETTES 1" and "ETIQUETTES 2" taken, it gives
        ''' "ETIQUETTES 3", and it reuses gaps left by removals. The base is already upper case, so
        ''' it matches stored keys.
        ''' </summary>
        Public Function GetFreeID() As String
            Dim Base As String = "ETIQUETTES "
            Dim i As Integer = 1
            While CleExiste(Base & i.ToString)
                i += 1
            End While
            Return Base & i.ToString
        End Function

        ''' <summary>
        ''' Copies properties only for keys present in both collections, then lets the owner refresh
        ''' its items for that label; keys found only in Ps are ignored.
        ''' </summary>
        Public Sub SetStyle(ByVal Ps As MyEtiquettes)
            For Each Entry As DictionaryEntry In Ps
                Dim I As IEtiquettes = Item(Entry.Key)
                If I IsNot Nothing Then
                    Dim s As IEtiquettes = Entry.Value
                    I.GetProprietesFrom(s)
                    If I.ParentObjet IsNot Nothing Then I.ParentObjet.ChangeProprietesItemsEtiquettes(I.ID)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Matches the owner by reference and also updates NomCoucheParent, so a later rebinding by
        ''' name finds Destination.
        ''' </summary>
        Public Sub ChangeParent(ByVal Source As MyCoucheFactory, ByVal Destination As MyCoucheFactory)
            For Each entry As DictionaryEntry In Me
                Dim Eti As MyEtiquette = entry.Value
                If Eti.ParentObjet Is Source Then
                    Eti.ParentObjet = Destination
                    Eti.NomCoucheParent = Destination.NomCouche
                End If
            Next
        End Sub

        ''' <summary>
        ''' Lists each label's own text after the word "Etiquettes", in enumeration order.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim res As String = "Etiquettes"
            For Each entry As DictionaryEntry In Me
                Dim Eti As MyEtiquette = entry.Value
                res &= ", " & Eti.ToString
            Next
            Return res
        End Function

        ''' <summary>
        ''' Each label is cloned under its existing key without reassigning ID or oCartes. The
        ''' visibility set is not copied, so the clone starts with none visible.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim PS As New MyEtiquettes
            PS.oC = oC
            For Each entry As DictionaryEntry In Me
                Dim MyE As MyEtiquette = entry.Value
                PS.Dictionary.Add(entry.Key, MyE.Clone)
            Next
            Return PS
        End Function

    End Class
End Namespace
