' Holds a layer's icons by key, together with a legend that lists them. Dictionary keys are
' compared exactly as given, while the parent map's cached bitmaps are keyed 'ICONES ' plus the
' upper-cased key. SetParentCarte gives both the collection and its legend the parent map, which
' Remove needs to clear that cache.
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Base

Namespace Couches.Icones
    Partial Public Class MyIcones
        Inherits Collections.DictionaryBase
        Implements ICloneable, IDisposable

        'propriétés 
        Public oC As MyCartes
        Public mLegend As New MyLegends

        Public IsLegend As Boolean
        Public IsDrawOnlyIntersect As Boolean           'Si true dessine seulement les icones dans l'emprise du calque

        Public Sub New()
            ' By default the legend is of the icon type, labels entries through '&label' and is
            ' shown, and all icons are drawn, not only those inside the layer's extent.
            mLegend.mType = MyLegends.TypeDeLegende.Icones
            mLegend.MacroTexte = "&label"
            Me.IsLegend = True
            IsDrawOnlyIntersect = False
        End Sub

        Default Public Property Item(ByVal Cle As String) As MyIcone
            Get
                ' Returns Nothing for an unknown key instead of throwing.
                If Dictionary.Contains(Cle) Then Return Dictionary(Cle)
            End Get
            Set(ByVal Value As MyIcone)
                Dictionary(Cle) = Value
            End Set
        End Property

        Public Function Add(ByVal Cle As String, ByVal V As MyIcone) As Object
            ' An existing key keeps its icon; the new one is ignored.
            If Not Dictionary.Contains(Cle) Then Dictionary.Add(Cle, V)
        End Function

        Public Function Remove(ByVal Cle As String) As Object
            If Dictionary.Contains(Cle) Then
                'Supprime de la liste des bmp
                If oC IsNot Nothing Then
                    If oC.ListeBMP.Contains("ICONES " & Cle.ToUpper) Then
                        oC.ListeBMP.Remove("ICONES " & Cle.ToUpper)
                    End If
                End If

                ' The icon is disposed before its entry is dropped, so a caller must not keep
                ' using it.
                Me.Item(Cle).Dispose()
                Dictionary.Remove(Cle)
            End If
        End Function

        Public Sub SetParentCarte(ByVal Cs As MyCartes)
            oC = Cs
            Me.mLegend.oC = Cs
        End Sub

        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Dictionary.Contains(Cle)
        End Function

        'Dessine la legende si besoin 
        Public Sub DrawLegende(ByVal g As Graphics)
            If Not IsLegend Then Exit Sub
            ' The legend is rebuilt on every call, one entry per icon with the key as label and a
            ' clone of the icon, so it follows the current contents.
            Me.mLegend.Clear()
            Dim l As MyLegend
            For Each Item As DictionaryEntry In Me
                l = New MyLegend
                l.LabelValeur = Item.Key
                l.mIcone = CType(Item.Value, MyIcone).Clone
                mLegend.Add(l)
            Next

            If mLegend.Count > 0 Then mLegend.Draw(g)

        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Ic As New MyIcones
            Ic.oC = Me.oC
            ' The copy shares the parent map but gets its own legend and cloned icons.
            Ic.mLegend = Me.mLegend.Clone
            Ic.IsLegend = Me.IsLegend
            Ic.IsDrawOnlyIntersect = Me.IsDrawOnlyIntersect
            For Each Item As DictionaryEntry In Me
                Ic.Add(Item.Key, CType(Item.Value, MyIcone).Clone)
            Next
            Return Ic
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            For Each item As DictionaryEntry In Me
                ' Disposes every icon and then empties the dictionary.
                CType(item.Value, MyIcone).Dispose()
            Next
            Me.Dictionary.Clear()
        End Sub

    End Class

End Namespace
