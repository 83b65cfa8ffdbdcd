' Defines a discretisable tool that chooses which variable of a layer serves as its identifier and
' emits a COUCHEMSH procedure containing a SetID statement. It links to one Discretisable
' background by key (IOFond), to Selectionnable outputs by key, to map-item tools by object
' reference and to one legend by key. SetLienIN and SetLienOUT fill these links, and RemoveLienIn
' and RemoveLienOut empty them. SetProprietes picks mID from the background's variables. The tool
' is valid only when that variable exists in a background that has an active background with an
' msh file. GenereSyntaxe writes the background's code, then the procedure with Select, SetID, the
' selectables and the legend, then each map item's code after Finproc.
Imports Selrazo.Projet.Formes
Imports Selrazo.Projet.Outils.MyOutilCarteItem
Imports Mysld = Selrazo.Carte.Fonctions
Imports SelrazoInterfaces = Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Interfaces
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Selrazo.Parseur

Namespace Outils
''' <summary>
''' Déclare la variable identifiant de la couche
''' </summary>
<Serializable()> Public Class MyOutilSetID
    Inherits MyOutilFactory
    Implements SelrazoInterfaces.IDiscretisable
#Region "Declarations"
    Public Overrides Property Cle() As String
        Get
            Return MyBase.Cle
        End Get
        Set(ByVal Value As String)
            MyBase.Cle = Value
        End Set
    End Property
    Private mID As String 'Identificateur de la zone de saisie de la variable sélectionnée

    ''' <summary>Tableau array list des Objets carte</summary>
    Private mArrayCarteItems As New ArrayList
    ''' <summary>Clé pour le fond de carte</summary>
    Private IOFond As String
    ''' <summary>Tableau array list des clés des Objets sélectionnables</summary>
    Private mArraySelectionnable As New ArrayList
    ''' <summary>
    ''' Le fond de carte associé à ce CarteItem.
    ''' </summary>
    Private IsFondDeCarte As Boolean = True
#End Region
#Region "Constructeurs"
    ''' <summary>
    ''' Putting the tool in the Discretisable group lets a Selection tool or another SetID tool
    ''' accept it as a background input.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.SetID
        Label = "Clé"
        FichierIcon = "Identifiants.mis"
        Groupe = Declarations.GroupeOutil.Discretisable
    End Sub
#End Region
#Region "PROPRIETES"
    ''' <summary>
    ''' Holds the linked map-item tool objects themselves, not their keys. Assigning a new list
    ''' replaces the one that SetLienIN, the removal methods and GenereSyntaxe work on.
    ''' </summary>
    Public Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
        Get
            Return mArrayCarteItems
        End Get
        Set(ByVal Value As ArrayList)
            mArrayCarteItems = Value
        End Set
    End Property
#Region "Fonctions privées"
    Private Function GetIOFond() As Interfaces.IDiscretisable
        ' DirectCast throws if the keyed tool is not an IDiscretisable. Every caller first checks
        ' that IOFond exists in Parent, directly or through IsValide.
        Return DirectCast(Parent(IOFond), Interfaces.IDiscretisable)
    End Function
    ''' <summary>Retourne l'objet sélectionnable par la clé Cle. Utilisé pour la génération du code msh</summary>
    ''' <param name="Cle">Clé de l'objet sélectionnable</param>
    Private Function GetIOout(Cle As String) As Interfaces.ISelectionnable
        Return DirectCast(Parent(Cle), Interfaces.ISelectionnable)
    End Function
    ''' <summary>Retourne l'objet ICarteItem associé par la clé Cle. Utilisé pour la génération du code msh</summary>
    ''' <param name="Cle">Clé de l'objet carte associé</param>
    Private Function GetIOCarteItem(Cle As String) As Interfaces.ICarteItem
        ' Called with the Cle of each stored map-item tool, so the object is fetched again from
        ' Parent rather than taken from the list.
        Return DirectCast(Parent(Cle), Interfaces.ICarteItem)
    End Function
    ''' <summary>
    ''' This is the key of the linked legend. An empty key, or one not found in Parent, means no
    ''' legend, and GenereSyntaxe and the link methods test for this with CleExiste.
    ''' </summary>
    Private IOLegende As String = ""
    ''' <summary>Retourne l'objet legende associé par la clé "Cle". Utilisé pour la génération du code msh</summary>
    Private Function GetIOLegende() As Interfaces.ILegende
        Return DirectCast(Parent(IOLegende), Interfaces.ILegende)
    End Function
#End Region
    Public Overrides Sub SetProprietes()
        ' The dialog needs the background's variable list. Without a linked background or its
        ' variables, nothing happens.
        If Parent.CleExiste(IOFond) AndAlso GetIOFond.Variables IsNot Nothing Then
            Dim Choix As New Formes.Variables.ChoixID(GetIOFond.Variables)
            Choix.TID.Text = mID
            If Choix.ShowDialog() = DialogResult.OK Then
                ' A typed name that is not a variable of the background clears mID, which makes
                ' IsValide false. Cancelling leaves mID as it was.
                If GetIOFond.Variables.VariableExiste(Choix.TID.Text) Then
                    mID = Choix.TID.Text
                Else
                    mID = ""
                End If
            End If
            ' The label follows the chosen identifier. When mID ends up empty, the previous label
            ' stays.
            If mID <> "" Then Label = mID

        End If
    End Sub

#Region "Générateur de Code"
    ''' <summary>
    ''' Génère la syntaxe de l'outil
    ''' </summary>
    Function GenereSyntaxe() As String
        If IsValide() Then
            Dim S As String = ""
            Dim C As Integer
            Dim IOCarteItem As Interfaces.ICarteItem
            'Selection de la couche
            S += Parent(IOFond).GetSyntaxe
            ' The output order is: background code, then Proc COUCHEMSH with NoRedraw, Select,
            ' SetID, the selectables' code and the legend's code, then Finproc, then each map
            ' item's code outside the procedure.
            S += "Proc COUCHEMSH ;" & vbCrLf
            S += "  NoRedraw ;" & vbCrLf
            ' For a non-Carte parent type, the line becomes Select followed by the enum member
            ' name and the quoted layer name, for example  Select T = "Communes" ;.
            Select Case GetIOFond.DicoFond.ActiveFond.TP
                Case Mysld.TypeDeParent.Carte
                    S += "  Select Carte ;" & vbCrLf
                Case Else
                    S += "  Select " & GetIOFond.DicoFond.ActiveFond.TP.ToString & " = """ & GetIOFond.DicoFond.ActiveFond.NomCouche & """ ;" & vbCrLf
            End Select
            ' mID is written as-is, so with mID = CODE the line reads  SetID Var = CODE ;.
            ' IsValide has already checked that it names a variable of the background.
            S += "  SetID Var = " & mID & " ;" & vbCrLf
            ' No Where clause is written here, and the loop simply does nothing when no selectable
            ' is linked.
            For C = 0 To mArraySelectionnable.Count - 1
                If Parent.CleExiste(mArraySelectionnable(C)) Then
                    S += GetIOout(mArraySelectionnable(C)).GenereSyntaxe
                End If
            Next
            ' The legend's code goes inside the procedure, after the selectables.
            If Parent.CleExiste(IOLegende) Then S += GetIOLegende.GetSyntaxe
            S += "Finproc ;" & vbCrLf & vbCrLf
            ' The map items' code follows Finproc. Each item is looked up in Parent by its Cle
            ' before its GetSyntaxe is called.
            For C = 0 To mArrayCarteItems.Count - 1
                IOCarteItem = GetIOCarteItem(DirectCast(mArrayCarteItems(C), SelrazoInterfaces.IOutil).Cle)
                S += IOCarteItem.GetSyntaxe
            Next
            Return S
        Else
            Return ""
        End If
    End Function
#End Region
    Public Overrides Function HasSyntaxe() As Boolean
        If IsValide() Then Return True Else Return False
    End Function
    Public Overrides Function IsValide() As Boolean
        ' AndAlso evaluates the conditions left to right, so each later test runs only when the
        ' earlier links exist. For example, an mID absent from the background's variables makes
        ' the tool invalid, and GenereSyntaxe then returns an empty string.
        If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing AndAlso GetIOFond.DicoFond.ActiveFond.FichierMSH <> "" AndAlso mID <> "" AndAlso GetIOFond.Variables IsNot Nothing AndAlso GetIOFond.Variables.VariableExiste(mID) Then Return True Else Return False
    End Function
    Public Overrides Sub CatchException()
        ' Throws for the first failing condition, following the order of the IsValide tests, so
        ' the message names the missing link, file or variable.
        If Not Parent.CleExiste(IOFond) Then Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet", Me)
        If GetIOFond.DicoFond.ActiveFond Is Nothing Then Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet", Me)
        If GetIOFond.DicoFond.ActiveFond.FichierMSH = "" Then Throw New MyTransformerException("Le fichier msh du fond de carte de la source de données n'est pas défini.", Me)
        If GetIOFond.Variables Is Nothing Then Throw New MyTransformerException("Le fichier selrazo du fond de carte n'est pas défini.", Me)
        If Not GetIOFond.Variables.VariableExiste(mID) Then Throw New MyTransformerException("La variable " & mID & " n'appartient pas à la source de données.", Me)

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
        ' A background is accepted only while none is linked. A second Discretisable input returns
        ' False even when Affecte is False.
        If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
            If Not Parent.CleExiste(IOFond) Then
                If Affecte Then
                    IOFond = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                Return True
            Else
                Return False
            End If
        ElseIf IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso Not mArrayCarteItems.Contains(IO) Then
            If Affecte Then
                mArrayCarteItems.Add(IO)
            End If
            Return True
        ElseIf IO.Groupe = Declarations.GroupeOutil.LegendeCouche AndAlso Not Parent.CleExiste(IOLegende) Then
            If Affecte Then
                IOLegende = IO.Cle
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
        ' A selectable output is recorded by key, and a duplicate key is refused. A Discretisable
        ' output is accepted but not stored.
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
        ' Each group is handled independently. The background key is cleared only when it matches
        ' the removed tool, while the legend key is cleared for any legend-group tool as long as a
        ' legend key still resolves.
        If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
            MyBase.RemoveLienIn(IO)
            If IOFond = IO.Cle Then IOFond = ""
        End If
        If IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso mArrayCarteItems.Contains(IO) Then
            MyBase.RemoveLienIn(IO)
            mArrayCarteItems.Remove(IO)
        End If
        If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso mArraySelectionnable.Contains(IO.Cle) Then
            MyBase.RemoveLienIn(IO)
            mArraySelectionnable.Remove(IO.Cle)
        End If
        If IO.Groupe = Declarations.GroupeOutil.LegendeCouche AndAlso Parent.CleExiste(IOLegende) Then
            MyBase.RemoveLienIn(IO)
            IOLegende = ""
        End If
    End Sub
    Friend Overrides Sub RemoveLienOut(IO As Interfaces.IOutil)
        ' Mirrors RemoveLienIn on the output side, calling MyBase.RemoveLienOut for each group
        ' that matches.
        If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
            MyBase.RemoveLienOut(IO)
            If IOFond = IO.Cle Then IOFond = ""
        End If
        If IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso mArrayCarteItems.Contains(IO) Then
            MyBase.RemoveLienOut(IO)
            mArrayCarteItems.Remove(IO)
        End If
        If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso mArraySelectionnable.Contains(IO.Cle) Then
            MyBase.RemoveLienOut(IO)
            mArraySelectionnable.Remove(IO.Cle)
        End If
        If IO.Groupe = Declarations.GroupeOutil.LegendeCouche AndAlso Parent.CleExiste(IOLegende) Then
            MyBase.RemoveLienOut(IO)
            IOLegende = ""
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
            ' Delegates to the background's FichierMSH, and returns Nothing when no background key
            ' resolves.
            If Parent.CleExiste(IOFond) Then Return GetIOFond.FichierMSH Else Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
        ' The flag is set before generating. While it stays true, later calls return an empty
        ' string, so the procedure and the map items' code are written only once.
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        Else
            Return ""
        End If
    End Function

    Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
        Get
            ' Reading this property writes mID into the active background's Identifiant before
            ' returning it, so later reads of the background's Identifiant give this tool's
            ' identifier. It requires IsValide, which implies a non-empty mID that exists among
            ' the variables.
            If IsValide() AndAlso Parent.CleExiste(IOFond) Then
                GetIOFond.DicoFond.ActiveFond.Identifiant = mID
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
                ' Unlike TP and Variables, the layer name is returned only when the whole tool is
                ' valid.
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
            ' Only a linked background is required here, not full validity. Nothing converts to
            ' the enum's zero value.
            If Parent.CleExiste(IOFond) Then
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
            ' Only a linked background is required, which lets IsValide and SetProprietes check
            ' mID against this list before mID is valid.
            If Parent.CleExiste(IOFond) Then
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
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Field initializers run after the base call. Fields missing from the stored data, or
        ' unreadable, keep their initial values, because the exception is swallowed.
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
    ''' <summary>
    ''' The clone shares the parent and the key; its lists, links and background dictionary are
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim n As New MyOutilSetID
        n.mID = mID
        ' The copy is shallow: the clone gets its own list, but it holds the same map-item tool
        ' objects as the original.
        n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
        n.IOFond = IOFond
        n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
        n.IsFondDeCarte = IsFondDeCarte
        n.IOLegende = IOLegende
        Return CopieVers(n)
    End Function

End Class
End Namespace
