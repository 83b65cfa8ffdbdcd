' Places an external .mmg graph on a map page: a dialog supplies a library-qualified graph name
' and a frame size, and the tool turns them into script text. It links upstream to one background
' tool (key in IOFond), to at most one positioning tool (IOPosition) and to any number of map
' items. The background's layer data (file, layer name, parent type, variables, identifier) is
' read through that link on demand. GetSyntaxe emits the background's script, then a RAPPORTSTAT
' block that frames the graph, then each map item's script. It sets IsCodeAlreadySent so that a
' second call yields nothing. Fields are saved and restored by reflection over the members
' MySerialiseur lists.
Imports System.Windows.Forms
Imports Selrazo.Projet.Outils
Imports System.Drawing
Namespace Outils


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Importe un graphique.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <Serializable()> Public Class MyOutilGraphExterne
        Inherits MyOutilFactory
        Implements Selrazo.Projet.Interfaces.IDiscretisable

        ''' <summary>
        ''' A new graphique externe tool of the Discretisable group.
        ''' </summary>
        Public Sub New()
            Outil = Declarations.TypeOutil.GraphExterne
            Label = "Graphique externe"
            FichierIcon = ""
            Groupe = Declarations.GroupeOutil.Discretisable
        End Sub

        ''' <summary>
        ''' The dialog gives the .mmg graph ("LIB.name", WORK when no library is named) and the size of
        ''' its frame; they are kept on OK.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            ' The dialog is prefilled from the current state. The graph name is filled only when a
            ' file is set, and the frame size only when a width has been set, so a fresh tool
            ' keeps the dialog's own defaults.
            Dim F As New Formes.GraphExterne
            If mFicOut <> "" Then F.TOut.Nom.Text = mLibOut & "." & mFicOut
            If Size.Width > 0 Then F.X.Value = Size.Width : F.Y.Value = Size.Height
            ' Cancelling, or confirming with an empty name, leaves every field unchanged.
            If F.ShowDialog = DialogResult.OK AndAlso F.TOut.Nom.Text <> "" Then
                Dim Nom As String = F.TOut.Nom.Text
                ' The first dot splits library from file: "MAPS.logo" gives MAPS and logo, and
                ' "A.b.c" gives A and "b.c". IndexOf must be above 0, so a name with no dot, or
                ' one starting with a dot such as ".logo", falls to WORK with the whole text as
                ' the file name.
                If Nom.IndexOf(".") > 0 Then
                    mLibOut = Nom.Substring(0, Nom.IndexOf("."))
                    mFicOut = Nom.Substring(Nom.IndexOf(".") + 1)
                Else
                    mLibOut = "WORK"
                    mFicOut = Nom
                End If
                ' CInt rounds the numeric inputs to integers. This one size is both the report
                ' frame and the graph size written by GenereSyntaxeRAPPORT.
                Size = New Size(CInt(F.X.Value), CInt(F.Y.Value))
                ' The label shown on the diagram becomes the qualified name, and Draw sizes the
                ' box from it.
                Label = mLibOut & "." & mFicOut
            End If
            F.Close()
        End Sub


#Region " Membres "
        ''' <summary>
        ''' Key, in Parent, of the linked background tool. IsValide and every pass-through property
        ''' test it with CleExiste before resolving it.
        ''' </summary>
        Private IOFond As String = ""
        ''' <summary>
        ''' Key of the optional positioning tool, whose PositionObjet replaces PosCarte when the
        ''' script is built.
        ''' </summary>
        Private IOPosition As String = ""
        Private mLibOut As String = ""
        Private mFicOut As String = ""
        ''' <summary>
        ''' Holds the linked map item tools themselves, not their keys. GenereSyntaxe resolves each
        ''' one again through Parent by its Cle.
        ''' </summary>
        Private mArrayCarteItems As New ArrayList
#End Region

#Region " Propriétés "
        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(ByVal Value As String)
                MyBase.Cle = Value
            End Set
        End Property

        Public Overrides Property DicoFond() As Projet.Dico.MyDicoFonds
            Get
                Return MyBase.DicoFond
            End Get
            Set(ByVal Value As Projet.Dico.MyDicoFonds)
                MyBase.DicoFond = Value
            End Set
        End Property

        Public Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
            Get
                Return mArrayCarteItems
            End Get
            Set(ByVal Value As ArrayList)
                mArrayCarteItems = Value
            End Set
        End Property
#End Region

#Region " Méthodes privées "
        ''' <summary>
        ''' The GetIO helpers cast whatever Parent returns for a key to the interface expected of
        ''' that link.
        ''' </summary>
        Private Function GetIOFond() As Projet.Interfaces.IDiscretisable
            Return CType(Me.Parent(IOFond), Projet.Interfaces.IDiscretisable)
        End Function

        Private Function GetIOPosition() As Projet.Interfaces.IPositionnable
            Return CType(Me.Parent(IOPosition), Projet.Interfaces.IPositionnable)
        End Function

        Private Function GetIOout(ByVal Cle As String) As Projet.Interfaces.ISelectionnable
            Return CType(Me.Parent(Cle), Projet.Interfaces.ISelectionnable)
        End Function

        Private Function GetIOCarteItem(ByVal Cle As String) As Projet.Interfaces.ICarteItem
            Return CType(Me.Parent(Cle), Projet.Interfaces.ICarteItem)
        End Function

        ''' <summary>
        ''' The order of the script parts matters: the background's script precedes the RAPPORTSTAT
        ''' block that selects its layer, and the map items follow. Unlike GetSyntaxe, this function
        ''' neither checks nor sets IsCodeAlreadySent, so calling it directly produces the text
        ''' every time.
        ''' </summary>
        Public Function GenereSyntaxe() As String
            If Me.IsValide Then
                Dim Str As String = ""
                Str &= GetIOFond.GetSyntaxe
                Str &= GenereSyntaxeRAPPORT()
                Dim i As Integer
                Dim cpi As Projet.Interfaces.ICarteItem
                For i = 0 To mArrayCarteItems.Count - 1
                    cpi = GetIOCarteItem(CType(mArrayCarteItems(i), Projet.Interfaces.IOutil).Cle)
                    Str &= cpi.GetSyntaxe
                Next
                Return Str
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' The box is the label's measured size plus 20 pixels in width and 10 in height, centred
        ''' on Position, and Bounds is refreshed on every paint. Example: text measuring 80 by 14
        ''' gives Bounds of 100 by 24, with left at Position.X - 50 and top at Position.Y - 12.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            'attention au codage pourri...
            Dim Text As String = Label
            Dim Taille As SizeF = g.MeasureString(Text, Police)
            Me.Bounds = New Rectangle(CInt(Position.X - (Taille.Width + 20) / 2), CInt(Position.Y - (Taille.Height + 10) / 2), CInt(Taille.Width + 20), CInt(Taille.Height + 10))
            ' Drawing happens in coordinates translated to Position, so Rect is centred on the
            ' origin. The saved state is restored at the end so that the translation does not
            ' carry over to later drawing on the same Graphics.
            Dim State As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(Position.X, Position.Y)
            Dim Rect As RectangleF = New RectangleF((0 - Bounds.Width) / 2, (0 - Bounds.Height) / 2, Bounds.Width, Bounds.Height)
            'On dessine un rectangle blanc aux dimensions du bounds.
            mBack.Interieur.DrawRectangle(g, Rectangle.Round(Rect))
            'On dessine le textre
            Dim br As New SolidBrush(Color.Black)
            Dim f As New StringFormat
            f.Alignment = StringAlignment.Center
            f.LineAlignment = StringAlignment.Center
            ' The text is drawn at the origin with centre alignment both ways, so it lands in the
            ' middle of Rect.
            g.DrawString(Text, Police, br, 0, 0, f)
            br.Dispose()
            f.Dispose()

            ' The border is drawn after the fill and the text so that it stays on top.
            mBack.Bord.DrawRectangle(g, Rectangle.Round(Rect))
            g.Restore(State)
        End Sub


        ''' <summary>
        ''' Emits the script once. The first valid call sets IsCodeAlreadySent and returns
        ''' GenereSyntaxe; later calls, and any call while the tool is invalid, return an empty
        ''' string.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
            If Me.IsValide() AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function


#End Region

        ''' <summary>
        ''' The IDiscretisable properties below all forward to the linked background and return
        ''' Nothing when none is linked. Their setters ignore the value, so this tool exposes the
        ''' background's layer as its own.
        ''' </summary>
        Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
            Get
                If Me.Parent.CleExiste(IOFond) Then
                    Return GetIOFond.FichierMSH
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String)
                'RAS
            End Set
        End Property

        Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
            Get
                If Me.Parent.CleExiste(IOFond) Then
                    Return GetIOFond.NomCouche
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String)
                'RAS
            End Set
        End Property

        ''' <summary>
        ''' With no background linked, VB converts Nothing to the enum's zero value rather than to a
        ''' null.
        ''' </summary>
        Public Property TP() As Selrazo.Carte.Fonctions.TypeDeParent Implements Interfaces.IDiscretisable.TP
            Get
                If Me.Parent.CleExiste(IOFond) Then
                    Return GetIOFond.TP
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Carte.Fonctions.TypeDeParent)
                'RAS
            End Set
        End Property

        Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
            Get
                If Me.Parent.CleExiste(IOFond) Then
                    Return GetIOFond.Variables
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Parseur.MyVariables)
				'RAS
            End Set
        End Property

        Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
            Get
                If Me.Parent.CleExiste(IOFond) Then
                    Return GetIOFond.Identifiant
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String)
                'RAS
            End Set
        End Property

        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then Return True
            Return False
        End Function


        ''' <summary>
        ''' Valid when a background is linked and both the library and the file names are non-empty.
        ''' CatchException throws for the same two conditions in the same order, and HasSyntaxe
        ''' simply mirrors this result.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Me.Parent.CleExiste(IOFond) Then
                If Not (mLibOut = "" Or mFicOut = "") Then
                    Return True
                End If
            End If
            Return False
        End Function

        Public Overrides Sub CatchException()
            If Not Me.Parent.CleExiste(IOFond) Then Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)
            If mLibOut = "" Or mFicOut = "" Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas correctement définies.", Me)
        End Sub

        ''' <summary>
        ''' Builds the RAPPORTSTAT block. Example with TP not Aucun, layer COMMUNES, PosCarte (10,
        ''' 20) and a size of 300 by 200: the Select line names TP = COMMUNES, then Position X = 10
        ''' Y = 20 Width = 300 Height = 200, then GraphExterne at X = 0 Y = 0 with the same width
        ''' and height, so the graph fills the report frame.
        ''' </summary>
        Private Function GenereSyntaxeRAPPORT() As String
            Dim Str As String = ""

            'Si position positionnable Reliée ...
            If Me.Parent.CleExiste(IOPosition) Then
                ' A linked positioning tool wins; otherwise the PosCarte saved with the tool is
                ' used. The linked value is stored into PosCarte, so it remains after that link is
                ' removed.
                PosCarte = GetIOPosition.PositionObjet
            End If

            Str &= "Proc RAPPORTSTAT ;" & vbCrLf
            Str &= "  NoRedraw ;" & vbCrLf
            ' An Aucun parent is selected without a name. Any other parent is selected by the
            ' background's layer name.
            Select Case TP
                Case Carte.Fonctions.TypeDeParent.Aucun 'ON A RIEN ACTUELLEMENT
                    Str &= "  Select " & TP.ToString & " ;" & vbCrLf
                Case Else
                    Str &= "  Select " & TP.ToString & " = " & NomCouche & " ;" & vbCrLf
            End Select
            'Attention: La couleur de fond est toujours blanche. 
            'Donc pas de background dans RAPPORTSTAT.
            Str &= "  Rapport Ajouter ;" & vbCrLf
            Str &= "  Border ;" & vbCrLf
            Str &= "  Background IsVide ;" & vbCrLf
            'Position relative.
            Str &= "  Position X = " & PosCarte.X.ToString
            Str &= " Y = " & PosCarte.Y.ToString
            Str &= " Width = " & Size.Width.ToString
            Str &= " Height = " & Size.Height.ToString & " ;" & vbCrLf
            'On met une identifiant 'A' pour la carte afin d'eviter les erreurs au cas ou une carte de legende est associée à la carte principale.
            Str &= "  GraphExterne Fichier = '" & config.MyCodeFonctions.SetEchappement(mLibOut & "." & mFicOut) & "'"
            Str &= " Id = 'A'"
            Str &= " IsTransparent"
            Str &= " X = 0"
            Str &= " Y = 0"
            Str &= " Width = " & Size.Width.ToString
            Str &= " Height = " & Size.Height.ToString & " ;" & vbCrLf
            Str &= "Finproc ;" & vbCrLf
            Return Str
        End Function

#Region "transfert de données"

        ''' <summary>
        ''' With Affecte False, the function only asks whether the link would be accepted; with
        ''' True, it records the link. It accepts at most one background and one positioning tool,
        ''' and collects map items without duplicates. Only the background link is also passed to
        ''' MyBase.SetLienIN.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As Projet.Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean

            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                'Test si n'est pas déjà lié.
                If Not Me.Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                Else
                    Return False
                End If
            ElseIf IO.Groupe = Declarations.GroupeOutil.CarteItem Then
                ' An item already in the list skips the inner Return, and the function falls off
                ' its end, which in VB returns False.
                If Not mArrayCarteItems.Contains(IO) Then
                    If Affecte Then
                        mArrayCarteItems.Add(IO)
                    End If
                    Return True
                End If
            ElseIf IO.Groupe = Declarations.GroupeOutil.Positionnable Then
                'Acceptable si positionnable ...
                'Test si n'est pas déjà lié.
                If Not Me.Parent.CleExiste(IOPosition) Then
                    If Affecte Then
                        IOPosition = IO.Cle
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Any discretisable tool may take this one as input; nothing is stored on this side.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Projet.Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Removal is decided by group and by whether a link of that group exists. For the
        ''' background, any discretisable IO clears IOFond while one is linked.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As Projet.Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Me.Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienIn(IO)
                IOFond = ""
            ElseIf IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso Me.mArrayCarteItems.Contains(IO) Then
                MyBase.RemoveLienIn(IO)
                mArrayCarteItems.Remove(IO)
            ElseIf IO.Groupe = Declarations.GroupeOutil.Positionnable AndAlso Me.Parent.CleExiste(IOPosition) Then
                MyBase.RemoveLienIn(IO)
                IOPosition = ""
            End If
        End Sub

        ''' <summary>
        ''' Here the background key is cleared only when IO is the linked background. Map items and
        ''' the positioning link are dropped as in RemoveLienIn.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As Projet.Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Me.Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienOut(IO)
                If IO.Cle = IOFond Then IOFond = ""
            ElseIf IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso Me.mArrayCarteItems.Contains(IO) Then
                MyBase.RemoveLienOut(IO)
                mArrayCarteItems.Remove(IO)
            ElseIf IO.Groupe = Declarations.GroupeOutil.Positionnable AndAlso Me.Parent.CleExiste(IOPosition) Then
                MyBase.RemoveLienOut(IO)
                IOPosition = ""
            End If
        End Sub
#End Region


#Region " Variables de sauvegarde "
        ''' <summary>
        ''' Frame position and size written into the RAPPORTSTAT block; Size also prefills the
        ''' dialog.
        ''' </summary>
        Friend PosCarte As Point
        Friend Size As Size

        ''' <summary>
        ''' Background style: Draw uses its Interieur for the fill and its Bord for the border.
        ''' </summary>
        Friend mBack As New Utilities.Dessin.MyBackground

#End Region


#Region "Serialisation"
        ''' <summary>
        ''' Restores each field listed by MySerialiseur.GetMembres by name and type. A field absent
        ''' from the stream raises inside the Try and is skipped, so it keeps its initializer value,
        ''' because VB runs field initializers right after MyBase.New.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim type As Type = Me.GetType
            Dim al As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(type)
            For Each fi As System.Reflection.FieldInfo In al
                Try
                    fi.SetValue(Me, info.GetValue(fi.Name, fi.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the same field list under the field names, after the base class data, so that the
        ''' deserializing constructor can read each one back by name.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            Dim type As Type = Me.GetType
            Dim al As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(type)
            For Each fi As System.Reflection.FieldInfo In al
                info.AddValue(fi.Name, fi.GetValue(Me))
            Next

        End Sub
#End Region


        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilGraphExterne
            n.IOFond = IOFond
            n.IOPosition = IOPosition
            n.mLibOut = mLibOut
            n.mFicOut = mFicOut
            ' ArrayList.Clone is shallow: the copy is a new list holding the same map item tool
            ' objects.
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            n.PosCarte = PosCarte
            n.Size = Size
            If mBack IsNot Nothing Then n.mBack = CType(mBack.Clone, Utilities.Dessin.MyBackground)
            Return CopieVers(n)
        End Function

    End Class
End Namespace
