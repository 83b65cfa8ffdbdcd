' Draws a text label on the canvas and produces the matching statement for one linked
' Discretisable fond. The fond is held as a key in IOFond and resolved through Parent.
' SetProprietes passes the fond's Variables to Et.SetEtiquette, Draw renders Label in a rotated
' box using Et's font, colours and angle, and GenereSyntaxe writes Et.GetSyntaxeCOUCHEMSH. As in
' the value tool, GetSyntaxe passes on the fond's syntax until GenereSyntaxe sets
' IsCodeAlreadySent, so the fond's code must be requested first.
Imports Selrazo.Carte.Couches
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Projet.Interfaces

Namespace Outils

    <Serializable()> Public Class MyOutilEtiquettes
        Inherits MyOutilFactory
        Implements Selrazo.Projet.Interfaces.ISelectionnable

#Region "Variables"

        ' Un seul liens est acceptable en entrée
        Private IOFond As String = ""
        ''' <summary>
        ''' Created in the constructor and replaced by a new MyEtiquette each time a fond is linked,
        ''' so every new fond link starts from fresh settings.
        ''' </summary>
        Private Et As IEtiquettes
#End Region

#Region "Création Initialisation paramétrage"

        Public Sub New()
            MyBase.New()
            Groupe = GroupeOutil.Selectionnable
            Outil = TypeOutil.Etiquettes
            Label = "Etiquettes"
            FichierIcon = ""
            ' Built before any link exists, so Draw has a font and colours to use from the start.
            Et = New MyEtiquette
        End Sub

        Private Function GetIOFond() As IDiscretisable
            Return Parent.Item(IOFond)
        End Function

        ''' <summary>
        ''' Does nothing while invalid. A non-empty MacroTexte replaces Label, which is the text
        ''' Draw measures and prints.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If IsValide() Then
                Et.SetEtiquette(GetIOFond.Variables)
                If Et.MacroTexte <> "" Then
                    Label = Et.MacroTexte
                End If
            End If
        End Sub


#End Region

#Region "Interface Syntaxe "

        Public Function GenereSyntaxe() As String Implements ISelectionnable.GenereSyntaxe
            If Me.IsValide() Then
                ' The label line is emitted only on the first call while IsCodeAlreadySent is
                ' False; the flag is set before the text is built.
                If IsCodeAlreadySent = False Then
                    IsCodeAlreadySent = True
                    Dim lIgne As String = ""
                    lIgne += Et.GetSyntaxeCOUCHEMSH & Chr(13) & Chr(10)
                    Return lIgne
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            If Me.IsValide Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Overrides Function IsValide() As Boolean
            ' Validity needs only a linked fond with Variables; no label setting is checked.
            If Parent.CleExiste(IOFond) Then
                If Not GetIOFond.Variables Is Nothing Then
                    Return True
                End If
            End If
            Return False
        End Function

        Public Overrides Sub CatchException()
            ' Checks run in the same order as IsValide, so GetIOFond is reached only once the key
            ' is known to exist.
            If Parent.CleExiste(IOFond) = False Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            End If
            If GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            End If
        End Sub


#End Region

#Region "Interface ISelectionnable"

        ' Interface ISelectionnable
        Public Overrides Function GetSyntaxe() As String Implements ISelectionnable.GetSyntaxe
            If Me.IsValide() Then
                If Not IsCodeAlreadySent Then
                    ' Returns the fond's syntax without setting IsCodeAlreadySent.
                    Return GetIOFond.GetSyntaxe
                Else : Return ""
                End If
            Else
                Return ""
            End If
        End Function

#End Region

#Region "Interface MyDrawable"


        ''' <summary>
        ''' Bounds is computed in unzoomed units from the unscaled font. Its width is the larger of
        ''' TailleIcon and the text width, its height is TailleIcon, and it is centred on Position.
        ''' For example, TailleIcon 32, text 80 wide and Position (100, 50) give Bounds (60, 34, 80,
        ''' 32). At mZoom 150, br becomes (90, 51, 120, 48) and the font is 1.5 times larger.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

            Dim F As Font
            Dim Size As SizeF = g.MeasureString(Label, Et.F)
            Bounds = New Rectangle(Position.X - Math.Max(TailleIcon, Size.Width) / 2, Position.Y - TailleIcon / 2, Math.Max(TailleIcon, Size.Width), TailleIcon)
            Dim br As Rectangle
            Dim pp As PointF
            If Not Parent Is Nothing Then
                F = New Font(Et.F.FontFamily, Et.F.Size * (Parent.mZoom / 100), Et.F.Style, Et.F.Unit)
                pp = Me.Position
                br = New Rectangle(Bounds.X * (Parent.mZoom / 100), Bounds.Y * (Parent.mZoom / 100), Bounds.Width * (Parent.mZoom / 100), Bounds.Height * (Parent.mZoom / 100))
            Else
                F = Et.F
                pp = Me.Position
                br = Me.Bounds
            End If
            Dim lGraphicsState As System.Drawing.Drawing2D.GraphicsState
            lGraphicsState = g.Save
            ' Moving the origin to pp and rotating by the negated Et.Angle lets the box and text
            ' be drawn centred on (0, 0); r is br re-centred on that origin.
            g.TranslateTransform(pp.X, pp.Y)
            g.RotateTransform(-Et.Angle)
            Dim r As Rectangle = New Rectangle(-br.Width / 2, -br.Height / 2, br.Width, br.Height)


            ' The fill is drawn before the text and the border after it, so the border stays on
            ' top of the text.
            Et.Back.Interieur.DrawRectangle(g, r)
            Dim s As New SolidBrush(Et.BackTexte.Interieur.Col1)
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            g.DrawString(Label, F, s, 0, 0, sf)
            s.Dispose()
            ' Only the zoom-scaled font was created here; Et.F is reused across calls and is not
            ' disposed.
            If Not F Is Et.F Then F.Dispose()
            Et.Back.Bord.DrawRectangle(g, r)

            ' Restoring the saved state undoes the translation and rotation for whatever is drawn
            ' next on g.
            g.Restore(lGraphicsState)

        End Sub

#End Region

#Region "Interface MyLinkableCode"

        ''' <summary>
        ''' Créer un lien entre un outil appelant et cet outil
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <returns>TRUE si le lien est créée</returns>
        ''' <remarks></remarks>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Accepts one Discretisable input while no stored key exists. On a real link Et is
            ' replaced and its TypeParent is copied from the fond's TP; with Affecte False the
            ' call only reports acceptance.
            If IO.Groupe = GroupeOutil.Discretisable Then

                If Parent.CleExiste(IOFond) = False Then
                    If Affecte = True Then
                        IOFond = IO.Cle
                        Call MyBase.SetLienIN(IO, True)
                        Et = New MyEtiquette
                        Et.TypeParent = GetIOFond.TP
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' No tool can be linked downstream of this one.
            Return False
        End Function

        ''' <summary>
        ''' Supprime le lien entre un outil IO et cet outil IN
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <remarks></remarks>
        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            ' Any Discretisable IO clears the link while the stored key exists, and Et is reset;
            ' RemoveLienOut clears the key but leaves Et as it is.
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) = True Then
                    MyBase.RemoveLienIn(IO)
                    IOFond = ""
                    Et = New MyEtiquette
                End If
            End If
        End Sub

        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) = True Then
                    MyBase.RemoveLienOut(IO)
                    IOFond = ""
                End If
            End If
        End Sub

#End Region

#Region "Serialisation"

        ''' <summary>
        ''' Each field listed by GetMembres is restored by name; an entry that is missing or cannot
        ''' be converted is skipped and keeps its value after construction.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType())
            For Each f As System.Reflection.FieldInfo In Membres
                Try
                    f.SetValue(Me, info.GetValue(f.Name, f.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType())
            For Each f As System.Reflection.FieldInfo In Membres
                info.AddValue(f.Name, f.GetValue(Me))
            Next
        End Sub

        ''' <summary>
        ''' Et is assigned by reference, so the copy and the original share one label object, and
        ''' later SetProprietes changes made through either show in both.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As New MyOutilEtiquettes

            o.IOFond = Me.IOFond
            o.Et = Me.Et

            o.Oc = Me.Parent
            o.Cle = Me.Cle
            o.Fils = CType(Me.Fils.Clone, ArrayList)
            o.Peres = CType(Me.Peres.Clone, ArrayList)
            o.Label = Me.Label
            o.DicoFond = CType(Me.DicoFond.Clone, Selrazo.Projet.Dico.MyDicoFonds)
            o.Position = Me.Position
            o.TailleIcon = Me.TailleIcon
            o.Opacite = Me.Opacite
            o.Police = Me.Police
            o.Groupe = Me.Groupe
            o.IsCodeAlreadySent = Me.IsCodeAlreadySent
            Return o
        End Function

#End Region
    End Class
End Namespace
