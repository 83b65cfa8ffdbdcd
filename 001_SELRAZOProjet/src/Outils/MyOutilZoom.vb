' Writes one Zoom statement in one of four modes: the current selection, an explicit rectangle, or
' a centre with a percentage given either in map coordinates or in longitude and latitude.
' SetProprietes lets a dialog choose the mode and values, IsValide and CatchException check them
' per mode, and GenereSyntaxe turns them into text. The tool must be linked to a discretisable
' background, whose key IOFond in Parent is set by SetLienIN and cleared by the RemoveLien
' methods. GenereSyntaxe sets IsCodeAlreadySent, so GetSyntaxe, which returns the background's
' syntax, must run first in a pass.
Imports Selrazo.Projet.Dico
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte
Imports System.Xml.Serialization
Imports Selrazo.Windows.Forms

Namespace Outils
    <Serializable()> _
    Public Class MyOutilZoom
        Inherits MyOutilFactory
        Implements Interfaces.ISelectionnable

#Region "Déclarations"
        ''' <summary>
        ''' Rectangle used in Coordonnees mode. It starts empty, so that mode stays invalid until
        ''' the dialog supplies a positive width and height.
        ''' </summary>
        Private BoundsZoom As New RectangleF
        ''' <summary>
        ''' Centre used by both centre modes: X and Y in Centre_XY_PCT, longitude and latitude in
        ''' Centre_LL_PCT.
        ''' </summary>
        Private PointZoom As New PointF
        Private IOFond As String = ""
        ''' <summary>
        ''' Current mode. Selection is the default; it needs no values and is valid as soon as the
        ''' background is linked.
        ''' </summary>
        Private mType As TypeZoom = TypeZoom.Selection
        ''' <summary>
        ''' Zoom percentage for the two centre modes. It starts at 100 and must be at least 5 to
        ''' pass validation.
        ''' </summary>
        Private mPct As Integer = 100

#End Region
#Region "Constructeur"
        Public Sub New()
            MyBase.New()
            Outil = TypeOutil.Zoom
            Label = "Zoom"
            FichierIcon = "Loupe.mis"
            Groupe = GroupeOutil.Selectionnable
        End Sub

        ''' <summary>
        ''' The zoom dialog opens on the current mode and values; on OK the checked mode and the values
        ''' it has read are kept.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            ' The dialog is seeded with every current value, so values for the other modes survive
            ' a change of mode.
            Dim F As New Formes.Zoom(mType, BoundsZoom, PointZoom, mPct)
            If F.ShowDialog = DialogResult.OK Then
                ' The If tests run in order, so if more than one box were checked the last one
                ' tested would win. Selection leaves BoundsZoom, PointZoom and mPct untouched.
                If F.IsSelection.Checked Then mType = TypeZoom.Selection
                If F.IsCoordonnees.Checked Then mType = TypeZoom.Coordonnees : BoundsZoom = F.BoundsZoom
                ' Both centre modes take the point and the percentage from the dialog.
                If F.IsCentreXY.Checked Then mType = TypeZoom.Centre_XY_PCT : PointZoom = F.PtZoom : mPct = F.mPct
                If F.IsCentreLL.Checked Then mType = TypeZoom.Centre_LL_PCT : PointZoom = F.PtZoom : mPct = F.mPct
            End If
            ' Runs whatever the result; on Cancel every field keeps its previous value.
            F.Close()
        End Sub
#End Region
#Region "Propriétés privées"
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return CType(Parent.Item(IOFond), Interfaces.IDiscretisable)
        End Function
#End Region
#Region "Méthodes publiques"
        Public Function GenereSyntaxe() As String Implements Interfaces.ISelectionnable.GenereSyntaxe
            If IsValide AndAlso IsCodeAlreadySent = False Then
                ' The flag is set first, so only the first call in a pass returns the statement.
                IsCodeAlreadySent = True
                Dim Code As String = ""
                ' A mode outside the four cases adds nothing and leaves Code empty.
                Select Case mType
                    Case TypeZoom.Selection
                        Code &= "  Zoom Selection ;" & vbCrLf
                    Case TypeZoom.Coordonnees
                        ' ToString uses the invariant culture, so the decimal separator is always
                        ' a dot whatever the machine settings; for example, 12.5 comes out as "12.5".
                        Code &= "  Zoom X = " & BoundsZoom.X.ToString(Globalization.CultureInfo.InvariantCulture) & " Y = " & BoundsZoom.Y.ToString(Globalization.CultureInfo.InvariantCulture) & _
                                " Width = " & BoundsZoom.Width.ToString(Globalization.CultureInfo.InvariantCulture) & " Height = " & BoundsZoom.Height.ToString(Globalization.CultureInfo.InvariantCulture) & " ;" & vbCrLf
                    Case TypeZoom.Centre_XY_PCT
                        ' For example, a centre at (2.5, 48) at 150 percent gives Zoom CentreX =
                        ' 2.5 CentreY = 48 Pct = 150 ;. mPct is an Integer, so its plain ToString
                        ' has no decimal separator to vary.
                        Code &= "  Zoom CentreX = " & PointZoom.X.ToString(Globalization.CultureInfo.InvariantCulture) & " CentreY = " & PointZoom.Y.ToString(Globalization.CultureInfo.InvariantCulture) & _
                                " Pct = " & mPct.ToString & " ;" & vbCrLf
                    Case TypeZoom.Centre_LL_PCT
                        ' Longitude comes from PointZoom.X and latitude from PointZoom.Y.
                        Code &= "  Zoom Longitude = " & PointZoom.X.ToString(Globalization.CultureInfo.InvariantCulture) & " Latitude = " & PointZoom.Y.ToString(Globalization.CultureInfo.InvariantCulture) & _
                                " Pct = " & mPct.ToString & " ;" & vbCrLf

                End Select

                Return Code
            End If
            Return ""
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            ' The invalid path has no Return and yields False, the Boolean default.
            If IsValide Then Return True
        End Function

        Public Overrides Function IsValide() As Boolean
            ' Validity needs the link and Variables first, then the condition of the current mode.
            If Parent.CleExiste(IOFond) AndAlso _
              GetIOFond.Variables IsNot Nothing Then
                Select Case mType
                    Case TypeZoom.Selection
                        Return True
                    Case TypeZoom.Coordonnees
                        ' And evaluates both sides, and both must be positive: a width of 10 with
                        ' a height of 0 fails.
                        If BoundsZoom.Width > 0 And BoundsZoom.Height > 0 Then Return True
                    Case TypeZoom.Centre_LL_PCT
                        ' A value of 5 passes and 4 fails, which matches the mPct < 5 test in
                        ' CatchException.
                        If mPct >= 5 Then Return True
                    Case TypeZoom.Centre_XY_PCT
                        If mPct >= 5 Then Return True
                End Select
            End If
            Return False
        End Function

        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ElseIf GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)

            End If
            ' These checks are reached only after the link checks above pass, and Selection has no
            ' further condition.
            Select Case mType
                Case TypeZoom.Selection
                Case TypeZoom.Coordonnees
                    ' A zero or negative size throws here, as IsValide rejects both.
                    If BoundsZoom.Width <= 0 Or BoundsZoom.Height <= 0 Then _
                        Throw New MyTransformerException("Les dimensions doivent être positives.", Me)
                Case TypeZoom.Centre_XY_PCT
                    ' The same lower bound applies to both centre modes; mPct 4 throws here, and
                    ' mPct 5 does not.
                    If mPct < 5 Then _
                        Throw New MyTransformerException("Le facteur de zoom doit être supérieur à 5 %.", Me)
                Case TypeZoom.Centre_LL_PCT
                    If mPct < 5 Then _
                        Throw New MyTransformerException("Le facteur de zoom doit être supérieur à 5 %.", Me)

            End Select
        End Sub


#Region "Sérialisation"


        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Listed fields such as mType and mPct are restored by name; a failed read leaves the
            ' field at its initializer value.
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
            ' Stores every listed field under its name for the protected constructor to read back.
            Dim membres As ArrayList = MySerialiseur.GetMembres(MyBase.GetType)
            For Each finfo As Reflection.FieldInfo In membres
                info.AddValue(finfo.Name, finfo.GetValue(Me))
            Next
        End Sub
#End Region
#Region "Liens"
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            ' A discretisable tool is accepted only while no background is linked. Affecte False
            ' only tests the link.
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
            ' This tool never accepts an outgoing link.
            Return False
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            ' Removes through the base class and clears IOFond, but only for a discretisable tool
            ' while a background is linked.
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
            ' All zoom values are structures or value types, so assigning them copies them. The
            ' lists are new instances with the same elements, and the copy shares this Parent.
            Dim Outil As New MyOutilZoom
            '-- Propriétés de MyOutilFactory --
            Outil.mType = Me.mType
            Outil.PointZoom = Me.PointZoom
            Outil.mPct = Me.mPct
            Outil.BoundsZoom = Me.BoundsZoom
            Outil.IOFond = Me.IOFond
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

        ''' <summary>
        ''' Returns the background's syntax only while the tool is valid and GenereSyntaxe has not
        ''' yet set the flag.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements Interfaces.ISelectionnable.GetSyntaxe
            'Pour éviter une boucle infinie
            If IsValide AndAlso IsCodeAlreadySent = False Then
                Return GetIOFond.GetSyntaxe
            End If
            Return ""
        End Function

#End Region
        ''' <summary>
        ''' Values 0 to 3 choose the branch in GenereSyntaxe, IsValide and CatchException;
        ''' Selection, with value 0, is the initial value of mType.
        ''' </summary>
        Public Enum TypeZoom As Integer
            Selection = 0
            Coordonnees = 1
            Centre_XY_PCT = 2
            Centre_LL_PCT = 3
        End Enum
    End Class
End Namespace
