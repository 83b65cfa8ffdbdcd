' Defines a discretisable tool that selects the objects of one map layer and wraps them in a
' COUCHEMSH procedure. It takes a single Discretisable input, stored by key in IOFond, which
' supplies the active background and its variables, layer name and parent type. It stores
' Selectionnable outputs by key in mArraySelectionnable. SetProprietes edits the Where filter
' through a dialog, and GenereSyntaxe writes the background's code, then the procedure with
' Select, the optional Where and each selectable's code. The tool is valid only when the linked
' background has an active background, and GetSyntaxe returns the code only while
' IsCodeAlreadySent is still false.
Imports Selrazo.Projet.Formes
Imports Selrazo.Parseur
Imports Mysld = Selrazo.Carte.Fonctions
Imports Selrazo.Utilities
Namespace Outils
''' <summary>
''' Sélection
''' </summary>
<Serializable()> Public Class MyOutilSelection
    Inherits MyOutilFactory
    Implements Interfaces.IDiscretisable
#Region "Declarations"
    ''' <summary>Clé pour le fond de carte</summary>
    Private IOFond As String = ""
    ''' <summary>Tableau array list des clés des Objets sélectionnables</summary>
    Private mArraySelectionnable As New ArrayList
#End Region
#Region "Constructeurs"
    ''' <summary>
    ''' Putting the tool in the Discretisable group means a tool whose SetLienIN accepts
    ''' Discretisable inputs, such as this one or SetID, can take it as its background source.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.Selection
        Label = "Selection"
        FichierIcon = "FiltreCarte.mis"
        Groupe = Declarations.GroupeOutil.Discretisable
    End Sub

    ''' <summary>
    ''' The selection dialog lists the layers of the linked background and builds the Where filter;
    ''' the filter is kept on OK.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        ' The dialog reads the active background's variables, so without a linked background and
        ' an active background the method does nothing.
        If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing Then
            Dim F As New Formes.Selection(Parent, GetIOFond.DicoFond, GetIOFond.DicoFond.ActiveFond.Variables)
            F.Syntaxe.Text = mFiltre
            ' The filter is replaced only on OK. Cancelling keeps the previous text, and the
            ' dialog is closed in both cases.
            If F.ShowDialog = DialogResult.OK Then mFiltre = F.Syntaxe.Text
            F.Close()
        End If
    End Sub
#End Region
    Public Overrides Property Cle() As String
        Get
            Return MyBase.Cle
        End Get
        Set(ByVal Value As String)
            MyBase.Cle = Value
        End Set
    End Property
    ''' <summary>Filtre sur le contenu de la couche dans la base de données</summary>
    Private mFiltre As String = "" 'Filtre appliqué sur la couche
    ''' <summary>
    ''' This is the raw text placed after Where in the generated code. An empty string means no
    ''' Where clause is written.
    ''' </summary>
    Public Property Filtre() As String
        Get
            Return mFiltre
        End Get
        Set(ByVal Value As String)
            mFiltre = Value
        End Set
    End Property
#Region "PROPRIETES"
#Region "Fonctions privées"
    ''' <summary>
    ''' IOFond is empty or stale when no background is linked. Each caller here first checks
    ''' Parent.CleExiste(IOFond), directly or through IsValide, before using this lookup.
    ''' </summary>
    Private Function GetIOFond() As Interfaces.IDiscretisable
        Return Parent(IOFond)
    End Function
    ''' <summary>Retourne l'objet sélectionnable par la clé Cle. Utilisé pour la génération du code msh</summary>
    ''' <param name="Cle">Clé de l'objet sélectionnable</param>
    Private Function GetIOout(Cle As String) As Interfaces.ISelectionnable
        ' The keys come from mArraySelectionnable. GenereSyntaxe checks that each key still exists
        ' in Parent before calling this.
        Return Parent(Cle)
    End Function
#End Region
#Region "Générateur de Code"
    ''' <summary>
    ''' Génère la syntaxe de l'outil
    ''' </summary>
    Function GenereSyntaxe() As String
        ' An invalid tool contributes an empty string rather than a partial procedure.
        If IsValide() Then
            Dim S As String = ""
            Dim C As Integer
            'Selection de la couche
            S += GetIOFond().GetSyntaxe
            ' The background's code comes first, so the output reads: background code, Proc
            ' COUCHEMSH, NoRedraw, Select, optional Where, the selectables' code, Finproc.
            S += "Proc COUCHEMSH ;" & vbCrLf
            S += "  NoRedraw ;" & vbCrLf
            ' TP.ToString writes the enum member name. For example, a layer named Communes under a
            ' non-Carte type T yields the line  Select T = "Communes" ;.
            Select Case TP
                Case Mysld.TypeDeParent.Carte
                    S += "  Select Carte ;" & vbCrLf
                Case Else
                    S += "  Select " & TP.ToString & " = """ & Me.NomCouche & """ ;" & vbCrLf
            End Select
            ' The Where clause and the selectables' code are written only when at least one
            ' selectable is linked. A filter with no outputs therefore yields a procedure holding
            ' just NoRedraw and Select.
            If mArraySelectionnable.Count > 0 Then
                If mFiltre <> "" Then S += "  Where " & Me.mFiltre & " ;" & vbCrLf
                For C = 0 To mArraySelectionnable.Count - 1
                    ' Keys of tools no longer present in Parent are skipped without error.
                    If Parent.CleExiste(mArraySelectionnable(C)) Then S += GetIOout(mArraySelectionnable(C)).GenereSyntaxe
                Next
            End If
            ' Finproc is followed by an extra blank line, which separates this procedure from
            ' whatever code comes next.
            S += "Finproc ;" & vbCrLf & vbCrLf
            Return S
        Else
            Return ""
        End If
    End Function
#End Region
    Public Overrides Function HasSyntaxe() As Boolean
        ' Mirrors IsValide, so the tool reports syntax exactly when GenereSyntaxe would produce a
        ' non-empty result.
        If IsValide() Then Return True Else Return False
    End Function
    Public Overrides Function IsValide() As Boolean
        ' A linked background without an active background counts as invalid. That also makes
        ' Identifiant, NomCouche, TP and Variables return Nothing.
        If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing Then Return True Else Return False
    End Function
    Public Overrides Sub CatchException()
        ' Tests the same two conditions as IsValide, in the same order, and throws for the first
        ' one that fails, so the message names the missing piece.
        If Not Parent.CleExiste(IOFond) Then Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
        If GetIOFond.DicoFond.ActiveFond Is Nothing Then Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
    End Sub
#End Region
#Region "Métodes Privées"
    ''' <summary>
    ''' Créer un lien entre deux outils.
    ''' </summary>
    ''' <param name="IO">Objet d'entrée</param>
    ''' <param name="Affecte">Paramètre de test si vrai affecte sinon fonction de test</param>
    ''' <returns>True or False</returns>
    Friend Overrides Function SetLienIN(IO As Interfaces.IOutil, Affecte As Boolean) As Boolean
        ' Accepts only a Discretisable input, and only while no background is linked. With Affecte
        ' False it just reports whether the link would be accepted and changes nothing. For
        ' example, offering a second background while IOFond still resolves returns False.
        If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Not Parent.CleExiste(IOFond) Then
            If Affecte Then
                IOFond = IO.Cle
                MyBase.SetLienIN(IO, True)
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Créer un lien entre deux outils.
    ''' </summary>
    ''' <param name="IO">Objet de sortie</param>
    ''' <param name="Affecte">Paramètre de test si vrai affecte sinon fonction de test</param>
    ''' <returns>True or False</returns>
    Friend Overrides Function SetLienOUT(IO As Interfaces.IOutil, Affecte As Boolean) As Boolean
        ' A selectable output is recorded by key, and a key already in the list is refused. A
        ' Discretisable output is accepted but not stored, so chaining to another discretisable
        ' tool leaves this tool's state unchanged.
        If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso Not mArraySelectionnable.Contains(IO.Cle) Then
            If Affecte Then
                mArraySelectionnable.Add(IO.Cle)
                MyBase.SetLienOUT(IO, True)
            End If
            Return True
        ElseIf IO.Groupe = Declarations.GroupeOutil.Discretisable Then
            Return True
        Else
            Return False
        End If
    End Function
    Friend Overrides Sub RemoveLienIn(IO As Interfaces.IOutil)
        ' Each group is tested separately. IOFond is cleared only when the removed tool's key
        ' equals it, so removing some other discretisable tool keeps the background link.
        If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
            MyBase.RemoveLienIn(IO)
            If IOFond = IO.Cle Then IOFond = ""
        End If
        If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso mArraySelectionnable.Contains(IO.Cle) Then
            MyBase.RemoveLienIn(IO)
            mArraySelectionnable.Remove(IO.Cle)
        End If
    End Sub
    Friend Overrides Sub RemoveLienOut(IO As Interfaces.IOutil)
        ' Mirrors RemoveLienIn on the output side, calling MyBase.RemoveLienOut for each group
        ' that matches.
        If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
            MyBase.RemoveLienOut(IO)
            If IOFond = IO.Cle Then IOFond = ""
        End If
        If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso mArraySelectionnable.Contains(IO.Cle) Then
            MyBase.RemoveLienOut(IO)
            mArraySelectionnable.Remove(IO.Cle)
        End If
    End Sub
#End Region
#Region "Interface IDiscretisable"
    Public Overrides Property DicoFond() As Dico.MyDicoFonds
        Get
            Return MyBase.DicoFond
        End Get
        Set(ByVal Value As Dico.MyDicoFonds)
            MyBase.DicoFond = Value
        End Set
    End Property

    Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
        Get
            ' Delegates to the background's own FichierMSH, and returns Nothing when no background
            ' key resolves.
            If Parent.CleExiste(IOFond) Then Return GetIOFond.FichierMSH Else Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
        ' The flag is set before generating. While it stays true, later calls return an empty
        ' string, so this procedure appears only once in the output.
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        Else
            Return ""
        End If
    End Function

    Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
        Get
            If IsValide() Then
                ' The identifier is read straight from the active background, because this tool
                ' keeps no identifier of its own.
                Return GetIOFond.DicoFond.ActiveFond.Identifiant
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
        Get
            If IsValide() Then
                Return GetIOFond.DicoFond.ActiveFond.NomCouche
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property TP() As Mysld.TypeDeParent Implements Interfaces.IDiscretisable.TP
        Get
            ' When the tool is invalid, Nothing converts to the enum's zero value rather than to a
            ' null.
            If IsValide() Then
                Return GetIOFond.DicoFond.ActiveFond.TP
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Mysld.TypeDeParent)

        End Set
    End Property

    Public Property Variables() As MyVariables Implements Interfaces.IDiscretisable.Variables
        Get
            If IsValide() Then
                Return GetIOFond.DicoFond.ActiveFond.Variables
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As MyVariables)

        End Set
    End Property
#End Region
#Region "Sauvegarde"
    ''' <summary>
    ''' Deserialization
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Field initializers run after the base call. Any field missing from the stored data, or
        ' whose value cannot be read, therefore keeps its initial value, because the exception is
        ' swallowed.
        MyBase.New(info, context)
        Dim Membres As ArrayList
        Dim LeType As Type = Me.GetType
        ' GetObjectData uses the same GetMembres list, so field names serve as matching keys
        ' between saving and loading.
        Membres = Config.Serialisation.MySerialiseur.GetMembres(LeType)
        For Each DField As System.Reflection.FieldInfo In Membres
            Try
                DField.SetValue(Me, info.GetValue(DField.Name, DField.FieldType))
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Serialization
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        Dim Membres As ArrayList
        Dim LeType As Type = Me.GetType
        Membres = Config.Serialisation.MySerialiseur.GetMembres(LeType)
        For Each DField As System.Reflection.FieldInfo In Membres
            ' Each field is stored under its own name, which is exactly what the deserialization
            ' constructor looks up.
            info.AddValue(DField.Name, DField.GetValue(Me))
        Next
    End Sub

#End Region
    Public Overloads Property TableauCarteItems As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
        Get
            ' Always Nothing, because this tool holds no map-item list.
            Return Nothing
        End Get
        Set(ByVal value As ArrayList)
        End Set
    End Property
    ''' <summary>
    ''' The clone shares the parent and the key; its lists, links and background dictionary are
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim n As New MyOutilSelection
        n.IOFond = IOFond
        ' The ArrayList copy is shallow: the clone gets its own list, so links added or removed
        ' later don't affect the original, but it holds the same key strings. The result of
        ' CopieVers(n) is returned.
        n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
        n.mFiltre = mFiltre
        Return CopieVers(n)
    End Function

End Class
End Namespace
