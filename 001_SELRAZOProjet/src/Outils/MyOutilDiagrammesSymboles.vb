' Defines a diagram tool that writes SetSymboles commands for the variables that carry a symbol,
' and draws itself on the canvas with the first such symbol as its icon. As in the sectors tool,
' SetProprietes fills Vars from the Diagramme form, here in symbol mode, and the links hold keys
' to a background source and an optional legend. GetSyntaxe returns the source's code and
' GenereSyntaxe this tool's lines plus the legend's. GenereSyntaxe sets IsCodeAlreadySent, after
' which both return empty. Draw falls back to the base icon whenever no symbol can be loaded.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Projet.Interfaces
Imports System.Windows.Forms
Imports Selrazo.Config
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Selrazo.Utilities.Formats
Namespace Outils
    <Serializable()> Public Class MyOutilDiagrammesSymboles : Inherits MyOutilFactory : Implements ISelectionnable, IDiagramme
        ''' <summary>
        ''' Variables chosen in the dialog, each of which may hold a symbol in mSymbol; the field is
        ''' Nothing until the dialog is accepted.
        ''' </summary>
        Dim Vars As Selrazo.Carte.Base.Variables.MyVariables
        Dim mBack As New MyBackground
        Dim mBack2 As New MyBackground
        Dim IOFond As String
        Dim IOLegendeDiag As String
        Public Sub New()
            Outil = Declarations.TypeOutil.Symboles
            Label = "Symboles"
            Groupe = Declarations.GroupeOutil.Selectionnable
            FichierIcon = "Symboles.mis"

            ' Both fills use a radial gradient, the first starting from violet and the second from
            ' gold.
            mBack.Interieur.Col1 = Color.Violet
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.Radial
            mBack2.Interieur.Col1 = Color.Gold
            mBack2.Interieur.IsDegrade = True
            mBack2.Interieur.BackDegrade = IInterieur.TypeDegrade.Radial
        End Sub
        Private Function GetIOFond() As IDiscretisable
            Return Parent.Item(IOFond)
        End Function
        Private Function GetIOLegendeDiag() As ILegendeDiagramme
            Return Parent.Item(IOLegendeDiag)
        End Function

#Region "Dialogue avec l'utilisateur pour définir les variables"
        Public Overrides Sub SetProprietes()
            'Si pas Parent alors pas d'objet fond de carte, alors on ouvre pas la fenetre et pas de propriété à définir 
            If Not Parent.CleExiste(IOFond) Then
                Exit Sub
            End If
            'S'il existe, on regarde si le fond actif existe
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Exit Sub
            End If
            'S'il existe, on regarde si la variable Variables est bien définie
            If GetIOFond.DicoFond.ActiveFond.Variables Is Nothing Then
                Exit Sub
            End If
            'Alors on crée une copie de ces variables.
            'Attention : Les variables sont celles du MyObjet et non celles de la carte
            Dim Vars As New Carte.Base.Variables.MyVariables
            Vars.AddImport(GetIOFond.DicoFond.ActiveFond.Variables)
            Dim Dial As New Formes.Diagramme(Vars)
            ' Same form as the sectors tool, switched to symbol mode before it is shown; this is
            ' the only difference in this method.
            Dial.IsSymbole = True
            If Dial.ShowDialog() = DialogResult.OK Then
                ' Me is needed because the local Vars hides the field; cancelling keeps the
                ' earlier selection.
                Me.Vars = Dial.Vars.GetVarsSupPotentielles
            End If
        End Sub
#End Region

#Region "Méthodes dédiées à la création du code coucheMSH"

        ''' <summary>
        ''' Variables without a symbol are skipped. With three selected and two holding a symbol,
        ''' two "  SetSymboles ... ;" lines are written, then the legend's code if a legend is
        ''' linked. The flag is set first, so later calls return an empty string while it stays set.
        ''' </summary>
        Public Function GenereSyntaxe() As String Implements ISelectionnable.GenereSyntaxe
            If IsValide() Then
                If Not IsCodeAlreadySent Then
                    IsCodeAlreadySent = True
                    Dim DefinitSyntaxe As String = ""
                    Dim i As Integer
                    Dim mVar As Carte.Base.Variables.MyVariable
                    For i = 0 To Vars.Count - 1
                        mVar = Vars.Item(i)
                        If Not mVar.mSymbol Is Nothing Then
                            DefinitSyntaxe += "  SetSymboles " & mVar.GetSyntaxeCOUCHEMSH & " ;" + vbCrLf
                        End If
                    Next
                    If Parent.CleExiste(IOLegendeDiag) Then
                        DefinitSyntaxe += GetIOLegendeDiag.GetSyntaxe
                    End If
                    Return DefinitSyntaxe
                End If
            End If
            Return ""
        End Function
        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Validity does not require a symbol, so a valid tool with none writes only the legend
        ''' part; CatchException adds that check.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Not Parent.CleExiste(IOFond) Then
                Return False
            End If
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Return False
            End If
            If Vars Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Applies IsValide's checks in the same order, then also demands at least one variable
        ''' with a symbol.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet", Me)
            End If
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet", Me)
            End If
            If Vars Is Nothing Then
                Throw New MyTransformerException("Aucune variable n'est présente dans le fond de carte utilisé comme source de données", Me)
            End If
            If Not HasSymboles() Then
                Throw New MyTransformerException("Aucun symbole n'a été défini", Me)
            End If
        End Sub
#End Region
        ''' <summary>
        ''' Stops at the first variable with a symbol. When Vars holds no symbol, the loop ends and
        ''' the function returns its default, False.
        ''' </summary>
        Private Function HasSymboles() As Boolean
            If Vars Is Nothing Then
                Return False
            End If
            Dim i As Integer
            Dim mVar As Carte.Base.Variables.MyVariable
            For i = 0 To Vars.Count - 1
                mVar = Vars.Item(i)
                If Not mVar.mSymbol Is Nothing Then
                    Return True
                End If
            Next

        End Function
        ''' <summary>
        ''' Returns the file of the first symbol found, or an empty string. It reads Vars directly,
        ''' so Draw calls HasSymboles first to make sure Vars exists.
        ''' </summary>
        Private Function GetFichierFirstSymbole() As String
            Dim i As Integer
            Dim mVar As Carte.Base.Variables.MyVariable
            For i = 0 To Vars.Count - 1
                mVar = Vars.Item(i)
                If Not mVar.mSymbol Is Nothing Then
                    Return mVar.mSymbol.Fichier
                End If
            Next
            Return ""
        End Function
        ''' <summary>
        ''' Draws the first symbol as the icon. It falls back to the base drawing when there is no
        ''' symbol, its file is absent, or loading yields no symbol.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            If Not HasSymboles() Then
                MyBase.Draw(g)
                Exit Sub
            End If
            If Not File.Exists(GetFichierFirstSymbole()) Then
                MyBase.Draw(g)
                Exit Sub
            End If
            Dim mMIS As New MIS.MyMIS
            Dim OldState As GraphicsState
            ' A load failure is swallowed here, and the Symbol check below then chooses the
            ' fallback.
            Try
                mMIS.Lance(GetFichierFirstSymbole)
            Catch ex As Exception

            End Try
            If mMIS.Symbol Is Nothing Then
                MyBase.Draw(g)
                Exit Sub
            End If
            Dim TailleTexte As SizeF
            TailleTexte = g.MeasureString(Label, Police)
            ' Square of side TailleIcon centred on Position; Position (100, 50) with TailleIcon 32
            ' gives (84, 34, 32, 32).
            Bounds = New Rectangle(Position.X - TailleIcon / 2, Position.Y - TailleIcon / 2, TailleIcon, TailleIcon)

            Dim MyFont As Font = Police
            Dim MyPosition As PointF = Position
            Dim MyRec As Rectangle = Bounds

            ' The state is saved so that Restore undoes the translation below and later drawing is
            ' unaffected.
            OldState = g.Save()
            g.TranslateTransform(MyPosition.X, MyPosition.Y)
            ' Bounds shifted into the translated frame, giving (-16, -16, 32, 32) for the numbers
            ' above, so the symbol stays centred on Position.
            Dim MyRec2 As New RectangleF(Bounds.X - MyPosition.X, Bounds.Y - MyPosition.Y, Bounds.Width, Bounds.Height)
            mMIS.Symbol.Draw(g, MyRec2, SmoothingMode.HighQuality)
            Dim SB As New SolidBrush(Color.Black)
            Dim st As New StringFormat
            st.Alignment = StringAlignment.Center
            st.LineAlignment = StringAlignment.Center
            ' Both alignments are centred on the translated origin, so the label's centre sits on
            ' Position, over the symbol.
            g.DrawString(Label, Police, SB, 0, 0, st)
            SB.Dispose()
            st.Dispose()
            g.Restore(OldState)
        End Sub
#Region "IO"
        ''' <summary>
        ''' A Discretisable tool becomes the source and a LegendeDiagramme tool the legend, each
        ''' only while its slot is empty; Affecte False just tests. Other cases end without Return
        ''' and give False.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            End If
            If IO.Groupe = Declarations.GroupeOutil.LegendeDiagramme Then
                If Not Parent.CleExiste(IOLegendeDiag) Then
                    If Affecte Then
                        IOLegendeDiag = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' This tool ends a chain: no output link is accepted.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' When the slot for the tool's group is linked, the base link is removed and the key is
        ''' cleared without comparing it with IO.Cle; an empty slot changes nothing.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    Exit Sub
                End If
                MyBase.RemoveLienIn(IO)
                IOFond = ""
            End If
            If IO.Groupe = Declarations.GroupeOutil.LegendeDiagramme Then
                If Not Parent.CleExiste(IOLegendeDiag) Then
                    Exit Sub
                End If
                MyBase.RemoveLienIn(IO)
                IOLegendeDiag = ""
            End If
        End Sub
        ''' <summary>
        ''' Handles the slots as RemoveLienIn does, but uses the base output removal.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    Exit Sub
                End If
                MyBase.RemoveLienOut(IO)
                IOFond = ""
            End If
            If IO.Groupe = Declarations.GroupeOutil.LegendeDiagramme Then
                If Not Parent.CleExiste(IOLegendeDiag) Then
                    Exit Sub
                End If
                MyBase.RemoveLienOut(IO)
                IOLegendeDiag = ""
            End If
        End Sub


#End Region

        ''' <summary>
        ''' Returns the source's code, not this tool's, and does not set the flag. After
        ''' GenereSyntaxe has run it returns an empty string, so it has to be called first.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As System.String Implements ISelectionnable.GetSyntaxe
            If IsValide() Then
                If Not IsCodeAlreadySent Then
                    Return GetIOFond.GetSyntaxe
                End If
            End If
            Return ""
        End Function

#Region "Serialisation"
        ''' <summary>
        ''' Restores each field listed by MySerialiseur.GetMembres; a missing or unreadable entry is
        ''' skipped, and the field keeps the constructor's value.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            Dim TypeDeOutil As Type = Me.GetType
            Dim ListeDesMembres As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(TypeDeOutil)
            Dim mField As System.Reflection.FieldInfo
            For Each mField In ListeDesMembres
                Try
                    mField.SetValue(Me, info.GetValue(mField.Name, mField.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Stores the same field list under each field's name so the constructor above can read it
        ''' back.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            Dim TypeDeOutil As Type = Me.GetType
            Dim ListeDesMembres As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(TypeDeOutil)
            Dim mField As System.Reflection.FieldInfo
            For Each mField In ListeDesMembres
                info.AddValue(mField.Name, mField.GetValue(Me))
            Next
        End Sub
        ''' <summary>
        ''' Copies the fields and the base state by hand. Vars and the fills are cloned, the keys
        ''' and Parent are shared, Fils and Peres are new lists with the same entries, DicoFond is
        ''' cloned and IsCodeAlreadySent carries over.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim Objet As New MyOutilDiagrammesSymboles

            If Vars IsNot Nothing Then
                Objet.Vars = DirectCast(Vars.Clone, Carte.Base.Variables.MyVariables)
            End If
            Objet.IOFond = IOFond
            Objet.IOLegendeDiag = IOLegendeDiag
            Objet.mBack = mBack.Clone
            Objet.mBack2 = mBack2.Clone

            Objet.Oc = Me.Parent
            Objet.Cle = Me.Cle
            Objet.Fils = DirectCast(Me.Fils.Clone, ArrayList)
            Objet.Peres = DirectCast(Me.Peres.Clone, ArrayList)
            Objet.Label = Me.Label
            Objet.DicoFond = DirectCast(Me.DicoFond.Clone, Dico.MyDicoFonds)
            Objet.Position = Me.Position
            Objet.TailleIcon = Me.TailleIcon
            Objet.Opacite = Me.Opacite
            Objet.Police = Me.Police
            Objet.Groupe = Me.Groupe
            Objet.IsCodeAlreadySent = Me.IsCodeAlreadySent

            Return Objet

        End Function

#End Region

    End Class
End Namespace
