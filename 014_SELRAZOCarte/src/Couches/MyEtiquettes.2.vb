Imports System.Windows.Forms
Imports SELRAZO.Carte.Base
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Synchronisation
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Formes.Dessin.Etiquettes
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Dessin.Etiquettes.AttributsEtiquettes
Imports SELRAZO.Carte.Base.Divers

Namespace Couches
    ''' <summary>
    ''' Labels keyed by upper-cased ID, so lookups ignore case. oC is not saved and must be reset
    ''' through SetParentCarte after loading.
    ''' </summary>
    <Serializable()> _
Public Class MyEtiquettes
#Region "Implémente IEtiquettes"
    Inherits System.Collections.DictionaryBase
    Implements ICloneable
#End Region
#Region "Propriétés"
#End Region
#Region "Collection"
    ''' <summary>
    ''' Retourne l'etiquette correspondant au nom passé en paramètre
    ''' </summary>
    Default Public Property Item(ByVal Cle As String) As IEtiquettes
        Get
            ' Any failure, including a Nothing key, gives Nothing instead of an exception.
            Try
                ' Retourne l'élément ayant la Cle Cle
                Return Me.Dictionary.Item(Cle.ToUpper)
            Catch ex As Exception
                ' Retourne un elément null s'il n'existe pas
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As IEtiquettes)
            ' atribue la valeur V a la cle K
            Me.Dictionary.Item(Cle.ToUpper) = Value
        End Set
    End Property
    ''' <summary>
    ''' Ajoute une etiquette à la galerie
    ''' </summary>
    ''' <param name="Cle">Le nom de la couche</param>
    Public Overloads Sub Add(ByVal Cle As String, ByVal V As IEtiquettes)
        ' Ajoute le nouvel élément état = Nothing
        If Dictionary.Contains(Cle.ToUpper) = False Then
            ' The label's ID is overwritten with the upper-cased key. A duplicate key is ignored
            ' and V is left untouched.
            V.ID = Cle.ToUpper
            ' This must come before reading ParentObjet, because layer labels resolve their parent
            ' by name through oCartes.
            V.oCartes = Me.oC
            Dictionary.Add(Cle.ToUpper, V)

            ' Labels whose parent does not resolve are stored but not pushed to the layer's
            ' objects.
            If V.ParentObjet IsNot Nothing Then
                Me.AddEtiquettesCouche(V.ID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ajoute une etiquette simple à la galerie
    ''' (Pas d'ajout de l'étiquette aux objets)
    ''' </summary>
    ''' <param name="Cle">Le nom de la couche</param>
    Public Overloads Sub AddSimple(ByVal Cle As String, ByVal V As IEtiquettes)
        ' Ajoute le nouvel élément état = Nothing
        If Dictionary.Contains(Cle.ToUpper) = False Then
            ' Same as Add but never touches the layer's objects.
            V.ID = Cle.ToUpper
            V.oCartes = Me.oC
            Dictionary.Add(Cle.ToUpper, V)
        End If
    End Sub
    ''' <summary>
    ''' Ajoute un etiquettes à toutes les lignes de la carte
    ''' </summary>
    ''' <param name="IE">Le IEtiquettable cible</param>
    Public Sub AddEtiquettes(ByVal IE As Divers.IEtiquettable, ByVal Var As MyVariable)
        ' Does nothing when there is no variable, no table, or the variable is missing from the
        ' layer's attributes.
        If Var Is Nothing Then Exit Sub
        If IE.TableSELRAZO Is Nothing Then Exit Sub
        If Not IE.TableSELRAZO.VariablesAttributs.VariableExiste(Var.Nom) Then Exit Sub
        Dim ET As IEtiquettes = GetNewEtiquettes(IE)

        ' Numeric variables with a format get a format macro. For example, variable "Pop" with
        ' format "0.00" gives "%format(&pop,0.00)"; otherwise the macro is "&pop".
        If Var.mFormat <> "" And MyVariable.IsTypeNumeric(Var.mType) Then
            ET.MacroTexte = "%format(&" & Var.Nom.ToLower & "," & Var.mFormat & ")"
            ET.IsAffiche = True
        Else
            ET.MacroTexte = "&" & Var.Nom.ToLower
            ET.IsAffiche = True
        End If
        ' L'ajoute à la galerie d'etiquettes
        Me.Add(Me.GetFreeID, ET)
    End Sub
    ''' <summary>
    ''' Supprime l'élément de la collection par l'intermédiaire de
    ''' son nom.
    ''' </summary>
    ''' <param name="Cle">Nom de l'élement à supprimmer</param>
    Public Overloads Sub Remove(ByVal Cle As String)
        ' Supprime l'élément ayant la Cle Cle
        If Dictionary.Contains(Cle.ToUpper) = True Then
            ' Removing a label does not strip it from the layer's objects; ClearEtiquettesCouche
            ' does that.
            If Me.oC IsNot Nothing Then
                Dim PE As IEtiquettes
                PE = Me.Item(Cle)
                If Me.oC.ListeBMP.Contains(PE.ID) Then Me.oC.ListeBMP.Remove(PE.ID)
            End If
            ' supprime l'élément
            Dictionary.Remove(Cle.ToUpper)
        End If
    End Sub
    ''' <summary>
    ''' Supprime l'élément de la collection par l'intermédiaire de
    ''' son nom.
    ''' (Suppression simple, de devrait pas être appelée directement)
    ''' </summary>
    ''' <param name="Cle">Nom de l'élement à supprimmer</param>
    Public Overloads Sub RemoveSimple(ByVal Cle As String)
        ' Supprime l'élément ayant la Cle Cle
        If Dictionary.Contains(Cle.ToUpper) = True Then
            ' Skips the ListeBMP cleanup that Remove performs.
            Dictionary.Remove(Cle.ToUpper) ' supprime l'élément
        End If
    End Sub
    ''' <summary>
    ''' Supprime les étiquettes de l'élément de nom Cle
    ''' sur les objets de la couche parente.
    ''' </summary>
    ''' <param name="Cle">Nom de l'élement</param>
    Public Overloads Sub ClearEtiquettesCouche(ByVal Cle As String)
        If Dictionary.Contains(Cle.ToUpper) = True Then
            Dim PE As IEtiquettes
            PE = Me.Item(Cle)
            Dim mC As Divers.IEtiquettable
            mC = PE.ParentObjet
            If mC IsNot Nothing Then
                ' supprime les etiquettes
                For I As Integer = 0 To mC.CountEtiquette - 1
                    mC.RemoveEtiquette(Cle, I)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ajoute l'étiquette de nom Cle
    ''' aux objets de la couche parente.
    ''' </summary>
    ''' <param name="Cle">Nom de l'élement</param>
    Public Overloads Sub AddEtiquettesCouche(ByVal Cle As String)
        If Dictionary.Contains(Cle.ToUpper) = True Then
            Dim PE As IEtiquettes
            PE = Me.Item(Cle)
            Dim mC As Divers.IEtiquettable
            mC = PE.ParentObjet
            If mC IsNot Nothing Then
                ' ajoute les etiquettes
                For I As Integer = 0 To mC.CountEtiquette - 1
                    mC.AddEtiquette(PE, I)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Attribue l'objet parent aux étiquettes, 
    ''' contenues dans la collection.
    ''' </summary>
    Public Sub GetParentObjetFrom(ByVal Cs As MyCartes, ByVal IsItem As Boolean)
        ' Positionne la carte parente
        SetParentCarte(Cs)
        ' SetParentCarte runs first so each label has oCartes and can resolve its parent by name
        ' before the type tests. Labels whose parent is Nothing match no branch.
        For Each kvp As DictionaryEntry In Me.Dictionary
            Dim ET As IEtiquettes = kvp.Value

            ' C'est une carte
            If TypeOf (ET.ParentObjet) Is MyCartes Then
                ET.ParentObjet = Cs
                ' IsItem False means this collection belongs to the map or a layer. Each item's
                ' own labels are then reattached with IsItem True, which stops the recursion.
                If Not IsItem Then
                    For I As Integer = 0 To Cs.Count - 1
                        Dim X As Base.MyCarte = Cs(I)
                        X.mEtiquettes.GetParentObjetFrom(Cs, True)
                    Next
                End If
            ElseIf TypeOf (ET.ParentObjet) Is MyPolygones Then
                'Polygones
                For Each kvp2 As DictionaryEntry In Cs.mPolygones
                    Dim PS As MyPolygones = kvp2.Value
                    If ET.NomCoucheParent = PS.NomCouche Then
                        ET.ParentObjet = PS
                    End If
                    ' Items of every layer of this kind are processed, not only those of the
                    ' matching layer.
                    If Not IsItem Then
                        For I As Integer = 0 To PS.Count - 1
                            Dim X As MyPolygone = PS(I)
                            X.mEtiquettes.GetParentObjetFrom(Cs, True)
                        Next
                    End If

                Next
            ElseIf TypeOf (ET.ParentObjet) Is Couches.Points.MyVilles Then
                For Each kvp2 As DictionaryEntry In Cs.mVilles
                    Dim PS As Couches.Points.MyVilles = kvp2.Value
                    If ET.NomCoucheParent = PS.NomCouche Then
                        ET.ParentObjet = PS
                    End If
                    If Not IsItem Then
                        For I As Integer = 0 To PS.Count - 1
                            Dim X As Couches.Points.MyVille = PS(I)
                            X.mEtiquettes.GetParentObjetFrom(Cs, True)
                        Next
                    End If
                Next
            ElseIf TypeOf (ET.ParentObjet) Is Couches.Reseaux.MyReseaux Then
                For Each kvp2 As DictionaryEntry In Cs.mReseaux
                    Dim PS As Couches.Reseaux.MyReseaux = kvp2.Value
                    If ET.NomCoucheParent = PS.NomCouche Then
                        ET.ParentObjet = PS
                    End If
                    If Not IsItem Then
                        For I As Integer = 0 To PS.Count - 1
                            Dim X As Couches.Reseaux.MyReseau = PS(I)
                            X.mEtiquettes.GetParentObjetFrom(Cs, True)
                        Next
                    End If
                Next
            ElseIf TypeOf (ET.ParentObjet) Is Cercles.MyCercles Then
                For Each kvp2 As DictionaryEntry In Cs.mCercles
                    Dim PS As Couches.Cercles.MyCercles = kvp2.Value
                    If ET.NomCoucheParent = PS.NomCouche Then
                        ET.ParentObjet = PS
                    End If
                    If Not IsItem Then
                        For I As Integer = 0 To PS.Count - 1
                            Dim X As Couches.Cercles.MyCercle = PS(I)
                            X.mEtiquettes.GetParentObjetFrom(Cs, True)
                        Next
                    End If
                Next
            ElseIf TypeOf (ET.ParentObjet) Is Flux.MyFlux Then
                For Each kvp2 As DictionaryEntry In Cs.mFlux
                    Dim PS As Flux.MyFlux = kvp2.Value
                    If ET.NomCoucheParent = PS.NomCouche Then
                        ET.ParentObjet = PS
                    End If
                    If Not IsItem Then
                        For I As Integer = 0 To PS.Count - 1
                            Dim X As Flux.MyFlu = PS(I)
                            X.mEtiquettes.GetParentObjetFrom(Cs, True)
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Attribue la carte parente
    ''' </summary>
    Public Sub SetParentCarte(ByVal Cs As MyCartes)
        Me.oC = Cs
        For Each kvp As DictionaryEntry In Me.Dictionary
            Dim ET As IEtiquettes = kvp.Value
            ET.oCartes = Cs
        Next
    End Sub
    ''' <summary>
    ''' Indique si la cle K existe
    ''' </summary>
    ''' <param name="Cle">Le nom de la couche</param>
    Public Function CleExiste(ByVal Cle As String) As Boolean
        ' Vérifie si la clé K existe
        If Cle = Nothing Then Return False
        ' In VB a string equals Nothing when it is empty too, so "" also returns False.
        Return Me.Dictionary.Contains(Cle.ToUpper)
    End Function
    ''' <summary>
    ''' Retourne une nouvelle étiquette selon le type de l'objet parent
    ''' </summary>
    Public Shared Function GetNewEtiquettes(ByVal IA As IEtiquettable) As IEtiquettes
        ' A Nothing parent gives a plain MyEtiquette, and an unknown parent type gives Nothing.
        If IA Is Nothing Then Return New MyEtiquette
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Dim MET As New MyCarteEtiquette
                MET.ParentObjet = IA
                ' Set after ParentObjet, because the map setter clears the name.
                MET.NomCoucheParent = IA.NomCouche
                Return MET
            Case Fonctions.TypeDeParent.Cercle
                Dim MET As New Cercles.MyCercleEtiquette
                MET.ParentObjet = IA
                Return MET
            Case Fonctions.TypeDeParent.Flux
                Dim MET As New Flux.MyFluxEtiquette
                MET.ParentObjet = IA
                Return MET
            Case Fonctions.TypeDeParent.Point
                Dim MET As New Couches.Points.MyVilleEtiquette
                MET.ParentObjet = IA
                Return MET
            Case Fonctions.TypeDeParent.Polygone
                Dim MET As New Couches.Polygones.MyPolygoneEtiquette
                MET.ParentObjet = IA
                Return MET
            Case Fonctions.TypeDeParent.Reseau
                Dim MET As New Couches.Reseaux.MyReseauxEtiquette
                MET.ParentObjet = IA
                Return MET
        End Select
        Return Nothing
    End Function
#End Region
#Region "Id"
    ''' <summary>
    ''' Returns the lowest free number from 1. For example, with "ETIQUETTES 1" and "ETIQUETTES 3"
    ''' present it returns "ETIQUETTES 2".
    ''' </summary>
    Public Function GetFreeID() As String
        Dim NewK As String = "ETIQUETTES "
        Dim I As Integer = 1
        While CleExiste(NewK & I.ToString)
            I += 1
        End While
        Return NewK & I.ToString
    End Function
#End Region
#Region "Style"
    ''' <summary>
    ''' Définit les propriétés graphiques par défaut
    ''' </summary>
    Public Function SetProprietes(ByVal Cs As MyCartes) As Boolean
        ' Positionne la carte parente
        SetParentCarte(Cs)

        ' The labels must know the map before the dialog reads them.
        Using FE As New DessinEtiquettes(Cs, Me)
            If FE.ShowDialog = DialogResult.OK Then Return True
        End Using
        Return False
    End Function
    ''' <summary>
    ''' Définit les propriétés graphiques par défaut
    ''' </summary>
    Public Function SetProprietesCouche(ByVal mCarte As MyCartes, ByVal ID As String) As Boolean
        ' The key is not upper-cased here, so ID must match the stored upper-case key.
        If Dictionary.Contains(ID) Then
            Dim FL As New DessinCoucheEtiquettes(mCarte, Me.Item(ID))
            If FL.ShowDialog = DialogResult.OK Then
                'Type parent différent
                If Me.Item(ID).ParentObjet.TypeParent <> FL.mEtiquette.ParentObjet.TypeParent Then
                End If
                ' Properties are copied back only when the dialog ends with OK.
                Me.Item(ID).GetProprietesFrom(FL.mEtiquette)
                FL.Dispose()
                Return True

            End If
            FL.Dispose()
        End If
        Return False
    End Function
    ''' <summary>
    ''' Applique les propriétés de Ps
    ''' </summary>
    ''' <param name="Ps">Ps : contient le style à appliquer</param>
    Public Sub SetStyle(ByVal Ps As MyEtiquettes)
        ' Only labels whose key exists in both collections are updated. The label's parent must
        ' resolve for the refresh to run.
        For Each kvp As DictionaryEntry In Ps
            Dim ET As IEtiquettes = Me.Item(kvp.Key)

            If ET IsNot Nothing Then

                Dim SP As IEtiquettes = kvp.Value
                ET.GetProprietesFrom(SP)
                If ET.ParentObjet IsNot Nothing Then ET.ParentObjet.ChangeProprietesItemsEtiquettes(ET.ID)
            End If
        Next
    End Sub
#End Region
#Region "Clone"

    ''' <summary>
    ''' Clone l'objet (nouvelle instance)
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' Création d'une instance temporaire
        Dim _New As New MyEtiquettes
        ' The map reference is shared and each label is cloned.
        _New.oC = Me.oC
        ' Boucle sur tous les éléments de la collection
        ' Clone les éléments 
        For Each kvp As DictionaryEntry In Me
            Dim ET As MyEtiquette = kvp.Value
            ' Adding directly keeps the keys as they are and skips Add, so IDs are not rewritten
            ' and nothing is pushed to layer objects. Every entry must be a MyEtiquette.
            _New.Dictionary.Add(kvp.Key, ET.Clone)
        Next
        ' Retourne la nouvelle collection
        Return _New
    End Function

#End Region
End Class
End Namespace
