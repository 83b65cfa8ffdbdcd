' Models a text title drawn on a map: text that may hold &-macros, plus its style (font, colors,
' background, rotation, 3D halo, arc layout) and its placement. Draw expands MacroTexte into
' Texte, measures it and calls GetRectangle to place it. It then either hands off to Arc.Draw or
' paints the background, halo and text around PosTemp. GetRectangle leaves REtiq in page
' coordinates, which IsOnTitre and the parameterless GetBounds read, so both reflect the last
' Draw. SetProprietes shows a dialog and copies its edited mTitre back; serialization goes through
' MySerialiseur.
Imports Selrazo
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.MyImage
Imports Selrazo.Utilities.Fonctions
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Titres
    ''' <summary>
    ''' Caractérisation d'un titre pour une carte
    ''' </summary>
    <Serializable()> _
    Partial Public Class MyTitre
        Implements ICloneable, System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Macro names that GetTexte replaces, each written in a text with a leading &amp;.
        ''' </summary>
        Enum ListeMacrosVariables
            longdate
            longtime
            shortdate
            shorttime
            mois
            jour
            annee
            heure
            minute
            seconde
            milliseconde
            version
            os
            user
            domaine
            computer
        End Enum
        ''' <summary>
        ''' Tells GetRectangle where to put the title: Libre keeps Position, and the others pin it
        ''' to a corner or to the middle of the top or bottom edge of ParentBounds.
        ''' </summary>
        Public Enum TextePosition
            Libre
            GaucheHaut
            CentreHaut
            DroiteHaut
            GaucheBas
            CentreBas
            DroiteBas
        End Enum

        'Constructeur
        Sub New()
        End Sub

        'Propriétés
        Public Automatique As TextePosition = TextePosition.Libre
        Public Angle As Integer = 0
        ''' <summary>
        ''' Source text with macros; Draw overwrites Texte from it each time.
        ''' </summary>
        Public MacroTexte As String
        Public Align As StringAlignment = StringAlignment.Center
        Public Texte As String
        Public IsTitre As Boolean = True
        Public Back As New MyBackground
        Public F As New Font("Arial", 10, FontStyle.Bold)
        Public ForeColor As Color = Color.Black
        ''' <summary>
        ''' Used as the title centre only when Automatique is Libre or ParentBounds is empty;
        ''' PosTemp holds the centre actually used.
        ''' </summary>
        Public Position As New Point
        Public PosTemp As New Point
        ''' <summary>
        ''' REtiq is the text box in page coordinates, used for hit tests; RText is the same box
        ''' centred on the origin, drawn after translating to PosTemp and rotating by Angle degrees.
        ''' </summary>
        Public REtiq As New RectangleF
        Public RText As New RectangleF
        Public IsDrawable As Boolean = True
        Public ParentBounds As Rectangle
        ''' <summary>
        ''' Passed with each color to MyColor.OpacityColor for the halo and text brushes; the
        ''' background drawing here does not take it.
        ''' </summary>
        Public Opacite As Integer = 100
        Public Color3D As Color = Color.White
        Public Is3D As Boolean = False
        Public Epaisseur3D As Integer = 1
        Public IsArc As Boolean = False
        Public Arc As New MyTexteArc

        ''' <summary>
        ''' Returns True only when the dialog closes with OK, after its title has been copied in;
        ''' the dialog is disposed on both paths.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            'Récupérer les propriétés du titre
            Using fPTit As New Formes.Proprietes.DessinTitreProprietes(Me)
            Dim p1 As Point = Me.Position
            Dim p2 As Point = Me.PosTemp

            If fPTit.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'Reprise des propriétés du titre modifié
                GetProprietesFrom(fPTit.mTitre)
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        ''' <summary>
        ''' Copies text and style but not Position, ParentBounds, IsDrawable or the computed
        ''' rectangles; Back, F and Arc are taken through their Clone methods rather than as shared
        ''' references.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal T As MyTitre)

            MacroTexte = T.MacroTexte
            Texte = T.Texte
            IsTitre = T.IsTitre
            Back = T.Back.Clone
            F = T.F.Clone
            ForeColor = T.ForeColor
            Automatique = T.Automatique
            Align = T.Align
            Angle = T.Angle
            Opacite = T.Opacite
            Color3D = T.Color3D
            Is3D = T.Is3D
            Epaisseur3D = T.Epaisseur3D
            IsArc = T.IsArc
            Arc = T.Arc.Clone
        End Sub

        Public Function GetTexte(ByVal St As String) As String
            ' Nothing and "" return "" at once; further down, the checks against Nothing stop
            ' replacing if the text becomes empty.
            If St = Nothing Then Return ""
            Dim S1 As String = St
            ' Each macro becomes its current local value at call time, so the drawn text can
            ' change between draws; for example, "&user on &computer" becomes the user name and
            ' the machine name.
            If S1 <> Nothing Then S1 = S1.Replace("&longdate", Now.ToLongDateString)
            If S1 <> Nothing Then S1 = S1.Replace("&longtime", Now.ToLongTimeString)
            If S1 <> Nothing Then S1 = S1.Replace("&shortdate", Now.ToShortDateString)
            If S1 <> Nothing Then S1 = S1.Replace("&shorttime", Now.ToShortTimeString)
            If S1 <> Nothing Then S1 = S1.Replace("&mois", Now.Month.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&jour", Now.Day.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&annee", Now.Year.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&heure", Now.Hour.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&minute", Now.Minute.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&seconde", Now.Second.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&milliseconde", Now.Millisecond.ToString)

            ' &version is the runtime version as Major.Minor, and &os is the platform name
            ' followed by the OS major version.
            If S1 <> Nothing Then S1 = S1.Replace("&version", System.Environment.Version.Major.ToString & "." & System.Environment.Version.Minor.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&os", System.Environment.OSVersion.Platform.ToString & " " & System.Environment.OSVersion.Version.Major.ToString)
            If S1 <> Nothing Then S1 = S1.Replace("&user", System.Environment.UserName)
            If S1 <> Nothing Then S1 = S1.Replace("&domaine", System.Environment.UserDomainName)
            If S1 <> Nothing Then S1 = S1.Replace("&computer", System.Environment.MachineName)
            If S1 = Nothing Then S1 = ""
            S1 = RemplaceFormat(S1)
            Return S1
        End Function

        Public Sub Draw(ByVal g As Graphics)
            If Not IsDrawable Then Exit Sub

            ' Each call regenerates Texte from MacroTexte; an empty expansion draws nothing and
            ' leaves REtiq as it was.
            Texte = GetTexte(MacroTexte)
            If Texte = "" Then Exit Sub

            ' The size is measured with the font that GetFontExport returns. The plain branch
            ' switches back to that font to draw, and both branches end with F holding
            ' GetFontDessin's result.
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            Dim size As SizeF = g.MeasureString(Texte, F)

            GetRectangle(size)

            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

            If IsArc Then
                'Dessin sur un arc
                Arc.Draw(g, Me)
            Else
                'Dessin recal
                F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
                ' Saving the state lets Restore undo the translation, rotation and smoothing mode.
                ' Translating and then rotating turns RText, which is centred on the origin,
                ' around the title centre.
                Dim state As GraphicsState = g.Save
                g.TranslateTransform(PosTemp.X, PosTemp.Y)
                g.RotateTransform(Angle)

                'Dessine le background
                Back.Interieur.DrawRectangle(g, Rectangle.Round(RText))
                Back.Bord.DrawRectangle(g, Rectangle.Round(RText))

                'et l'inscription
                Dim drawFormat As New StringFormat
                ' Align places the text horizontally inside RText; vertically it is centred.
                drawFormat.Alignment = Align
                drawFormat.LineAlignment = StringAlignment.Center
                g.SmoothingMode = SmoothingMode.AntiAlias

                'Fond 3D
                If Is3D Then
                    Dim b As New SolidBrush(MyColor.OpacityColor(Color3D, Opacite))
                    ' Ring n paints the text in Color3D at the eight offsets (-n,-n), (-n,0),
                    ' (-n,n), (0,n), (n,n), (n,0), (n,-n) and (0,-n) by walking R around a square.
                    ' This builds an outline that the main text, drawn afterwards, covers.
                    For n As Integer = 1 To Epaisseur3D
                        Dim R As RectangleF = RText
                        R.Offset(-n, -n)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(0, n)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(0, n)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(n, 0)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(n, 0)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(0, -n)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(0, -n)
                        g.DrawString(Texte, F, b, R, drawFormat)
                        R.Offset(-n, 0)

                        g.DrawString(Texte, F, b, R, drawFormat)
                    Next
                    b.Dispose()
                End If


                Using bTexte As New SolidBrush(MyColor.OpacityColor(ForeColor, Opacite))
                    g.DrawString(Texte, F, bTexte, RText, drawFormat)
                End Using
                F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

                drawFormat.Dispose()
                g.Restore(state)
            End If
        End Sub

        ''' <summary>
        ''' Tests against REtiq from the last GetRectangle, an upright box that Angle does not turn.
        ''' </summary>
        Public Function IsOnTitre(ByVal x As Integer, ByVal y As Integer) As Boolean
            Return REtiq.Contains(x, y)
        End Function

        ''' <summary>
        ''' Places a text of size S: PosTemp is Position, or a corner or edge middle of ParentBounds
        ''' when Automatique says so; RText is centred on PosTemp, REtiq is RText on the page.
        ''' </summary>
        Public Sub GetRectangle(ByVal S As SizeF)
            Dim P As Point = Position
            ' A ParentBounds that is all zero counts as unset and falls back to Position.
            If Automatique <> TextePosition.Libre AndAlso Not ParentBounds.IsEmpty Then
                ' Example: with ParentBounds (0,0,200,100), S of 40x20 and DroiteBas, x = 200 - 5
                ' - 20 = 175 and y = 100 - 5 - 10 = 85. That gives PosTemp (175,85), RText
                ' (-20,-10,40,20) and REtiq (155,75,40,20).
                Dim Marge As Integer = 5
                Dim x As Single, y As Single
                Select Case Automatique
                    Case TextePosition.GaucheHaut, TextePosition.GaucheBas
                        x = ParentBounds.Left + Marge + S.Width / 2
                    Case TextePosition.DroiteHaut, TextePosition.DroiteBas
                        x = ParentBounds.Right - Marge - S.Width / 2
                    Case Else
                        x = ParentBounds.Left + ParentBounds.Width / 2.0F
                End Select
                Select Case Automatique
                    Case TextePosition.GaucheHaut, TextePosition.CentreHaut, TextePosition.DroiteHaut
                        y = ParentBounds.Top + Marge + S.Height / 2
                    Case Else
                        y = ParentBounds.Bottom - Marge - S.Height / 2
                End Select
                P = Point.Round(New PointF(x, y))
            End If
            PosTemp = P
            RText = New RectangleF(-S.Width / 2, -S.Height / 2, S.Width, S.Height)
            REtiq = RText
            REtiq.Offset(P)
        End Sub

        ''' <summary>
        ''' Size of the expanded text measured with g, at the origin.
        ''' </summary>
        Public Function GetBounds(ByVal g As Graphics) As Rectangle
            ' Measures with F as it currently is, without the export font, and rounds the size up
            ' to whole pixels; the position is not included.
            Dim S As SizeF = g.MeasureString(GetTexte(MacroTexte), F)
            Return New Rectangle(0, 0, CInt(Math.Ceiling(S.Width)), CInt(Math.Ceiling(S.Height)))
        End Function

        Public Function GetBounds() As Rectangle
            Return Rectangle.Round(REtiq)
        End Function

        Private Function GetColorSTR(ByVal C As Color) As String
            Return "rgb(" & C.R.ToString & "," & C.G.ToString & "," & C.B.ToString & ")"
        End Function

        ''' <summary>
        ''' Same copy as GetProprietesFrom without MacroTexte and Texte, so one title's style can be
        ''' applied to another without changing its wording.
        ''' </summary>
        Public Sub SetStyle(ByVal T As MyTitre)
            IsTitre = T.IsTitre
            Back = T.Back.Clone
            F = T.F.Clone
            ForeColor = T.ForeColor
            Automatique = T.Automatique
            Align = T.Align
            Angle = T.Angle
            Opacite = T.Opacite
            Color3D = T.Color3D
            Is3D = T.Is3D
            Epaisseur3D = T.Epaisseur3D
            IsArc = T.IsArc
            Arc = T.Arc.Clone
        End Sub

        ''' <summary>
        ''' Retourne une copie du titre
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Also copies the layout state, so the copy hit-tests where the original did until it
            ' is redrawn.
            Dim T As New MyTitre
            T.MacroTexte = MacroTexte
            T.Texte = Texte
            T.IsTitre = IsTitre
            T.Back = Back.Clone
            T.F = F.Clone
            T.ForeColor = ForeColor
            T.Position = Position
            T.REtiq = REtiq
            T.RText = RText
            T.PosTemp = PosTemp
            T.IsDrawable = IsDrawable
            T.Automatique = Automatique
            T.Align = Align
            T.ParentBounds = ParentBounds
            T.Angle = Angle
            T.Opacite = Opacite
            T.Color3D = Color3D
            T.Is3D = Is3D
            T.Epaisseur3D = Epaisseur3D
            T.IsArc = IsArc
            T.Arc = Arc.Clone
            Return T
        End Function

#Region "Sérialisation"
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Field defaults are in place before MySerialiseur.SetValues applies what info holds.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Pairs with the protected constructor, which reads info back through SetValues.
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region

    End Class
End Namespace
