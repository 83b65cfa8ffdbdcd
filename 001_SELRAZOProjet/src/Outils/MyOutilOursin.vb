' Defines three map-building tools that each take part in a graph of linked tools held by a
' parent. MyOutilOursin takes one linked data table and one linked background, and writes an
' OURSINS block that draws lines from an origin identifier to a destination identifier; it also
' passes its data file, variables and background details on to tools linked after it.
' MyOutilPosition only stores a point picked in a dialog. MyOutilTexte reads that point from a
' linked position tool and writes a COUCHEMSH block for a text item. Each tool emits its text
' through GetSyntaxe once per pass, guarded by IsCodeAlreadySent, and saves the fields listed by
' MySerialiseur.GetMembres.
Imports Selrazo.Carte
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Dico

Namespace Outils
''' <summary>
''' Objet de type MyOutilOursin
''' </summary>
''' <remarks>DOM-TOM:Outil d'oursins</remarks>
<Serializable()> _
Public Class MyOutilOursin
    Inherits MyOutilFactory
    Implements IJointurable, Interfaces.IDiscretisable

#Region "Interface"
    ''' <summary>
    ''' Key, in Parent, of the linked Jointurable data source; an empty string means no data source
    ''' is linked yet. SetLienIN sets it and the RemoveLien methods clear it.
    ''' </summary>
    Private IODonnees As String = ""
    ''' <summary>
    ''' Key, in Parent, of the linked Discretisable background. It is set and cleared the same way
    ''' as IODonnees.
    ''' </summary>
    Private IOFond As String = ""

    Public Overrides Property Cle() As String
        Get
            Return MyBase.Cle
        End Get
        Set(ByVal Value As String)
            MyBase.Cle = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the linked tool by key in Parent and returns it as a background. GenereSyntaxe and
    ''' SetProprietes call these lookups only after IsValide or CleExiste has confirmed the key.
    ''' </summary>
    Private Function GetIOFond() As Interfaces.IDiscretisable
        Return Parent.Item(IOFond)
    End Function

    Private Function GetIODonnees() As IJointurable
        Return Parent.Item(IODonnees)
    End Function

    ''' <summary>
    ''' IOOri and IODest are background keys chosen in SetProprietes through DicoFond. They are
    ''' separate from IOFond, so the origin and destination layers can be different backgrounds.
    ''' </summary>
    Private Function GetIOOri() As Interfaces.IDiscretisable
        Return Parent.Item(IOOri)
    End Function

    Private Function GetIODest() As Interfaces.IDiscretisable
        Return Parent.Item(IODest)
    End Function

#End Region

#Region "Membres spécifiques "

#Region "Syntaxe"

    ''' <summary>
    ''' Builds the full command text, or an empty string when IsValide fails. The text is built in a
    ''' fixed order: the upstream background and data text, then a temporary library if one is
    ''' needed, then the OURSINS block, then the command that deletes the temporary library.
    ''' </summary>
    Public Function GenereSyntaxe() As String
        Dim Txt As String = ""

        If IsValide() Then
            ' The upstream text goes first so the background and the table are defined before
            ' OURSINS uses them. Each upstream GetSyntaxe may return an empty string if that tool
            ' has already sent its code.
            Txt &= GetIOFond().GetSyntaxe
            Txt &= GetIODonnees.GetSyntaxe

            Dim Fi As New IO.FileInfo(GetIODonnees.FichierSELRAZO)
            Dim IsTEMP1 As Boolean = False
            Dim Libr As String
            ' The table is named as library.file. If the data file's directory is registered in
            ' mLibs, its registered name is used. Otherwise a library _TEMP1 is declared on that
            ' directory. For example, an unregistered directory holding flux.dbf gives "Table
            ' _TEMP1.flux.dbf".
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Fi.Directory.FullName) Then
                Libr = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(Fi.Directory.FullName)
            Else
                IsTEMP1 = True
                Libr = "_TEMP1"
                ' Ajout code de creation de la librairie temporaire
                Txt &= "Proc LIB ;" & vbCrLf
                Txt &= "  Chem " & Fi.Directory.FullName & " ;" & vbCrLf
                Txt &= "  Nom _TEMP1 ;" & vbCrLf
                Txt &= "Finproc ;" & vbCrLf & vbCrLf
            End If

            AddCode(Txt, "Proc OURSINS ;")
            AddCode(Txt, "  NoRedraw ;")
            AddCode(Txt, "  Table " & Libr & "." & Fi.Name & " ;")

            ' With type Aucun no "= layer" suffix is written, because there is no layer name to
            ' bind the identifier to.
            Select Case GetIOOri.TP
                ' An origin background of type Aucun gives "IDOrigine Var = id Aucun ;". Any other
                ' type adds "= layer" with the origin background's NomCouche.
                Case TypeDeParent.Aucun
                    AddCode(Txt, "  IDOrigine Var = " & mIDOri & " " & GetIOOri.TP.ToString & " ;")
                Case Else
                    AddCode(Txt, "  IDOrigine Var = " & mIDOri & " " & GetIOOri.TP.ToString & " = " & GetIOOri.NomCouche & " ;")
            End Select

            ' The destination identifier follows the same rule as the origin, using the
            ' destination background's type and layer.
            Select Case GetIODest.TP
                Case TypeDeParent.Aucun
                    AddCode(Txt, "  IDDestination Var = " & mIDDest & " " & GetIODest.TP.ToString & " ;")
                Case Else
                    AddCode(Txt, "  IDDestination Var = " & mIDDest & " " & GetIODest.TP.ToString & " = " & GetIODest.NomCouche & " ;")
            End Select

            ' The stored colour is written as the name of its nearest named colour, so a custom
            ' RGB value comes out as the closest name. The width is written as an integer.
            AddCode(Txt, "  Parametres Color = " & Utilities.Dessin.MyColor.GetNearestNamedColor(mColor).Name & " Width = " & mWidth.ToString & " ;")
            ' The flow variable is optional. When it is empty, no IDFlux line is written, and
            ' IsValide does not check that variable.
            If mID <> "" Then
                AddCode(Txt, "  IDFlux " & mID & " ;")
            End If
            AddCode(Txt, "FinProc ;")

            ' _TEMP1 is deleted only if this call declared it. The delete comes after FinProc
            ' because the OURSINS block reads its table through that library.
            If IsTEMP1 Then
                Txt &= "Proc LIB ;" & vbCrLf
                Txt &= "  Nom _TEMP1 ;" & vbCrLf
                Txt &= "  Efface ;" & vbCrLf
                Txt &= "Finproc ;" & vbCrLf & vbCrLf
            End If

        End If

        Return Txt
    End Function

    ''' <summary>
    ''' Builds the whole text just to test whether it is empty. Valid input gives True; otherwise
    ''' the function ends without Return and gives the default False.
    ''' </summary>
    Public Overrides Function HasSyntaxe() As Boolean
        If GenereSyntaxe() <> "" Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks run in this order: data link, data variables, origin identifier, destination
    ''' identifier, optional flow variable, background link, then origin and destination layers. The
    ''' first failure returns False. A missing link returns without a message; every other failure
    ''' posts a message on the data or background tool.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean
        ' Source de Données
        If Not Parent.CleExiste(IODonnees) Then
            Return False
        End If

        If GetIODonnees.Variables Is Nothing Then
            Parent.SetMessage(GetIODonnees, Me, False, "La source de données n'est pas définie")
            Return False
        End If

        If Not GetIODonnees.Variables.VariableExiste(mIDOri) Then
            Parent.SetMessage(GetIODonnees, Me, False, "L'identifiant d'origine n'est pas défini ou n'existe pas !")
            Return False
        End If

        If Not GetIODonnees.Variables.VariableExiste(mIDDest) Then
            Parent.SetMessage(GetIODonnees, Me, False, "L'identifiant de destination n'est pas défini ou n'existe pas !")
            Return False
        End If

        If mID <> "" AndAlso Not GetIODonnees.Variables.VariableExiste(mID) Then
            Parent.SetMessage(GetIODonnees, Me, False, "La variable " & mID & " n'appartient pas à la source de données !")
            Return False
        End If

        ' Fond Source
        If Not Parent.CleExiste(IOFond) Then
            Return False
        End If

        If IOOri = "" Then
            Parent.SetMessage(GetIOFond, Me, False, "Le fond de carte d'origine n'est pas défini !")
            Return False
        End If

        If IODest = "" Then
            Parent.SetMessage(GetIOFond, Me, False, "Le fond de carte de destination n'est pas défini !")
            Return False
        End If

        ' On success, the messages on both linked tools are reset with a True status. Calling
        ' IsValide therefore also clears errors posted by earlier failed checks.
        Parent.SetMessage(GetIOFond, Me, True, "")
        Parent.SetMessage(DirectCast(GetIODonnees, IOutil), Me, True, "")

        Return True
    End Function

    ''' <summary>
    ''' Runs the same checks as IsValide but throws MyTransformerException at the first failure,
    ''' including the missing-link cases that IsValide reports silently. It posts no messages.
    ''' </summary>
    Public Overrides Sub CatchException()
        ' Source de Données
        If Not Parent.CleExiste(IODonnees) Then
            Throw New MyTransformerException("La source de données n'est pas définie", Me)
        End If

        If GetIODonnees.Variables Is Nothing Then
            Throw New MyTransformerException("Les propriétés de la source ne sont pas définies", Me)
        End If

        If Not GetIODonnees.Variables.VariableExiste(mIDOri) Then
            Throw New MyTransformerException("L'identifiant d'origine n'est pas défini ou n'existe pas !", Me)
        End If

        If Not GetIODonnees.Variables.VariableExiste(mIDDest) Then
            Throw New MyTransformerException("L'identifiant de destination n'est pas défini ou n'existe pas !", Me)
        End If

        If mID <> "" AndAlso Not GetIODonnees.Variables.VariableExiste(mID) Then
            Throw New MyTransformerException("La variable " & mID & " n'appartient pas à la source de données !", Me)
        End If

        ' Fond source 
        If Not Parent.CleExiste(IOFond) Then
            Throw New MyTransformerException("Aucun fond de carte n'est lié à l'objet", Me)
        End If

        If IOOri = "" Then
            Throw New MyTransformerException("Le fond de carte d'origine n'est pas défini !", Me)
        End If

        If IODest = "" Then
            Throw New MyTransformerException("Le fond de carte de destination n'est pas défini !", Me)
        End If

    End Sub

#End Region

#Region "Relations"
    ''' <summary>
    ''' Accepts at most one incoming link per group: one Jointurable data source and one
    ''' Discretisable background. A second link of the same group, or any other group, returns
    ''' False. When Affecte is False, the key is not stored but the base is still told about the
    ''' link.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        Select Case IO.Groupe
            Case GroupeOutil.Jointurable
                If Not Parent.CleExiste(IODonnees) Then
                    If Affecte Then
                        IODonnees = IO.Cle
                    End If
                    MyBase.SetLienIN(IO, Affecte)
                    Return True
                Else
                    Return False
                End If
            Case GroupeOutil.Discretisable
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                    End If
                    MyBase.SetLienIN(IO, Affecte)
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Every outgoing link is accepted, whatever the target.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Clears the stored key and the base link only when that key is no longer found in Parent. A
    ''' link whose tool still exists is left as it is.
    ''' </summary>
    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        Select Case IO.Groupe
            Case GroupeOutil.Jointurable
                If Not Parent.CleExiste(IODonnees) Then
                    MyBase.RemoveLienIn(IO)
                    IODonnees = ""
                End If
            Case GroupeOutil.Discretisable
                If Not Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienIn(IO)
                    IOFond = ""
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same rule as RemoveLienIn, applied to outgoing links through the base RemoveLienOut.
    ''' </summary>
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        Select Case IO.Groupe
            Case GroupeOutil.Jointurable
                If Not Parent.CleExiste(IODonnees) Then
                    MyBase.RemoveLienOut(IO)
                    IODonnees = ""
                End If
            Case GroupeOutil.Discretisable
                If Not Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienOut(IO)
                    IOFond = ""
                End If
        End Select
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Variable names in the data table: mID is the optional flow variable, mIDDest the destination
    ''' identifier and mIDOri the origin identifier. IsValide checks each one against the source's
    ''' variables.
    ''' </summary>
    Private mID As String = ""
    Private mIDDest As String = ""
    Private mIDOri As String = ""

    ''' <summary>
    ''' Passes on the data source's file only while the tool is valid; otherwise it returns an empty
    ''' string. The setter ignores its value.
    ''' </summary>
    Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
        Get
            Dim Nom As String = ""
            If IsValide() Then
                Nom = GetIODonnees.FichierSELRAZO
            End If
            Return Nom
        End Get
        Set(ByVal value As String)

        End Set
    End Property
#End Region

#Region "Interface IHasSyntaxe"
    ''' <summary>
    ''' The first call while valid sets IsCodeAlreadySent and returns the text. Later calls return
    ''' an empty string while the flag stays set, so a tool reached by several paths is emitted
    ''' once.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe, Interfaces.IDiscretisable.GetSyntaxe
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        Else
            Return ""
        End If
    End Function
#End Region

#Region "Interface ISourceDonnees"

    ''' <summary>
    ''' Returns the data source's variables while valid. Otherwise it returns a new empty
    ''' MyVariables, so this getter never returns Nothing. The setter ignores its value.
    ''' </summary>
    Public Property Variables() As Parseur.MyVariables Implements Interfaces.IJointurable.Variables, Interfaces.IDiscretisable.Variables
        Get
            Dim V As New Parseur.MyVariables
            If IsValide() Then
                V = GetIODonnees.Variables
            End If
            Return V
        End Get
        Set(ByVal value As Parseur.MyVariables)

        End Set
    End Property

#End Region

#Region "Méthodes Or"

#Region "Interface Interfaces.IDiscretisable"
    ' Surcharge des propriétés qui vont chercher dans le parent 
    Public Overrides Property DicoFond() As MyDicoFonds
        Get
            ' Before returning its own dictionary, the tool copies the linked background's active
            ' background into it. Its own DicoFond then follows the upstream choice.
            If Parent.CleExiste(IOFond) Then
                MyBase.DicoFond.ActiveFond = GetIOFond.DicoFond.ActiveFond
            End If
            Return MyBase.DicoFond
        End Get
        Set(ByVal Value As MyDicoFonds)
            MyBase.DicoFond = Value
        End Set
    End Property

    ''' <summary>
    ''' FichierMSH, Identifiant and NomCouche are forwarded from the linked background. Each returns
    ''' an empty string when no background is linked, and each setter ignores its value.
    ''' </summary>
    Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
        Get
            If Parent.CleExiste(IOFond) Then
                Return GetIOFond.FichierMSH
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
        Get
            If Parent.CleExiste(IOFond) Then
                Return GetIOFond.Identifiant
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
        Get
            If Parent.CleExiste(IOFond) Then
                Return GetIOFond.NomCouche
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Reads and writes go to the linked background's list. With no background linked, the getter
    ''' returns Nothing and the setter does nothing.
    ''' </summary>
    Public Property TableauCarteItems() As System.Collections.ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
        Get
            If Parent.CleExiste(IOFond) Then
                Return GetIOFond.TableauCarteItems
            End If
            Return Nothing
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            If Parent.CleExiste(IOFond) Then
                GetIOFond.TableauCarteItems = Value
            End If
        End Set
    End Property

    Public Property TP() As TypeDeParent Implements Interfaces.IDiscretisable.TP
        Get
            ' With no background linked, the getter reports Aucun.
            If Parent.CleExiste(IOFond) Then
                Return GetIOFond.TP
            End If
            Return TypeDeParent.Aucun
        End Get
        Set(ByVal value As TypeDeParent)

        End Set
    End Property

#End Region
#End Region
#End Region

#Region "Sérialisation"
#Region "Déclarations spécifiques"

    ''' <summary>
    ''' Line colour and width used in the Parametres line. A new tool starts red with width 1, and
    ''' SetProprietes replaces both on OK.
    ''' </summary>
    Private mColor As Color = Color.Red

    Private mWidth As Integer = 1

    Private IOOri As String = ""

    Private IODest As String = ""

#End Region

    ''' <summary>
    ''' Restores each field listed by GetMembres by its name. A field that cannot be read is skipped
    ''' and keeps its initial value (for example, mColor stays Red).
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        'Appel des App spécifique  
        Dim t As Type = Me.GetType()
        Dim FIL As ArrayList = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(t)
        For Each F As System.Reflection.FieldInfo In FIL
            Try
                F.SetValue(Me, info.GetValue(F.Name, F.FieldType))
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Writes the same field list under the field names. The deserialising constructor looks values
    ''' up by those names, so renaming a field breaks loading of files saved earlier.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        'Sauvegarde spécifique Storage de la sauvegarde
        Dim t As Type = Me.GetType()
        Dim FIL As ArrayList = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(t)
        For Each F As System.Reflection.FieldInfo In FIL
            info.AddValue(F.Name, F.GetValue(Me))
        Next
    End Sub

#End Region


    ''' <summary>
    ''' The tool is placed in the Discretisable group, so tools downstream can link to it as a
    ''' background.
    ''' </summary>
    Public Sub New()
        Outil = TypeOutil.Oursins
        Label = "Oursins"
        FichierIcon = "Oursins.mis"
        Groupe = GroupeOutil.Discretisable
    End Sub

    ''' <summary>
    ''' Needs the linked table and background: the dialog picks the origin and destination
    ''' identifiers in the table, the origin and destination layers among the backgrounds, and the
    ''' colour and width of the lines; they are kept on OK.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        ' The dialog opens only when both links exist and the data source has variables; otherwise
        ' nothing happens. The dialog starts with the current colour and width.
        If Parent.CleExiste(IODonnees) AndAlso Parent.CleExiste(IOFond) AndAlso GetIODonnees.Variables IsNot Nothing Then
            Dim F As New Formes.Oursins(Parent, DicoFond, GetIODonnees.Variables)
            F.mFleche.Interieur.Col1 = mColor
            F.mFleche.Width = mWidth
            If F.ShowDialog = DialogResult.OK Then
                mIDOri = F.IDOri.Text
                mIDDest = F.IDDest.Text
                ' The layer combo texts are turned into a background key with DicoFond.GetIOFond.
                ' Only the key is stored, and GenereSyntaxe looks the background up again through
                ' Parent.
                IOOri = DicoFond.GetIOFond(F.ParentORI.Text, F.GRORI.Text).Cle
                IODest = DicoFond.GetIOFond(F.ParentDEST.Text, F.GRDest.Text).Cle
                mColor = F.mFleche.Interieur.Col1
                mWidth = CInt(F.mFleche.Width)
            End If
            F.Close()
        End If
    End Sub

    ''' <summary>
    ''' The clone shares the parent and the key; its lists, links and background dictionary are
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Copies the tool's own fields onto a new instance. CopieVers then copies the base state
        ' and returns the copy.
        Dim n As New MyOutilOursin
        n.IODonnees = IODonnees
        n.IOFond = IOFond
        n.mID = mID
        n.mIDDest = mIDDest
        n.mIDOri = mIDOri
        n.mColor = mColor
        n.mWidth = mWidth
        n.IOOri = IOOri
        n.IODest = IODest
        Return CopieVers(n)
    End Function

End Class

''' <summary>
''' A tool that holds one point in PositionObjet. Text tools linked to it read that point; the tool
''' writes no commands itself.
''' </summary>
<Serializable()> _
Public Class MyOutilPosition
    Inherits MyOutilFactory
    Implements IPositionnable

    ''' <summary>
    ''' A new position tool of the Positionnable group.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.Positions
        Label = "Position"
        FichierIcon = "Position.mis"
        Groupe = Declarations.GroupeOutil.Positionnable
    End Sub


    Private mPositionObjet As Point

    Public Overrides Sub SetProprietes()
        Dim f As New Formes.Positions(Me)
        If f.ShowDialog = DialogResult.OK Then
            ' The label shows the chosen coordinates; for example, X = 120 and Y = 45 give the
            ' label "120;45".
            PositionObjet = New Point(CType(f.X.Value, Integer), CType(f.Y.Value, Integer))
            Label = f.X.Value.ToString & ";" & f.Y.Value.ToString.ToString
        End If
    End Sub

    ''' <summary>
    ''' GetSyntaxe, HasSyntaxe and IsValide are fixed. GetSyntaxe returns an empty string, while
    ''' HasSyntaxe and IsValide return True, so the tool counts as an action without adding text.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        ' Le bloc carte renvoi rien c'est seulement utile lors de la discretisation via la syntaxe de position
        Return ""
    End Function

    Public Overrides Function HasSyntaxe() As Boolean
        ' cet Objet marque cependant une action ....
        Return True
    End Function

    Public Overrides Function IsValide() As Boolean
        Return True
    End Function

    Public Overrides Sub CatchException()

    End Sub

#Region "Dessin"

    ''' <summary>
    ''' Drawing settings: mBack fills the label box, Align sets the horizontal alignment of the
    ''' text, and ForeColor colours it.
    ''' </summary>
    Friend mBack As New MyBackground
    Friend Align As StringAlignment
    Friend ForeColor As Color

    ''' <summary>
    ''' Bounds is centred on Position with 20 units of horizontal and 10 units of vertical padding.
    ''' For example, a 60 by 14 label at (100, 50) gives Bounds (60, 38, 80, 24). Drawing then moves
    ''' to Position, fills the same box centred on the origin, and draws the label.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim s As SizeF = g.MeasureString(Me.Label, Me.Police)
        Me.Bounds = New Rectangle(Position.X - (s.Width + 20) / 2, Position.Y - (s.Height + 10) / 2, s.Width + 20, s.Height + 10)
        Dim State As Drawing2D.GraphicsState = g.Save
        g.TranslateTransform(Position.X, Position.Y)
        Dim r As New RectangleF((0 - Me.Bounds.Width) / 2, (0 - Me.Bounds.Height) / 2, Me.Bounds.Width, Me.Bounds.Height)
        Dim P As New System.Drawing.Drawing2D.GraphicsPath
        P.AddRectangle(r)
        Me.mBack.Draw(g, P, True)
        P.Dispose()
        Dim Sb As New SolidBrush(Me.ForeColor)

        Dim SF As New StringFormat
        SF.Alignment = Align
        SF.LineAlignment = StringAlignment.Center
        g.DrawString(Me.Label, Me.Police, Sb, 0, 0, SF)
        Sb.Dispose()
        SF.Dispose()
        ' Restoring the saved state undoes the translation, so later drawing on g is not shifted.
        g.Restore(State)
    End Sub

#End Region

#Region "Sérialisation"

    ''' <summary>
    ''' Restores listed fields by name and skips any field that fails, as in the other tools.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        'Appel des App spécifique  
        Dim t As Type = Me.GetType()
        Dim FIL As ArrayList = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(t)
        For Each F As System.Reflection.FieldInfo In FIL
            Try
                F.SetValue(Me, info.GetValue(F.Name, F.FieldType))
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        'Sauvegarde spécifique Storage de la sauvegarde
        Dim t As Type = Me.GetType()
        Dim FIL As ArrayList = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(t)
        For Each F As System.Reflection.FieldInfo In FIL
            info.AddValue(F.Name, F.GetValue(Me))
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Parent and key are shared with the original. Child and parent lists and the background
    ''' dictionary are cloned. The font object is assigned, not cloned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Copie As New MyOutilPosition
        Copie.PositionObjet = mPositionObjet
        Copie.Oc = Me.Parent
        Copie.Cle = Me.Cle
        Copie.Fils = DirectCast(Me.Fils.Clone, ArrayList)
        Copie.Peres = DirectCast(Me.Peres.Clone, ArrayList)
        Copie.Label = Me.Label
        Copie.DicoFond = DirectCast(Me.DicoFond.Clone, MyDicoFonds)
        Copie.Position = Me.Position
        Copie.TailleIcon = Me.TailleIcon
        Copie.Opacite = Me.Opacite
        Copie.Police = Me.Police
        Copie.Groupe = Me.Groupe
        Copie.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return Copie
    End Function

    Public Property PositionObjet() As System.Drawing.Point Implements Interfaces.IPositionnable.PositionObjet
        Get
            Return mPositionObjet
        End Get
        Set(ByVal value As Point)
            mPositionObjet = value
        End Set
    End Property
End Class

''' <summary>
''' Objet de type MyOutilTexte
''' </summary>
<Serializable()> _
Public Class MyOutilTexte
    Inherits MyOutilFactory
    Implements ICarteItem

    ''' <summary>
    ''' A new texte tool of the CarteItem group.
    ''' </summary>
    Public Sub New()
        ' mT starts as a MyTexte built from "Texte". GetProprietesFrom or the dialog replaces it.
        Outil = Declarations.TypeOutil.Texte
        Label = "Texte"
        FichierIcon = "Texte.mis"
        Groupe = Declarations.GroupeOutil.CarteItem
        mT = New MyTexte("Texte")
    End Sub


#Region "Fonctions Write"
    ''' <summary>
    ''' Key of the linked position tool. GenereSyntaxe uses that tool's point to place the text.
    ''' </summary>
    Public IOPosition As String

    Public mT As MyTexte

#End Region

#Region "Interface"

    Private Function GetIOposition() As IPositionnable
        Return Parent.Item(IOPosition)
    End Function

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' When a file is entered, it is resolved with the .xml extension. If the file exists, the
    ''' label becomes "library.file" for a registered directory, or just the file name. If the file
    ''' is missing, or no file is entered, the text is taken from the dialog; with no file, the file
    ''' fields are also cleared.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        Dim f As New Formes.Titres(Me)
        f.Text = "Texte sur la carte"
        If f.ShowDialog() = DialogResult.OK Then
            If f.Fichier.Text <> "" Then
                FichierTitre = RenvoiFichier(f.Fichier.Text, ".xml", False)
                If IO.File.Exists(FichierTitre) Then
                    Dim Fil As New IO.FileInfo(FichierTitre)
                    Me.Label = Get_Librairie_Dot_Nom_FromFile(Fil.Directory.FullName)
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Fil.Directory.FullName) Then
                        mLibr = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(Fil.Directory.FullName)
                        mFic = Fil.Name
                    Else
                        mLibr = ""
                    End If
                    If mLibr <> "" Then
                        Me.Label = mLibr & "." & mFic
                    Else
                        Me.Label = Fil.Name
                    End If
                Else
                    GetProprietesFrom(f.mTitre)
                End If
            Else
                mLibr = ""
                mFic = ""
                FichierTitre = ""
                GetProprietesFrom(f.mTitre)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes a clone of the annotation's text, so later edits to either object do not affect the
    ''' other. The label becomes the text's MacroTexte.
    ''' </summary>
    Friend Sub GetProprietesFrom(ByVal A As MyOutilAnnotation)
        mT = DirectCast(A.mT.Clone, MyTexte)
        Me.Label = A.mT.MacroTexte
    End Sub

    ''' <summary>
    ''' Besides the text clone, copies the file flag, file path, anchor and title bounds from
    ''' another text tool.
    ''' </summary>
    Friend Sub GetProprietesFrom(ByVal A As MyOutilTexte)
        mT = DirectCast(A.mT.Clone, MyTexte)
        Me.IsFichier = A.IsFichier
        Me.FichierTitre = A.FichierTitre
        Me.Ancre = A.Ancre
        Me.BoundsTitre = A.BoundsTitre
        Label = A.mT.MacroTexte
    End Sub

#Region "Les propriétés des objets carte" ' inspiré de l'ancien MyTitre type Annotation

    ''' <summary>
    ''' State for the generated title. PosCarte is the anchor point, Ancre the anchoring mode and
    ''' BoundsTitre the title box. IsClear and IsFichier are passed to the COUCHEMSH generation, and
    ''' FichierTitre is the resolved file. mLibr and mFic are set only from the dialog.
    ''' </summary>
    Friend PosCarte As Point
    Friend Ancre As AncreEnum

    Friend BoundsTitre As Rectangle
    Friend IsClear As Boolean
    Friend IsFichier As Boolean
    Friend mFic As String
    Friend mLibr As String
    Friend FichierTitre As String

#End Region

#End Region

#Region "Syntaxe"

    ''' <summary>
    ''' When a position tool is linked, its point replaces PosCarte; otherwise the last stored
    ''' PosCarte is used. A MyTitre2 built from a clone of the text, the anchor, that point and
    ''' BoundsTitre produces the content, which is wrapped in a COUCHEMSH block.
    ''' </summary>
    Public Function GenereSyntaxe() As String
        Dim Txt As String = ""

        If IsValide() Then
            If Parent.CleExiste(IOPosition) Then
                PosCarte = GetIOposition.PositionObjet
            End If
            ' On génére un titre et le fait générer son code on va pas recoder une autre classe pour ça juste la même qu'avant
            Dim Tit As New Selrazo.Carte.Couches.Titres.MyTitre2
            Tit.mT = DirectCast(mT.Clone, MyTexte)
            Tit.Ancre = Ancre
            Tit.ChangeLocation(PosCarte)
            Tit.Bounds = BoundsTitre
            Txt &= "Proc COUCHEMSH ;" & vbCrLf
            Txt &= "  NoRedraw ;" & vbCrLf
            Txt &= Tit.GetSyntaxeCOUCHEMSH(IsClear, True, IsFichier, FichierTitre) & vbCrLf
            Txt &= "Finproc ;" & vbCrLf & vbCrLf
        End If
        Return Txt
    End Function

    Public Overrides Function HasSyntaxe() As Boolean
        If IsValide() Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' The tool is valid only when Label is not empty; otherwise the function gives the default
    ''' False. HasSyntaxe and CatchException use the same condition.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean
        If Label <> "" Then
            Return True
        End If
    End Function

    Public Overrides Sub CatchException()
        If Label = "" Then
            Throw New MyTransformerException("Aucun texte n'est défini pour l'objet", Me)
        End If
    End Sub


#End Region

#Region "Dessin"

    ''' <summary>
    ''' Bounds is centred on Position with the same padding as the position tool, measured with the
    ''' text's own font. The MacroTexte is drawn inside Bounds.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim Ft As Font
        Dim Pt As PointF
        Dim s As SizeF = g.MeasureString(Me.Label, mT.F)
        Dim Rc As Rectangle
        Me.Bounds = New Rectangle(Position.X - (s.Width + 20) / 2, Position.Y - (s.Height + 10) / 2, s.Width + 20, s.Height + 10)
        If Parent IsNot Nothing Then
            Ft = New Font(mT.F.FontFamily, mT.F.Size * (Parent.mZoom / 100), mT.F.Style, mT.F.Unit)
            Pt = Position
            Rc = New Rectangle(Bounds.X * (Parent.mZoom / 100), Bounds.Y * (Parent.mZoom / 100), Bounds.Width * (Parent.mZoom / 100), Bounds.Height * (Parent.mZoom / 100))
            Ft.Dispose()
        Else
            Ft = mT.F
            Pt = Position
            Rc = Bounds
        End If
        mT.Draw(g, mT.MacroTexte, Bounds)
    End Sub

#End Region

#Region "Sérialisation"

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        'Appel des App spécifique  
        Dim t As Type = Me.GetType()
        Dim FIL As ArrayList = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(t)
        For Each F As System.Reflection.FieldInfo In FIL
            Try
                F.SetValue(Me, info.GetValue(F.Name, F.FieldType))
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        'Sauvegarde spécifique Storage de la sauvegarde
        Dim t As Type = Me.GetType()
        Dim FIL As ArrayList = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(t)
        For Each F As System.Reflection.FieldInfo In FIL
            info.AddValue(F.Name, F.GetValue(Me))
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Copies every field one by one. The text is cloned, as are the child and parent lists and the
    ''' background dictionary, while Parent and the key are shared. IsCodeAlreadySent is copied, so
    ''' a copy of a tool that has already sent its code also returns an empty string.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Copie As New MyOutilTexte
        Copie.IOPosition = Me.IOPosition
        Copie.mT = DirectCast(Me.mT.Clone, MyTexte)
        Copie.Ancre = Me.Ancre
        Copie.IsClear = Me.IsClear
        Copie.PosCarte = Me.PosCarte
        Copie.BoundsTitre = Me.BoundsTitre
        Copie.IsFichier = Me.IsFichier
        Copie.mFic = Me.mFic
        Copie.mLibr = Me.mLibr
        Copie.FichierTitre = Me.FichierTitre
        Copie.Oc = Me.Parent
        Copie.Bounds = Me.Bounds
        Copie.Cle = Me.Cle
        Copie.Fils = DirectCast(Me.Fils.Clone, ArrayList)
        Copie.Peres = DirectCast(Me.Peres.Clone, ArrayList)
        Copie.Label = Me.Label
        Copie.DicoFond = DirectCast(Me.DicoFond.Clone, MyDicoFonds)
        Copie.Position = Me.Position
        Copie.TailleIcon = Me.TailleIcon
        Copie.Opacite = Me.Opacite
        Copie.Groupe = Me.Groupe
        Copie.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return Copie
    End Function

    ''' <summary>
    ''' Bounds de l'objet
    ''' </summary>
    Public Shadows Property Bounds() As Rectangle
        Get
            Return MyBase.Bounds
        End Get
        Set(ByVal value As Rectangle)
            MyBase.Bounds = value
        End Set
    End Property

    ''' <summary>
    ''' Emits the text once per pass, with the same IsCodeAlreadySent rule as the urchin tool.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String Implements ICarteItem.GetSyntaxe
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Accepts one incoming Positionnable link, and only while no stored position key is found in
    ''' Parent. Every other group returns False. Affecte False only tests the link.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        Select Case IO.Groupe
            Case GroupeOutil.Positionnable
                If Not Parent.CleExiste(IOPosition) Then
                    If Affecte Then
                        IOPosition = IO.Cle
                    End If
                    Return True
                Else
                    Return False
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Only Interfaces.IDiscretisable targets are accepted. Any other target returns the default False.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        If TypeOf (IO) Is Interfaces.IDiscretisable Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Discretisable links are removed through the base. For a Positionnable link, IOPosition is
    ''' cleared only when its key is still found in Parent.
    ''' </summary>
    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.RemoveLienIn(IO)
        End If

        If IO.Groupe = GroupeOutil.Positionnable Then
            If Parent.CleExiste(IOPosition) Then
                IOPosition = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as RemoveLienIn, applied to outgoing links.
    ''' </summary>
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.RemoveLienOut(IO)
        End If

        If IO.Groupe = GroupeOutil.Positionnable Then
            If Parent.CleExiste(IOPosition) Then
                IOPosition = ""
            End If
        End If
    End Sub
End Class
End Namespace
