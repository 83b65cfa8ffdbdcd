' Writes Background and Border statements for the linked discretisable background, and draws the
' tool as a box filled with the same settings. The fill lives in mBack, edited through
' SetProprietes and duplicated by Clone. The background link is the key IOFond in Parent, managed
' by SetLienIN and the RemoveLien methods. Validity and error reporting depend on that key
' resolving and on the background having Variables. GenereSyntaxe and GetSyntaxe share the
' IsCodeAlreadySent flag, so the background's syntax must be fetched before this tool's lines are
' generated.
Imports Selrazo.Projet.Dico
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte
Imports System.Xml.Serialization
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Dessin

Namespace Outils
    <Serializable()> _
    Public Class MyOutilRemplissageCouleurs
        Inherits MyOutilFactory
        Implements Interfaces.ISelectionnable

#Region "Déclarations"
        Private IOFond As String = ""
        ''' <summary>
        ''' Fill and border settings. Interieur supplies the Background syntax, Bord supplies the
        ''' Border syntax, and Draw paints the icon with the whole object.
        ''' </summary>
        Private mBack As New MyBackground

#End Region
#Region "Constructeur"
        Public Sub New()
            MyBase.New()
            Groupe = GroupeOutil.Selectionnable
            Outil = TypeOutil.RemplissageCouleurs
            Label = "Couleurs"
            FichierIcon = ""

        End Sub
#End Region
#Region "Propriétés privées"
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return CType(Parent.Item(IOFond), Interfaces.IDiscretisable)
        End Function
#End Region
#Region "Méthodes publiques"

        Public Overloads Overrides Sub SetProprietes()
            ' Opens mBack's simple background editing; this step does not need the link.
            mBack.SetBackgroundSimple()
        End Sub

        Public Function GenereSyntaxe() As String Implements Interfaces.ISelectionnable.GenereSyntaxe
            ' The flag is set before the text is built, so the two statements are written at most
            ' once per pass.
            If IsValide AndAlso IsCodeAlreadySent = False Then
                IsCodeAlreadySent = True
                Dim Code As String = ""

                ' Each statement ends with ' ;' and CR LF; the Border call passes an empty string
                ' as its argument.
                Code &= "  Background " & mBack.Interieur.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
                Code &= "  Border " & mBack.Bord.GetSyntaxeCOUCHEMSH("") & " ;" & vbCrLf
                Return Code
            End If
            Return ""
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            ' Returns the same value as IsValide, explicitly in both branches.
            If IsValide Then Return True Else Return False
        End Function

        Public Overrides Function IsValide() As Boolean
            ' AndAlso stops GetIOFond from being called when the key does not resolve.
            If Parent.CleExiste(IOFond) AndAlso _
                GetIOFond.Variables IsNot Nothing Then
                Return True
            End If
            Return False
        End Function

        Public Overrides Sub CatchException()
            ' The checks run in IsValide's order, and the first failing one throws with its
            ' message.
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ElseIf GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            End If
        End Sub

        ''' <summary>
        ''' Hands back the background's syntax only while the tool is valid and the flag is still
        ''' False.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements Interfaces.ISelectionnable.GetSyntaxe
            'Pour éviter une boucle infinie
            If IsValide AndAlso IsCodeAlreadySent = False Then
                Return GetIOFond.GetSyntaxe
            End If
            Return ""
        End Function

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim Tailletext As SizeF = g.MeasureString(Label, Police)
            ' The box is centred on Position, as wide as the larger of TailleIcon and the label
            ' width, and TailleIcon high. With Position (100, 50), TailleIcon 32 and a 60-pixel
            ' label, it spans X 70, Y 34, width 60, height 32.
            Bounds = New Rectangle(CInt(Position.X - Math.Max(TailleIcon, Tailletext.Width) / 2), CInt(Position.Y - TailleIcon / 2), _
                                   CInt(Math.Max(TailleIcon, Tailletext.Width)), TailleIcon)

            ' The rectangle path is filled through mBack and then disposed, because GraphicsPath
            ' holds unmanaged resources.
            Dim Fondforme As New Drawing2D.GraphicsPath()
            Fondforme.AddRectangle(Bounds)


            mBack.Draw(g, Fondforme, True)
            Fondforme.Dispose()

            ' The label is drawn in black and centred both ways on Position, so it sits in the
            ' middle of the box. The brush and the format are disposed after use.
            Dim br As New SolidBrush(Color.Black)
            Dim format As New StringFormat()
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            g.DrawString(Label, Police, br, Position.X, Position.Y, format)

            br.Dispose()
            format.Dispose()


        End Sub

#Region "Sérialisation"


        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Listed fields are restored by name; a failed read is ignored and the field keeps its
            ' initializer value, including the new MyBackground.
            Dim membres As ArrayList = MySerialiseur.GetMembres(MyBase.GetType)
            For Each finfo As Reflection.FieldInfo In membres
                Try
                    finfo.SetValue(Me, info.GetValue(finfo.Name, finfo.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub
        ' implémente l'interface System.Runtime.Serialization.ISerializable. 
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' Saves every listed field under its name, matching the names the protected
            ' constructor reads.
            Dim membres As ArrayList = MySerialiseur.GetMembres(MyBase.GetType)
            For Each finfo As Reflection.FieldInfo In membres
                info.AddValue(finfo.Name, finfo.GetValue(Me))
            Next
        End Sub
#End Region
#Region "Liens"
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            ' A discretisable tool is accepted only while no background is linked. With Affecte
            ' False the result is reported but IOFond stays unchanged.
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Not Parent.CleExiste(IOFond) Then
                If Affecte Then
                    IOFond = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                Return True
            Else
                Return False
            End If
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            ' Outgoing links are refused in every case.
            Return False
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            ' The link is removed only for a discretisable tool while IOFond resolves; IOFond is
            ' cleared after the base call.
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienIn(IO)
                IOFond = ""
            End If
        End Sub

        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienOut(IO)
                IOFond = ""
            End If
        End Sub
#End Region

        Public Overrides Function Clone() As Object
            ' mBack is replaced by its own Clone result. The lists are new instances with the same
            ' elements, and Oc points to this Parent.
            Dim Outil As New MyOutilRemplissageCouleurs
            '-- Propriétés de MyOutilFactory --
            Outil.IOFond = Me.IOFond
            Outil.mBack = CType(Me.mBack.Clone, MyBackground)
            '-- Propriétés de MyIO --
            Outil.Oc = Parent
            Outil.Cle = Cle
            Outil.Fils = CType(Fils.Clone, ArrayList)
            Outil.Peres = CType(Peres.Clone, ArrayList)
            Outil.Label = Label
            Outil.DicoFond = CType(DicoFond.Clone, MyDicoFonds)
            Outil.Position = Position
            Outil.TailleIcon = TailleIcon
            Outil.Opacite = Opacite
            Outil.Police = Police
            Outil.Groupe = Groupe
            Outil.IsCodeAlreadySent = IsCodeAlreadySent

            Return Outil
        End Function

#End Region

    End Class
End Namespace
