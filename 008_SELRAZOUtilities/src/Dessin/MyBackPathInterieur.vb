' Defines a fill style made of two colours, an opacity, an optional gradient or hatch and a spot
' centre, plus an attached icon; it turns these into a GDI+ brush and fills paths, regions,
' rectangles, ellipses, arcs, pies and arrow curves. Styles are built from parsed command options,
' table rows, a dialog, a byte record or XML, and written back out as XML or as option text. A
' shared catalogue rebuilt by GetListe merges presets from an embedded XML list resource with user
' files named Back.<name>.xml in the COULEURS library folder. The catalogue keeps names, built-in
' flags, loaded objects and 48×24 preview bitmaps at matching indices. Open, NomExist, GetName and
' IsNamed all read that catalogue, and SaveXML rebuilds it after writing a file.
Imports SELRAZO.Config
Imports SELRAZO.Parseur
Imports SELRAZO.Config.Formats.MSH
Imports SELRAZO.Utilities.Serialisation
Imports SELRAZO.Utilities.Formes.Proprietes
Imports SELRAZO.Windows.Forms
Imports System.XML.XPath
Imports System.XML
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization

Namespace Dessin

    <Serializable()> _
    Partial Public Class MyBackPathInterieur
        Implements ICloneable, ISerializable, IBack

#Region "Class variables..."
        ''' <summary>
        ''' Name used to look the style up in the shared catalogue and to build its file name. Empty
        ''' means unnamed, and IsNamed may fill it from a matching catalogue entry.
        ''' </summary>
        Public Nom As String
        ''' <summary>
        ''' Main colour: the solid fill, the gradient start or spot centre colour, and the hatch
        ''' foreground. Every brush applies Opacite to it first.
        ''' </summary>
        Public mCol1 As Color
        ''' <summary>
        ''' Second colour: the gradient end or spot surround colour and the hatch background. Solid
        ''' fills ignore it, and Egale and the XML writers only look at it when a gradient or hatch
        ''' is on.
        ''' </summary>
        Public mCol2 As Color
        ''' <summary>
        ''' Gradient kind that GetLinearGradientBrush switches on. It only matters when mIsDegrade
        ''' is set.
        ''' </summary>
        Public mBackDegrade As IBack.TypeDegrade
        ''' <summary>
        ''' Passed as the focus argument of SetSigmaBellShape, and only for the SpotH and SpotV
        ''' gradient kinds.
        ''' </summary>
        Public mBackDegradeSigma As Single
        ''' <summary>
        ''' Passed as the scale argument of SetSigmaBellShape, and only for SpotH and SpotV.
        ''' </summary>
        Public mBackDegradeVitesse As Single
        ''' <summary>
        ''' When false, every Draw method returns without painting, and the option text becomes just
        ''' IsVide.
        ''' </summary>
        Public mIsBack As Boolean
        ''' <summary>
        ''' Checked before mIsHachure in GetBrush, so a style with both flags set paints a gradient.
        ''' </summary>
        Public mIsDegrade As Boolean
        Public mIsHachure As Boolean
        Public mTypeHachure As System.Drawing.Drawing2D.HatchStyle
        ''' <summary>
        ''' Opacity percentage handed to MyColor.OpacityColor for both colours. The table import
        ''' replaces values outside 0..100 with 100, and the XML writers leave it out when it equals
        ''' 100.
        ''' </summary>
        Public mOpacite As Integer
        ''' <summary>
        ''' Icon carried with the style: it is copied, cloned, drawn and mapped to table variables
        ''' alongside the fill settings.
        ''' </summary>
        Public mIcone As MyBackIcone
        ''' <summary>
        ''' Spot centre as percentages of the fill rectangle. The Spot gradient is the only one that
        ''' reads it, and the table import falls back to 50,50.
        ''' </summary>
        Public mCentre As Point
        ''' <summary>
        ''' Sorted catalogue names, built by GetListe. Index i here matches index i in
        ''' ListeAssembly, ListeObjet and ImageListeImages.
        ''' </summary>
        Public Shared Liste As ArrayList
        ''' <summary>
        ''' Preview bitmaps of 48×24 pixels, one per catalogue entry, in the same order as Liste.
        ''' </summary>
        Public Shared ImageListeImages As ArrayList

        ''' <summary>
        ''' Carries the progress and warning lines that SetProcOptions emits through onInfoLog.
        ''' </summary>
        Public Event InfoLog(ByVal Info As String)

        ''' <summary>
        ''' These properties only read and write the matching public m-fields, so setting either one
        ''' has the same effect.
        ''' </summary>
        Public Property Col1() As Color Implements IBack.Col1
            Get
                Return mCol1
            End Get
            Set(ByVal value As Color)
                mCol1 = value
            End Set
        End Property
        Public Property Col2() As Color Implements IBack.Col2
            Get
                Return mCol2
            End Get
            Set(ByVal value As Color)
                mCol2 = value
            End Set
        End Property
        Public Property BackDegrade() As IBack.TypeDegrade Implements IBack.BackDegrade
            Get
                Return mBackDegrade
            End Get
            Set(ByVal value As IBack.TypeDegrade)
                mBackDegrade = value
            End Set
        End Property
        Public Property BackDegradeSigma() As Single Implements IBack.BackDegradeSigma
            Get
                Return mBackDegradeSigma
            End Get
            Set(ByVal value As Single)
                mBackDegradeSigma = value
            End Set
        End Property
        Public Property BackDegradeVitesse() As Single Implements IBack.BackDegradeVitesse
            Get
                Return mBackDegradeVitesse
            End Get
            Set(ByVal value As Single)
                mBackDegradeVitesse = value
            End Set
        End Property
        Public Property IsBack() As Boolean Implements IBack.IsBack
            Get
                Return mIsBack
            End Get
            Set(ByVal value As Boolean)
                mIsBack = value
            End Set
        End Property
        Public Property IsDegrade() As Boolean Implements IBack.IsDegrade
            Get
                Return mIsDegrade
            End Get
            Set(ByVal value As Boolean)
                mIsDegrade = value
            End Set
        End Property
        Public Property IsHachure() As Boolean Implements IBack.IsHachure
            Get
                Return mIsHachure
            End Get
            Set(ByVal value As Boolean)
                mIsHachure = value
            End Set
        End Property
        Public Property TypeHachure() As System.Drawing.Drawing2D.HatchStyle Implements IBack.TypeHachure
            Get
                Return mTypeHachure
            End Get
            Set(ByVal value As System.Drawing.Drawing2D.HatchStyle)
                mTypeHachure = value
            End Set
        End Property
        Public Property Opacite() As Integer Implements IBack.Opacite
            Get
                Return mOpacite
            End Get
            Set(ByVal value As Integer)
                mOpacite = value
            End Set
        End Property
        Public Property Centre() As Point Implements IBack.Centre
            Get
                Return mCentre
            End Get
            Set(ByVal value As Point)
                mCentre = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Delegates to the Boolean constructor with True. The serialization constructor also goes
        ''' through here before it loads its stored values.
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub

#Region "Interface COULEURS"
        ''' <summary>
        ''' Runs the BACK command. It checks the target name, optionally seeds this style from an
        ''' existing one named by OUVRE NOM, applies the ARRIEREPLAN option on top, saves the result
        ''' under the NOM value and logs the elapsed time. Any failed name check throws
        ''' MyErreurException before anything is written.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim St As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc BACK, " & St.ToLongDateString & " " & St.ToLongTimeString)
            onInfoLog("")
            ' NOM must be present and non-empty. The present-but-empty case is caught separately
            ' just below.
            If Not P.Item("NOM").IsInit Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un arrière plan")
            End If
            Dim NomBack As String = P.Item("NOM").GetString
            If NomBack = "" Then
                Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un arrière plan")
            Else
                ' Without REPLACE, an existing user or built-in name is refused. With REPLACE,
                ' only names that match an embedded resource are refused, so user files can be
                ' overwritten.
                If Not P.Item("REPLACE").IsInit Then
                    If NomExist(NomBack) Then
                        Throw New MyErreurException("l'arrière plan " & NomBack & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                    End If
                Else
                    If IsAssembly(NomBack) Then
                        Throw New MyErreurException("l'arrière plan " & NomBack & " est un interne à Cynorel et ne peut pas être modifié.")
                    End If
                End If
            End If
            Dim mBackRef As MyBackPathInterieur
            ' A missing OUVRE source only logs a warning, and the command goes on from the current
            ' values.
            If P.Item("OUVRE").IsInit Then
                If P.Item("OUVRE").Args("NOM").IsInit Then
                    If NomExist(P.Item("OUVRE").Args("NOM").GetString) Then
                        mBackRef = MyBackPathInterieur.Open(P.Item("OUVRE").Args("NOM").GetString)
                        If Not mBackRef Is Nothing Then
                            GetProprietesFromBackground(mBackRef)
                        End If
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "L'arrière plan prédéfini " & P.Item("OUVRE").Args("NOM").GetString & " n'existe pas.")
                    End If
                End If
            End If
            ' Passing Me as the default makes the ARRIEREPLAN arguments change this object
            ' directly. When that option names a stored style, the returned object is that style,
            ' and the next call copies all of it over this one.
            mBackRef = GetBackFromOption(P.Item("ARRIEREPLAN"), "", Me)
            GetProprietesFromBackground(mBackRef)
            ' SaveXML stores the file under NomBack and rebuilds the catalogue, which also puts
            ' NomBack back into Nom after the copy above set it to the source name.
            SaveXML(NomBack)
            onInfoLog("NOTE:" & vbTab & "L'arrière plan " & NomBack & " est créé.")
            ' Elapsed time since the St timestamp taken at entry, formatted by FormatIntervalTemps
            ' for the closing log line.
            Dim Duration As System.TimeSpan = System.DateTime.Now.Subtract(St)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc BACK, le traitement a pris : " & FormatIntervalTemps(Duration))
            onInfoLog("")
        End Sub
        ''' <summary>
        ''' Single place where InfoLog is raised, so subclasses and callers in this class share one
        ''' log channel.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub
        ''' <summary>
        ''' Error that stops the command. The overload taking an option puts an ERREUR-tagged line
        ''' naming the option before the message line.
        ''' </summary>
        Private Class MyErreurException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            ''' <summary>
            ''' Builds two lines, each starting with ERREUR and a tab. The first names Op and says
            ''' processing stops; the second carries the message.
            ''' </summary>
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & _
                           "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
        ''' <summary>
        ''' Warning counterpart of MyErreurException. Its option overload says processing continues
        ''' and tags both lines with ATTENTION.
        ''' </summary>
        Private Class MyAttentionException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & _
                           "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Same as the prefixed overload with an empty prefix.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH() As String
            Return GetSyntaxeCOUCHEMSH("")
        End Function
        ''' <summary>
        ''' Builds option text that a later parse can turn back into this style. Each key gets
        ''' Prefix, and the string starts with a space. For example, with IsBack False and Prefix
        ''' "F" the result is " FIsVide". Colours are written as Transparent or by the name of the
        ''' nearest named colour from MyColor, so exact RGB values are not kept.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String) As String
            GetSyntaxeCOUCHEMSH = " "
            If IsBack Then
                If Col1.Equals(Color.Transparent) Then
                    GetSyntaxeCOUCHEMSH &= Prefix & "COLOR1 = Transparent "
                Else
                    GetSyntaxeCOUCHEMSH &= Prefix & "COLOR1 = " & MyColor.GetNearestNamedColor(Col1).Name & " "
                End If
                If Col2.Equals(Color.Transparent) Then
                    GetSyntaxeCOUCHEMSH &= Prefix & "COLOR2 = Transparent "
                Else
                    GetSyntaxeCOUCHEMSH &= Prefix & "COLOR2 = " & MyColor.GetNearestNamedColor(Col2).Name & " "
                End If
                GetSyntaxeCOUCHEMSH &= Prefix & "OPACITE = " & Opacite.ToString & " "
                ' The flag key and the kind key are written together, so the gradient kind only
                ' travels when the gradient is on. The hatch block below follows the same rule.
                If IsDegrade Then
                    GetSyntaxeCOUCHEMSH &= Prefix & "IsDegrade "
                    GetSyntaxeCOUCHEMSH &= Prefix & "DEGRADE = " & BackDegrade.ToString & " "
                End If
                If IsHachure Then
                    GetSyntaxeCOUCHEMSH &= Prefix & "IsHachure "
                    GetSyntaxeCOUCHEMSH &= Prefix & "STYLEHACHURE = " & TypeHachure.ToString & " "
                End If
            Else
                GetSyntaxeCOUCHEMSH &= Prefix & "IsVide"
            End If
        End Function
        ''' <summary>
        ''' Copies every fill setting, including Nom and Centre, from B, and asks the icon to copy
        ''' from B's icon. When B is this object, as in SetProcOptions, the field copies leave
        ''' everything unchanged.
        ''' </summary>
        Public Sub GetProprietesFromBackground(ByVal B As MyBackPathInterieur)
            Nom = B.Nom
            IsBack = B.IsBack
            BackDegradeVitesse = B.BackDegradeVitesse
            BackDegradeSigma = B.BackDegradeSigma
            BackDegrade = B.BackDegrade
            Col1 = B.Col1
            Col2 = B.Col2
            Opacite = B.Opacite
            IsDegrade = B.IsDegrade
            IsHachure = B.IsHachure
            TypeHachure = B.TypeHachure
            Centre = B.Centre
            mIcone.GetProprietesFromIcone(B.mIcone)
        End Sub
        ''' <summary>
        ''' Writes the settings into the table variables R, G, B, R2, G2, B2, HACHURE, DEGRADE,
        ''' ISBACK, TYPEHACHURE, TYPEDEGRADE, OPACITE, CENTREX and CENTREY, then lets the icon add
        ''' its own. The indices are used without a check, so Vars is expected to define every one
        ''' of these names.
        ''' </summary>
        Public Sub SetProprietesToVars(ByRef Vars As MyVariables)
            Dim IndexVarR, IndexVarG, IndexVarB As Short
            Dim IndexVarR2, IndexVarG2, IndexVarB2 As Short
            Dim IndexVarHACHURE, IndexVarDEGRADE, IndexVarISBACK, IndexVarTYPEHACHURE, IndexVarTYPEDEGRADE, IndexVarOPACITE As Short
            Dim IndexVarCENTREX, IndexVarCENTREY As Short
            IndexVarR = Vars.IndiceVariable("R")
            IndexVarG = Vars.IndiceVariable("G")
            IndexVarB = Vars.IndiceVariable("B")
            IndexVarR2 = Vars.IndiceVariable("R2")
            IndexVarG2 = Vars.IndiceVariable("G2")
            IndexVarB2 = Vars.IndiceVariable("B2")

            IndexVarHACHURE = Vars.IndiceVariable("HACHURE")
            IndexVarDEGRADE = Vars.IndiceVariable("DEGRADE")
            IndexVarISBACK = Vars.IndiceVariable("ISBACK")
            IndexVarTYPEHACHURE = Vars.IndiceVariable("TYPEHACHURE")
            IndexVarTYPEDEGRADE = Vars.IndiceVariable("TYPEDEGRADE")
            IndexVarOPACITE = Vars.IndiceVariable("OPACITE")

            IndexVarCENTREX = Vars.IndiceVariable("CENTREX")
            IndexVarCENTREY = Vars.IndiceVariable("CENTREY")

            Vars(IndexVarR).Valeur = Col1.R.ToString
            Vars(IndexVarG).Valeur = Col1.G.ToString
            Vars(IndexVarB).Valeur = Col1.B.ToString
            Vars(IndexVarR2).Valeur = Col2.R.ToString
            Vars(IndexVarG2).Valeur = Col2.G.ToString
            Vars(IndexVarB2).Valeur = Col2.B.ToString

            ' In VB, CShort(True) is -1, so Math.Abs turns the flags into "1" and "0".
            ' GetProprietesFromLigneTable reads them back through CBool(CShort(...)).
            Vars(IndexVarHACHURE).Valeur = Math.Abs(CShort(IsHachure)).ToString
            Vars(IndexVarDEGRADE).Valeur = Math.Abs(CShort(IsDegrade)).ToString
            Vars(IndexVarISBACK).Valeur = Math.Abs(CShort(IsBack)).ToString
            ' Enums are stored by name, which matches the Enum.Parse calls in
            ' GetProprietesFromLigneTable.
            Vars(IndexVarTYPEHACHURE).Valeur = TypeHachure.ToString
            Vars(IndexVarTYPEDEGRADE).Valeur = BackDegrade.ToString
            Vars(IndexVarOPACITE).Valeur = Opacite.ToString
            Vars(IndexVarCENTREX).Valeur = Centre.X.ToString
            Vars(IndexVarCENTREY).Valeur = Centre.Y.ToString
            mIcone.SetProprietesToVars(Vars)
        End Sub
        ''' <summary>
        ''' Reads one table row, where St holds the column values and Vars gives each variable's
        ''' column index. A negative index means the column is absent. A colour is only set when all
        ''' three of its channels exist. The icon reads the same row afterwards.
        ''' </summary>
        Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As MyVariables)
            Dim R, G, B As Integer
            Dim IndexVarR As Short = -1
            Dim IndexVarG As Short = -1
            Dim IndexVarB As Short = -1
            Dim IndexVarR2 As Short = -1
            Dim IndexVarG2 As Short = -1
            Dim IndexVarB2 As Short = -1
            Dim IndexVarHACHURE As Short = -1
            Dim IndexVarTYPEHACHURE As Short = -1
            Dim IndexVarTYPEDEGRADE As Short = -1
            Dim IndexVarDEGRADE As Short = -1
            Dim IndexVarISBACK As Short = -1
            Dim IndexVarOPACITE As Short = -1
            Dim IndexVarCENTREX As Short = -1
            Dim IndexVarCENTREY As Short = -1

            IndexVarR = Vars.IndiceVariable("R")
            IndexVarG = Vars.IndiceVariable("G")
            IndexVarB = Vars.IndiceVariable("B")
            IndexVarHACHURE = Vars.IndiceVariable("HACHURE")
            IndexVarR2 = Vars.IndiceVariable("R2")
            IndexVarG2 = Vars.IndiceVariable("G2")
            IndexVarB2 = Vars.IndiceVariable("B2")
            IndexVarTYPEHACHURE = Vars.IndiceVariable("TYPEHACHURE")
            IndexVarTYPEDEGRADE = Vars.IndiceVariable("TYPEDEGRADE")
            IndexVarDEGRADE = Vars.IndiceVariable("DEGRADE")
            IndexVarISBACK = Vars.IndiceVariable("ISBACK")
            IndexVarOPACITE = Vars.IndiceVariable("OPACITE")
            IndexVarCENTREX = Vars.IndiceVariable("CENTREX")
            IndexVarCENTREY = Vars.IndiceVariable("CENTREY")
            ' One Try covers the whole row. A bad value stops reading at that point but keeps what
            ' was already assigned, and the icon step after End Try still runs.
            Try
                'Couleur 1
                If IndexVarR >= 0 And IndexVarB >= 0 And IndexVarG >= 0 Then
                    R = CShort(St(IndexVarR))
                    G = CShort(St(IndexVarG))
                    B = CShort(St(IndexVarB))
                    Col1 = Color.FromArgb(R, G, B)
                End If
                'Couleur 2
                If IndexVarR2 >= 0 And IndexVarB2 >= 0 And IndexVarG2 >= 0 Then
                    R = CShort(St(IndexVarR2))
                    G = CShort(St(IndexVarG2))
                    B = CShort(St(IndexVarB2))
                    Col2 = Color.FromArgb(R, G, B)
                End If
                'IsBack
                If IndexVarISBACK >= 0 Then
                    ' A missing ISBACK column counts as painted. A value such as "0" gives False
                    ' and "1" gives True.
                    IsBack = CBool(CShort(St(IndexVarISBACK)))
                Else
                    IsBack = True
                End If

                'Hachure
                If IndexVarHACHURE >= 0 Then
                    ' A missing HACHURE column turns hatching off. A bad or unknown TYPEHACHURE
                    ' name falls back to BackwardDiagonal while keeping the flag as read.
                    IsHachure = CBool(CShort(St(IndexVarHACHURE)))
                    If IndexVarTYPEHACHURE >= 0 Then
                        Try
                            TypeHachure = CType([Enum].Parse(GetType(HatchStyle), St(IndexVarTYPEHACHURE)), HatchStyle)
                        Catch ex As Exception
                            TypeHachure = HatchStyle.BackwardDiagonal
                        End Try
                    End If
                Else
                    IsHachure = False
                End If
                'Degrade
                If IndexVarDEGRADE >= 0 Then
                    ' Same pattern as the hatch block: a missing DEGRADE column turns the gradient
                    ' off, and an unparsable TYPEDEGRADE falls back to Vertical.
                    IsDegrade = CBool(CShort(St(IndexVarDEGRADE)))
                    If IndexVarTYPEDEGRADE >= 0 Then
                        Try
                            BackDegrade = CType([Enum].Parse(GetType(IBack.TypeDegrade), St(IndexVarTYPEDEGRADE)), IBack.TypeDegrade)
                        Catch ex As Exception
                            BackDegrade = IBack.TypeDegrade.Vertical
                        End Try
                    End If
                Else
                    IsDegrade = False
                End If
                'Opacite
                If IndexVarOPACITE >= 0 Then
                    Opacite = CShort(St(IndexVarOPACITE))
                    ' Out-of-range values go to 100. For example 150 and -5 both become 100, while
                    ' 0 stays 0, which makes the colours fully transparent.
                    If Opacite > 100 Or Opacite < 0 Then Opacite = 100
                End If
                'Centre 50,50
                If IndexVarCENTREX >= 0 And IndexVarCENTREY >= 0 Then
                    Try
                        ' Both coordinates are needed. A conversion failure sets the centre to
                        ' 50,50, the middle of the fill rectangle.
                        Centre = New Point(CShort(St(IndexVarCENTREX)), CShort(St(IndexVarCENTREY)))
                    Catch ex As Exception
                        Centre = New Point(50, 50)
                    End Try
                End If
            Catch ex As Exception

            End Try
            mIcone.GetProprietesFromLigneTable(St, Vars)
        End Sub
        ''' <summary>
        ''' Shows the BackZones dialog seeded with this style. On OK it copies the edited style back
        ''' and returns True; on cancel it leaves this object unchanged and returns False. Either
        ''' way the dialog is closed.
        ''' </summary>
        Public Function SetInterieur() As Boolean
            Dim B As New BackZones(Me)
            If B.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Nom = ""
                ' The name is kept only when the edited style still matches a catalogue entry.
                ' Otherwise it is cleared on the dialog's object too, so the copy below leaves Nom
                ' empty.
                If B.mBack.Back.IsNamed Then
                    Nom = B.mBack.Back.Nom
                Else
                    B.mBack.Back.Nom = ""
                End If
                GetProprietesFromBackground(B.mBack.Back)
                B.Close()
                Return True
            End If
            B.Close()
            Return False
        End Function
        ''' <summary>
        ''' Same as the prefixed overload with an empty prefix.
        ''' </summary>
        Public Shared Function GetBackFromOption(ByVal Op As MyOption, ByVal Defaut As MyBackPathInterieur) As MyBackPathInterieur
            Return GetBackFromOption(Op, "", Defaut)
        End Function
        ''' <summary>
        ''' Resolves a style from option arguments whose keys all start with Prefix. A NOM argument
        ''' that opens a stored style wins, and the other arguments are then ignored. Otherwise the
        ''' arguments are applied to Defaut itself, which is changed in place and returned.
        ''' </summary>
        Public Shared Function GetBackFromOption(ByVal Op As MyOption, ByVal Prefix As String, ByVal Defaut As MyBackPathInterieur) As MyBackPathInterieur
            If HasNom(Op, Prefix) Then
                Dim FondUsager As MyBackPathInterieur = GetNom(Op, Prefix)
                If Not FondUsager Is Nothing Then Return FondUsager
            End If
            GetBackFromOption = Defaut
            ' DEGRADE is parsed case-sensitively, and an unknown name selects SpotV.
            If Op.Args(Prefix & "DEGRADE").IsInit Then
                Try
                    GetBackFromOption.BackDegrade = CType([Enum].Parse(GetType(IBack.TypeDegrade), Op.Args(Prefix & "DEGRADE").Texte, False), IBack.TypeDegrade)
                Catch ex As Exception
                    GetBackFromOption.BackDegrade = IBack.TypeDegrade.SpotV
                End Try
            End If
            ' For STYLEHACHURE, COLOR1, COLOR2 and OPACITE, the current value is passed as the
            ' fallback argument, so an absent argument keeps Defaut's setting.
            GetBackFromOption.TypeHachure = Op.Args(Prefix & "STYLEHACHURE").GetStyleHachure(GetBackFromOption.TypeHachure)
            GetBackFromOption.Col1 = Op.Args(Prefix & "COLOR1").GetColor(GetBackFromOption.Col1)
            GetBackFromOption.Col2 = Op.Args(Prefix & "COLOR2").GetColor(GetBackFromOption.Col2)
            ' The three flags are rebuilt from the arguments on every call. Leaving out ISVIDE
            ' makes the style painted, and leaving out ISDEGRADE or ISHACHURE turns those off even
            ' if Defaut had them on.
            GetBackFromOption.IsBack = Not Op.Args(Prefix & "ISVIDE").IsInit
            GetBackFromOption.IsDegrade = Op.Args(Prefix & "ISDEGRADE").IsInit
            GetBackFromOption.IsHachure = Op.Args(Prefix & "ISHACHURE").IsInit
            GetBackFromOption.Opacite = Op.Args(Prefix & "OPACITE").GetInteger(GetBackFromOption.Opacite)

        End Function
        Public Shared Function HasNom(ByVal Op As MyOption) As Boolean
            Return HasNom(Op, "")
        End Function
        ''' <summary>
        ''' True when the prefixed NOM argument was given. For example, Prefix "FOND" checks the
        ''' argument FONDNOM.
        ''' </summary>
        Public Shared Function HasNom(ByVal Op As MyOption, ByVal Prefix As String) As Boolean
            If Op.Args(Prefix & "NOM").IsInit Then
                Return True
            End If
            Return False
        End Function
        Public Shared Function GetNom(ByVal Op As MyOption) As MyBackPathInterieur
            Return GetNom(Op, "")
        End Function
        ''' <summary>
        ''' Opens the style named by the prefixed NOM argument. Open returns the catalogue's own
        ''' instance when the name is cached, so changes to the result reach the catalogue entry.
        ''' </summary>
        Public Shared Function GetNom(ByVal Op As MyOption, ByVal Prefix As String) As MyBackPathInterieur
            Dim mNom As String = Op.Args(Prefix & "NOM").GetString
            Dim mBack As MyBackPathInterieur
            mBack = MyBackPathInterieur.Open(mNom)
            Return mBack
        End Function
        ''' <summary>
        ''' Fills each non-Nothing path in turn with the same brush settings.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath)
            Dim c As Integer
            For c = 0 To P.Length - 1
                If Not P(c) Is Nothing Then
                    Me.Draw(g, P(c))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Fills a path with a brush sized to its bounds. A path with zero width or height, such as
        ''' a straight horizontal line, is skipped. Any drawing exception is swallowed, so a failure
        ''' simply paints nothing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath)
            If IsBack AndAlso Not P Is Nothing Then
                Try
                    Dim R As RectangleF = P.GetBounds
                    If R.Width = 0 Or R.Height = 0 Then Exit Sub
                    Dim col As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
                    Dim pen As New Pen(col, 1)
                    Dim br As Brush = GetBrush(R)
                    pen.Brush = br
                    g.FillPath(br, P)
                    br.Dispose()
                    pen.Dispose()
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Region version of the path fill. Empty regions and zero-size bounds are skipped before a
        ''' brush is made, and unlike the path version, exceptions are not caught here.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal R As Region)
            If IsBack AndAlso Not R Is Nothing AndAlso Not R.IsEmpty(g) Then
                Dim rt As RectangleF = R.GetBounds(g)
                If rt.Width = 0 Or rt.Height = 0 Then Exit Sub
                Dim col As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
                Dim pen As New Pen(col, 1)
                Dim brs As Brush = GetBrush(rt)
                pen.Brush = brs
                g.FillRegion(brs, R)
                brs.Dispose()
                pen.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Drawing the icon is left entirely to mIcone, with Back passed through.
        ''' </summary>
        Public Sub DrawIcone(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal Back As MyPathBackground)
            mIcone.Draw(g, x, y, Back)
        End Sub

        ''' <summary>
        ''' Chooses the brush kind in a fixed order: gradient first, then hatch, then solid. R only
        ''' matters for gradients, which stretch across it. The caller owns the returned brush and
        ''' disposes it.
        ''' </summary>
        Public Function GetBrush(ByVal R As RectangleF) As Brush
            If IsDegrade Then Return GetLinearGradientBrush(R)
            If IsHachure Then Return GetHatchBrush()
            Return GetSolidBrush()
        End Function
        ''' <summary>
        ''' Solid brush in Col1 with Opacite applied.
        ''' </summary>
        Public Function GetSolidBrush() As Brush
            Dim Col1 As Color = MyColor.OpacityColor(Me.Col1, CShort(Me.Opacite))
            Return New SolidBrush(Col1)
        End Function
        ''' <summary>
        ''' Builds the gradient brush for the BackDegrade kind, with Opacite applied to both
        ''' colours. Aucun gives a solid Col1 brush. Horizontal and Vertical give plain two-colour
        ''' linear gradients, SpotH and SpotV add a bell-shaped falloff, and Spot gives a radial
        ''' gradient. A kind not listed here returns Nothing.
        ''' </summary>
        Public Function GetLinearGradientBrush(ByVal R As RectangleF) As Brush
            Dim Col1 As Color = MyColor.OpacityColor(Me.Col1, CShort(Me.Opacite))
            Dim Col2 As Color = MyColor.OpacityColor(Me.Col2, CShort(Me.Opacite))
            ' LinearGradientBrush rejects a rectangle with zero width or height, so such
            ' rectangles get a solid brush instead.
            If R.Width = 0 Or R.Height = 0 Then
                Return New SolidBrush(Col1)
            End If
            If Me.BackDegrade = IBack.TypeDegrade.Aucun Then
                Dim br As New SolidBrush(Col1)
                Return br
            ElseIf Me.BackDegrade = IBack.TypeDegrade.Horizontal Then
                Dim br As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Horizontal)
                Return br
            ElseIf Me.BackDegrade = IBack.TypeDegrade.Vertical Then
                Dim br As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Vertical)
                Return br
            ElseIf Me.BackDegrade = IBack.TypeDegrade.SpotH Then
                Dim br As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Horizontal)
                br.SetSigmaBellShape(Me.BackDegradeSigma, Me.BackDegradeVitesse)
                Return br
            ElseIf Me.BackDegrade = IBack.TypeDegrade.SpotV Then
                Dim br As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Vertical)
                br.SetSigmaBellShape(Me.BackDegradeSigma, Me.BackDegradeVitesse)
                Return br
            ElseIf Me.BackDegrade = IBack.TypeDegrade.Spot Then
                ' The radial gradient is built on the circle returned by GetRectangleEllipse,
                ' which encloses R, so the whole rectangle lies inside the gradient rather than in
                ' the clamped area outside it.
                Dim CheminSpot As New GraphicsPath
                CheminSpot.AddEllipse(GetRectangleEllipse(R))

                Dim PthGrBr As New PathGradientBrush(CheminSpot)
                CheminSpot.Dispose()
                PthGrBr.CenterColor = Col1
                PthGrBr.SurroundColors = New Color() {Col2}
                PthGrBr.WrapMode = WrapMode.Clamp
                ' Centre is in percent of R. For example, R = (10, 20, 200, 100) with Centre 50,50
                ' gives the point (10 + 100, 20 + 50) = (110, 70).
                PthGrBr.CenterPoint = New PointF(R.X + (Centre.X * R.Width / 100), R.Y + (Centre.Y * R.Height / 100))
                Return PthGrBr
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the square bounding the circle centred on R whose radius is half of R's
        ''' diagonal. This circle passes through R's four corners. For example, R = (0, 0, 60, 80)
        ''' has centre (30, 40) and radius √(900 + 1600) = 50, giving (-20, -10, 100, 100).
        ''' </summary>
        Public Function GetRectangleEllipse(ByVal R As RectangleF) As RectangleF
            Dim CentreEllipse As New PointF(R.X + R.Width / 2, R.Y + R.Height / 2)
            Dim Rayon As Double = Math.Sqrt((((R.X - CentreEllipse.X) ^ 2) + ((R.Y - CentreEllipse.Y) ^ 2)))
            ' The radius never goes below 0.5, so a degenerate rectangle still yields a circle
            ' with a non-zero size.
            If Rayon < 0.5 Then Rayon = 0.5
            Dim SpotR As New RectangleF(CSng(CentreEllipse.X - Rayon), CSng(CentreEllipse.Y - Rayon), CSng(2 * Rayon), CSng(2 * Rayon))
            Return SpotR
        End Function
        ''' <summary>
        ''' Hatch brush with Col1 for the lines and Col2 for the background, both with Opacite
        ''' applied. The rectangle plays no part.
        ''' </summary>
        Public Function GetHatchBrush() As Brush
            Dim Col1 As Color = MyColor.OpacityColor(Me.Col1, CShort(Me.Opacite))
            Dim Col2 As Color = MyColor.OpacityColor(Me.Col2, CShort(Me.Opacite))
            Dim br As New HatchBrush(Me.TypeHachure, Col1, Col2)
            Return br
        End Function

        ''' <summary>
        ''' Fills the ellipse inscribed in R. The brush is sized to R, so a gradient spans the whole
        ''' ellipse.
        ''' </summary>
        Public Sub DrawDisque(ByVal g As Graphics, ByVal R As RectangleF)
            If IsBack Then
                If R.Width = 0 Or R.Height = 0 Then Exit Sub
                Dim FillObject As Brush = GetBrush(R)
                g.FillEllipse(FillObject, R)
                FillObject.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' GetListe uses this method to paint each 48×24 catalogue preview.
        ''' </summary>
        Public Sub DrawRectangle(ByVal g As Graphics, ByVal R As RectangleF)
            If IsBack Then
                If R.Width = 0 Or R.Height = 0 Then Exit Sub
                Dim FillObject As Brush = GetBrush(R)
                g.FillRectangle(FillObject, R)
                FillObject.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Fills only the curve that AddArc gives, with no lines to the centre. The path is
        ''' therefore closed by a straight chord, unlike DrawPie, which fills the wedge.
        ''' </summary>
        Public Sub DrawArc(ByVal g As Graphics, ByVal R As RectangleF, ByVal StartAngle As Single, ByVal SweepAngle As Single)
            If IsBack Then
                If R.Width = 0 Or R.Height = 0 Then Exit Sub
                Dim FillObject As Brush = GetBrush(R)
                Dim gp As New GraphicsPath
                gp.AddArc(R, StartAngle, SweepAngle)
                g.FillPath(FillObject, gp)
                gp.Dispose()
                FillObject.Dispose()
            End If

        End Sub
        Public Sub DrawPie(ByVal g As Graphics, ByVal R As RectangleF, ByVal Angle1 As Single, ByVal Angle2 As Single)
            If IsBack Then
                If R.Width = 0 Or R.Height = 0 Then Exit Sub
                Dim FillObject As Brush = GetBrush(R)
                ' Rectangle.Round rounds R to whole pixels, and Angle2 is the sweep counted from
                ' Angle1.
                g.FillPie(FillObject, Rectangle.Round(R), Angle1, Angle2)
                FillObject.Dispose()
            End If

        End Sub
        ''' <summary>
        ''' Strokes a smooth curve through oP with tension 0.5 and the given arrow cap at its end,
        ''' using the fill brush as the pen. A zero thickness draws nothing.
        ''' </summary>
        Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal AAC As AdjustableArrowCap)
            If IsBack Then
                If Epaisseur = 0 Then Exit Sub
                Dim gp As New GraphicsPath
                gp.AddCurve(oP, 0.5)
                Dim R As RectangleF = gp.GetBounds
                ' The brush rectangle is grown so the gradient covers the stroke width. For
                ' example, bounds (10, 10, 100, 50) with thickness 4 inflate to (6, 6, 108, 58)
                ' and then shift to (4, 4, 108, 58).
                R.Inflate(Epaisseur, Epaisseur)
                R.Offset(-Epaisseur / 2, -Epaisseur / 2)
                Dim pFill As Brush = GetBrush(R)
                Dim P As New Pen(pFill, Epaisseur)
                P.CustomEndCap = AAC
                g.DrawPath(P, gp)
                gp.Dispose()
                pFill.Dispose()
                P.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Same as the other arrow overload, except that the tension is given in hundredths.
        ''' </summary>
        Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal Tension As Integer, ByVal AAC As AdjustableArrowCap)
            If IsBack Then
                If Epaisseur = 0 Then Exit Sub
                Dim gp As New GraphicsPath
                ' A Tension of 50 gives 0.5, the value the fixed-tension overload uses.
                gp.AddCurve(oP, Tension / 100)
                Dim R As RectangleF = gp.GetBounds
                R.Inflate(Epaisseur, Epaisseur)
                R.Offset(-Epaisseur / 2, -Epaisseur / 2)
                Dim pFill As Brush = GetBrush(R)
                Dim P As New Pen(pFill, Epaisseur)
                P.CustomEndCap = AAC
                g.DrawPath(P, gp)
                gp.Dispose()
                pFill.Dispose()
                P.Dispose()
            End If
        End Sub
#End Region

#Region "GetXML et SetXML sous forme de texte"

        ''' <summary>
        ''' Loads the built-in presets from the embedded list resource, creating one object per
        ''' Backs/Back node through SetXMLAll. The file is reread on each call, and GetListe calls
        ''' it on every rebuild.
        ''' </summary>
        Public Shared Function GetXMLAssembly() As List(Of MyBackPathInterieur)
            Dim asm As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim stream As IO.Stream = asm.GetManifestResourceStream("SELRAZO.Utilities.Backs.Liste.xml")
            Dim XMdoc As New XPathDocument(stream)
            Dim XN As XPathNavigator = XMdoc.CreateNavigator
            Dim XIt As XPathNodeIterator = XN.Select("Backs/Back")
            GetXMLAssembly = New List(Of MyBackPathInterieur)
            While XIt.MoveNext
                ' Built with the False constructor and then filled only from the XML elements
                ' present in the node.
                Dim B As New MyBackPathInterieur(False)
                B.SetXMLAll(XIt)
                GetXMLAssembly.Add(B)
            End While
            Return GetXMLAssembly
        End Function

        ''' <summary>
        ''' Créé le fichier ressource (dll) correspondant à la liste de patterns
        ''' </summary>
        Public Shared Sub CreateAssemblyFile()
            ' Writes the XML list of all built-in entries to the file given by RenvoiFichier,
            ' replacing any existing file. It reads Liste, ListeAssembly and ListeObjet by index,
            ' so GetListe must have filled them first.
            Dim path As String = RenvoiFichier("COULEURS.Backs.Liste.xml")
            Dim sb As New Text.StringBuilder
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
            Dim niveau As Integer = 0
            Dim myFileStream As New FileStream(path, FileMode.Create)
            Dim sw As New StreamWriter(myFileStream)
            MyXML.SetBaliseOuvre(sb, niveau, "Backs")
            Dim c As Integer
            ' Only entries flagged as built-in are written. User files are left out of the list.
            For c = 0 To Liste.Count - 1
                If ListeAssembly(c) Then
                    sb.Append(ListeObjet(c).GetXMLAll(1))
                End If
            Next
            MyXML.SetBaliseFerme(sb, niveau, "Backs")
            sw.Write(sb)
            sw.Close()
            myFileStream.Close()
        End Sub
        ''' <summary>
        ''' Writes a full Back element that carries its Nom as an attribute, indented by niveau
        ''' tabs. SetXMLAll reads this same shape.
        ''' </summary>
        Public Function GetXMLAll(ByVal niveau As Integer) As String
            Dim sb As New Text.StringBuilder
            Dim bd, bd1 As String
            bd = ""
            For i = 1 To niveau
                bd &= vbTab
            Next
            bd1 = bd & vbTab
            sb.Append(bd & "<Back Nom=""" & Nom & """>" & vbCrLf)
            MyXML.SetBalise(sb, niveau + 1, "IsBack", IsBack.ToString)
            MyXML.SetBaliseColor(sb, niveau + 1, "Col1", Col1)
            ' An opacity of 100 is left out, so a reader keeps whatever opacity its object already
            ' had.
            If Opacite <> 100 Then MyXML.SetBalise(sb, niveau + 1, "Opacite", Opacite.ToString)
            ' Col2, the gradient and hatch settings and Centre are written only when a gradient or
            ' hatch is on. A solid style therefore round-trips with only IsBack, Col1 and possibly
            ' Opacite.
            If IsDegrade Or IsHachure Then
                MyXML.SetBaliseColor(sb, niveau + 1, "Col2", Col2)
                MyXML.SetBalise(sb, niveau + 1, "BackDegradeVitesse", BackDegradeVitesse.ToString)
                MyXML.SetBalise(sb, niveau + 1, "BackDegradeSigma", BackDegradeSigma.ToString)
                MyXML.SetBalise(sb, niveau + 1, "BackDegrade", BackDegrade.ToString)
                MyXML.SetBalise(sb, niveau + 1, "IsDegrade", IsDegrade.ToString)
                MyXML.SetBalise(sb, niveau + 1, "IsHachure", IsHachure.ToString)
                MyXML.SetBalise(sb, niveau + 1, "TypeHachure", TypeHachure.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Centre", MyXML.GetXMLPoint(Centre))
            End If
            MyXML.SetBaliseFerme(sb, niveau, "Back")
            GetXMLAll = sb.ToString
        End Function
        ''' <summary>
        ''' Reads one Back node. Each child element is optional, and a missing one keeps the current
        ''' value. Boolean, number and enum parsing is not guarded, so a malformed value throws to
        ''' the caller. The enum names are matched case-insensitively.
        ''' </summary>
        Public Sub SetXMLAll(ByVal It As XPathNodeIterator)
            Dim ItX As XPathNodeIterator
            Dim iStr As String = It.Current.GetAttribute("Nom", "")
            If iStr <> "" Then
                Nom = iStr
            End If
            ItX = It.Current.Select("IsBack")
            If ItX.MoveNext Then IsBack = Boolean.Parse(ItX.Current.Value)
            ItX = It.Current.Select("BackDegradeVitesse")
            If ItX.MoveNext Then BackDegradeVitesse = Single.Parse(ItX.Current.Value)
            ItX = It.Current.Select("BackDegradeSigma")
            If ItX.MoveNext Then BackDegradeSigma = Single.Parse(ItX.Current.Value)
            ItX = It.Current.Select("BackDegrade")
            If ItX.MoveNext Then BackDegrade = CType([Enum].Parse(GetType(IBack.TypeDegrade), ItX.Current.Value, True), IBack.TypeDegrade)
            ItX = It.Current.Select("Col1")
            If ItX.MoveNext Then Col1 = MyXML.GetColorFromXML(ItX)
            ItX = It.Current.Select("Col2")
            If ItX.MoveNext Then Col2 = MyXML.GetColorFromXML(ItX)
            ItX = It.Current.Select("Opacite")
            If ItX.MoveNext Then Opacite = Integer.Parse(ItX.Current.Value)
            ItX = It.Current.Select("IsDegrade")
            If ItX.MoveNext Then IsDegrade = Boolean.Parse(ItX.Current.Value)
            ItX = It.Current.Select("IsHachure")
            If ItX.MoveNext Then IsHachure = Boolean.Parse(ItX.Current.Value)
            ItX = It.Current.Select("TypeHachure")
            If ItX.MoveNext Then TypeHachure = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.HatchStyle), ItX.Current.Value, True), System.Drawing.Drawing2D.HatchStyle)
            ItX = It.Current.Select("Centre")
            ' Centre is expected as "x;y". For example "30;70" gives (30, 70), and a value without
            ' exactly two parts is ignored.
            If ItX.MoveNext Then
                Dim valeur As String = ItX.Current.Value
                Dim pval() As String = valeur.Split(";"c)
                If pval.Length = 2 Then
                    Centre = New Point(Integer.Parse(pval(0)), Integer.Parse(pval(1)))
                End If
            End If
        End Sub
#End Region


#Region "Manipulation des instructions"
        ''' <summary>
        ''' Returns the Nom of the first catalogue object that Egale finds equal to B, or "" when
        ''' none matches. It reads ListeObjet directly, so the catalogue must already be built.
        ''' </summary>
        Public Shared Function GetName(ByVal B As MyBackPathInterieur) As String
            Dim i As Integer
            For i = 0 To ListeObjet.Count - 1
                If B.Egale(ListeObjet(i)) Then Return ListeObjet(i).Nom
            Next
            Return ""
        End Function
        ''' <summary>
        ''' A set Nom counts only when a stored style of that name still equals this one. An empty
        ''' Nom is looked up by value, and a match is written into Nom as a side effect. In every
        ''' other case the result stays False.
        ''' </summary>
        Public Function IsNamed() As Boolean
            IsNamed = False
            If Nom <> "" Then
                If NomExist(Nom) Then
                    Dim B As MyBackPathInterieur = Open(Nom)
                    If B.Egale(Me) Then Return True
                End If
            Else
                Nom = GetName(Me)
                If Nom <> "" Then Return True
            End If
        End Function
        ''' <summary>
        ''' Compares what affects painting. The gradient fields and Centre are compared only when
        ''' the gradient is on, and Col2 only when a gradient or hatch is on. For example, two solid
        ''' styles that differ only in Col2 or BackDegrade count as equal.
        ''' </summary>
        Public Function Egale(ByVal B As MyBackPathInterieur) As Boolean
            If IsBack <> B.IsBack Then Return False
            If Not MyColor.Equals(Col1, B.Col1) Then Return False
            If Opacite <> B.Opacite Then Return False
            If IsDegrade <> B.IsDegrade Then Return False
            If IsHachure <> B.IsHachure Then Return False
            If IsDegrade Then
                If BackDegradeVitesse <> B.BackDegradeVitesse Then Return False
                If BackDegradeSigma <> B.BackDegradeSigma Then Return False
                If BackDegrade <> B.BackDegrade Then Return False
                If Not Centre.Equals(B.Centre) Then Return False
                If Not MyColor.Equals(Col2, B.Col2) Then Return False
            End If
            If IsHachure Then
                If TypeHachure <> B.TypeHachure Then Return False
                If Not MyColor.Equals(Col2, B.Col2) Then Return False
            End If
            Return True
        End Function
#End Region

#Region "GetXML et SetXML dans un fichier"
        ''' <summary>
        ''' Reads one Back node written by GetXML. A Nom attribute means a reference: the stored
        ''' style is opened and copied, and the inline elements are ignored. Without the attribute,
        ''' the inline elements are read as in SetXMLAll. A reference that cannot be opened leaves
        ''' the object unchanged.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim iStr As String = It.Current.GetAttribute("Nom", "")
            If iStr <> "" Then
                Dim nBack As MyBackPathInterieur = Open(iStr)
                If Not nBack Is Nothing Then
                    GetProprietesFromBackground(nBack)
                    ' GetProprietesFromBackground copied the source's Nom, so the referenced name
                    ' is put back afterwards.
                    Nom = iStr
                End If
            Else
                Dim Itx As XPathNodeIterator
                Itx = It.Current.Select("IsBack")
                If Itx.MoveNext Then IsBack = Boolean.Parse(Itx.Current.Value)
                Itx = It.Current.Select("BackDegradeVitesse")
                If Itx.MoveNext Then BackDegradeVitesse = Single.Parse(Itx.Current.Value)
                Itx = It.Current.Select("BackDegradeSigma")
                If Itx.MoveNext Then BackDegradeSigma = Single.Parse(Itx.Current.Value)
                Itx = It.Current.Select("BackDegrade")
                If Itx.MoveNext Then BackDegrade = CType([Enum].Parse(GetType(IBack.TypeDegrade), Itx.Current.Value, True), IBack.TypeDegrade)
                Itx = It.Current.Select("Col1")
                If Itx.MoveNext Then Col1 = MyXML.GetColorFromXML(Itx)
                Itx = It.Current.Select("Col2")
                If Itx.MoveNext Then Col2 = MyXML.GetColorFromXML(Itx)
                Itx = It.Current.Select("Opacite")
                If Itx.MoveNext Then Opacite = Integer.Parse(Itx.Current.Value)
                Itx = It.Current.Select("IsDegrade")
                If Itx.MoveNext Then IsDegrade = Boolean.Parse(Itx.Current.Value)
                Itx = It.Current.Select("IsHachure")
                If Itx.MoveNext Then IsHachure = Boolean.Parse(Itx.Current.Value)
                Itx = It.Current.Select("TypeHachure")
                If Itx.MoveNext Then TypeHachure = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.HatchStyle), Itx.Current.Value, True), System.Drawing.Drawing2D.HatchStyle)
                Itx = It.Current.Select("Centre")
                If Itx.MoveNext Then
                    Dim valeur As String = Itx.Current.Value
                    Dim pval() As String = valeur.Split(";"c)
                    If pval.Length = 2 Then
                        Centre = New Point(Integer.Parse(pval(0)), Integer.Parse(pval(1)))
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets Nom and then applies each Back node under Root in document order, so a later node
        ''' overrides an earlier one. With Root "" the query is "/Back", the document's root
        ''' element.
        ''' </summary>
        Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
            Me.Nom = Nom
            Dim XN As XPathNavigator = xPathDoc.CreateNavigator
            Dim XR As XPathNodeIterator = XN.Select(Root & "/Back")
            While XR.MoveNext
                SetXML(XR)
            End While
        End Sub
        ''' <summary>
        ''' Short form of GetXML: a self-closing Back element that holds only the name.
        ''' </summary>
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            GetXMLNamed = ""
            Dim bd, bd1 As String
            bd = ""
            bd1 = ""
            For i = 1 To niveau
                bd &= vbTab
            Next
            GetXMLNamed &= bd & "<Back Nom=""" & Nom & """/>" & vbCrLf
        End Function
        ''' <summary>
        ''' Produces the XML for this style. With IsHeader it adds the XML declaration and always
        ''' writes every field, as a saved file needs. Without it, a style that matches its
        ''' catalogue name is written as a reference by GetXMLNamed.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim sb As New Text.StringBuilder
            Dim bd, bd1 As String
            bd = ""
            For i = 1 To niveau
                bd &= vbTab
            Next
            bd1 = bd & vbTab
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If
            ' IsNamed can set Nom when it finds a match by value, so this test can change the
            ' object.
            If Not IsHeader And IsNamed() Then Return GetXMLNamed(niveau)
            MyXML.SetBaliseOuvre(sb, niveau, "Back")
            MyXML.SetBalise(sb, niveau + 1, "IsBack", IsBack.ToString)
            MyXML.SetBaliseColor(sb, niveau + 1, "Col1", Col1)
            If Opacite <> 100 Then MyXML.SetBalise(sb, niveau + 1, "Opacite", Opacite.ToString)
            If IsDegrade Or IsHachure Then
                MyXML.SetBaliseColor(sb, niveau + 1, "Col2", Col2)
                MyXML.SetBalise(sb, niveau + 1, "BackDegradeVitesse", BackDegradeVitesse.ToString)
                MyXML.SetBalise(sb, niveau + 1, "BackDegradeSigma", BackDegradeSigma.ToString)
                MyXML.SetBalise(sb, niveau + 1, "BackDegrade", BackDegrade.ToString)
                MyXML.SetBalise(sb, niveau + 1, "IsDegrade", IsDegrade.ToString)
                MyXML.SetBalise(sb, niveau + 1, "IsHachure", IsHachure.ToString)
                MyXML.SetBalise(sb, niveau + 1, "TypeHachure", TypeHachure.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Centre", MyXML.GetXMLPoint(Centre))
            End If
            MyXML.SetBaliseFerme(sb, niveau, "Back")
            Return sb.ToString

        End Function
        ''' <summary>
        ''' Writes this style as a standalone file under the given name, replacing any existing
        ''' file. It then sets Nom and rebuilds the catalogue so the new name, object and preview
        ''' become visible.
        ''' </summary>
        Public Sub SaveXML(ByVal Nom As String)
            Dim path As String = RenvoiFichier("COULEURS.Back." & Nom, "")
            path &= ".xml"
            Dim myFileStream As New FileStream(path, FileMode.Create)
            Dim sw As New StreamWriter(myFileStream)
            sw.Write(GetXML(True, 0))
            sw.Close()
            myFileStream.Close()
            Me.Nom = Nom
            GetListe(True)
        End Sub

        ''' <summary>
        ''' Loads a style from an XML file, naming it Nom. It returns Nothing when the file is
        ''' missing or cannot be parsed, and closes the stream in both of the file-found paths.
        ''' </summary>
        Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyBackPathInterieur
            OpenPath = New MyBackPathInterieur(False)
            If File.Exists(Path) Then
                Dim iStream As New FileStream(Path, FileMode.Open)
                Try
                    Dim xPathDoc As New XPathDocument(iStream)
                    OpenPath.SetXML(xPathDoc, "", Nom)
                Catch ex As Exception
                    iStream.Close()
                    Return Nothing
                End Try
                iStream.Close()
                Return OpenPath
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Wraps GetFromBytes and turns any exception, such as an index past the array end, into
        ''' Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyBackPathInterieur
            Open = New MyBackPathInterieur
            Try
                Open = GetFromBytes(B, Index)
            Catch ex As Exception
                Return Nothing
            End Try
            Return Open
        End Function
        ''' <summary>
        ''' Opens a built-in style from its embedded resource, or a user style from the COULEURS
        ''' folder.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String, ByVal IsAssembly As Boolean) As MyBackPathInterieur
            If IsAssembly Then
                Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                ' Built-in presets are read from the resource "SELRAZO.Utilities.Back.<Nom>.xml".
                Open = Open(asm.GetManifestResourceStream("SELRAZO.Utilities.Back." & Nom & ".xml"), Nom)
                Open.Nom = Nom
                Return Open
            Else
                ' User styles live at the path RenvoiFichier gives for "COULEURS.Back.<Nom>", with
                ' ".xml" appended, which is the same path SaveXML writes to.
                Dim path As String = RenvoiFichier("COULEURS.Back." & Nom, "")
                path &= ".xml"
                Open = OpenPath(path, Nom)
                If Not Open Is Nothing Then
                    Open.Nom = Nom
                    Return Open
                Else
                    ' When the user file is missing or unreadable, a new object built with
                    ' "Defaut" is returned instead of Nothing.
                    Return New MyBackPathInterieur("Defaut")
                End If

            End If
        End Function
        ''' <summary>
        ''' Looks in the loaded catalogue first, ignoring case, and returns the cached instance
        ''' itself rather than a copy. For an uncached name it asks the catalogue whether the name
        ''' is built in and opens it from the matching source.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String) As MyBackPathInterieur
            If Not ListeObjet Is Nothing Then
                For c = 0 To ListeObjet.Count - 1
                    If ListeObjet(c).Nom.ToUpper = Nom.ToUpper Then Return ListeObjet(c)
                Next
            End If
            ' IsAssemblyListe calls GetListe(False), so the first lookup of an uncached name may
            ' build the whole catalogue.
            Dim IsAsm As Boolean = IsAssemblyListe(Nom)
            Return Open(Nom, IsAsm)

        End Function
        ''' <summary>
        ''' Reads a style from an XML stream and names it Nom. Parse errors inside SetXML return
        ''' Nothing, while an error while building the XPathDocument is not caught.
        ''' </summary>
        Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyBackPathInterieur
            Dim xPathDoc As New XPathDocument(IOStream)
            Open = New MyBackPathInterieur(False)
            Try
                Open.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
                Return Nothing
            End Try
            Return Open
        End Function
        ''' <summary>
        ''' Case-insensitive membership test against the catalogue names, building the catalogue on
        ''' first use.
        ''' </summary>
        Public Shared Function NomExist(ByVal Nom As String) As Boolean

            Dim BackExist As ArrayList = GetListe(False)
            For c = 0 To BackExist.Count - 1
                If Nom.ToUpper = CStr(BackExist(c)).ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Scans the COULEURS library folder for a file Back.&lt;Nom&gt;.xml, ignoring case, and
        ''' answers True only when that file also opens as a style. A missing or unconfigured folder
        ''' gives False.
        ''' </summary>
        Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim fich As New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim fichs() As FileInfo = fich.GetFiles("*.xml")
                If fichs.Length > 0 Then
                    Dim PF As FileInfo
                    For Each PF In fichs
                        ' Strips the extension and then the five-character "Back." prefix. For
                        ' example "Back.Mer.xml" gives "Mer".
                        Dim NomBack As String = PF.Name.Substring(0, PF.Name.LastIndexOf("."))
                        If NomBack.ToUpper.StartsWith("BACK.") Then
                            NomBack = NomBack.Substring(5)
                            If NomBack.ToUpper = Nom.ToUpper Then
                                Dim path As String = RenvoiFichier("COULEURS.Back." & Nom, "")
                                path &= ".xml"
                                Dim iBack As MyBackPathInterieur = OpenPath(path, Nom)
                                If Not iBack Is Nothing Then Return True
                            End If
                        End If

                    Next
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Checks the executing assembly's resource names for "&lt;prefix&gt;Back.&lt;Nom&gt;.xml",
        ''' ignoring case. The list resource starts with "Backs." rather than "Back.", so it never
        ''' matches a style name.
        ''' </summary>
        Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
            'Regarde si le Nom est un nom d'Assembly
            Dim asm As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim ressources As String() = asm.GetManifestResourceNames
            For Each nRes As String In ressources
                ' Removes the last four characters, the ".xml" extension, before comparing.
                Dim StrRes As String = nRes.Remove(nRes.Length - 4, 4)
                If StrRes.ToUpper = "SELRAZO.UTILITIES.BACK." & Nom.ToUpper Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the built-in flag stored at the name's index in the catalogue. This works
        ''' because GetListe fills Liste and ListeAssembly in the same order. An unknown name gives
        ''' False.
        ''' </summary>
        Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
            'Regarde si le Nom est un nom d'Assembly
            Dim BackExist As ArrayList = GetListe(False)
            For c = 0 To BackExist.Count - 1
                If Nom.ToUpper = CStr(BackExist(c)).ToUpper Then
                    Return ListeAssembly(c)
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the resource name for a built-in catalogue entry, using the catalogue's own
        ''' spelling of the name, or "" for user or unknown names.
        ''' </summary>
        Public Shared Function GetAssemblyName(ByVal Nom As String) As String
            Dim BackExist As ArrayList = GetListe(False)
            For c = 0 To BackExist.Count - 1
                If ListeAssembly(c) Then
                    If Nom.ToUpper = CStr(BackExist(c)).ToUpper Then
                        Return "SELRAZO.Utilities.Back." & CStr(BackExist(c)) & ".xml"
                    End If
                End If
            Next
            Return ""
        End Function
        ''' <summary>
        ''' Built-in flag per catalogue entry, indexed like Liste.
        ''' </summary>
        Private Shared ListeAssembly As MyBooleanArray
        ''' <summary>
        ''' Loaded style per catalogue entry, indexed like Liste. Open hands these instances out
        ''' directly.
        ''' </summary>
        Private Shared ListeObjet As List(Of MyBackPathInterieur)
        ''' <summary>
        ''' Builds the catalogue on first use or when Reinit is True, then returns the name list. It
        ''' always returns the shared Liste object, not a copy.
        ''' </summary>
        Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
            If Reinit Or Liste Is Nothing Then
                Liste = New ArrayList
                Dim Groupe As String = "Back"
                Dim ListeX As List(Of MyBackPathInterieur) = GetXMLAssembly()
                Dim ListeXNom As New List(Of String)

                ' Built-in presets come first and are also remembered in ListeXNom, which later
                ' decides the built-in flag for each sorted position.
                For i = 0 To ListeX.Count - 1
                    Liste.Add(ListeX(i).Nom)
                    ListeXNom.Add(ListeX(i).Nom)
                Next

                If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim fich As New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim fichs() As IO.FileInfo = fich.GetFiles("*.xml")
                    If fichs.Length > 0 Then
                        Dim PF As IO.FileInfo
                        Dim Ext As String
                        For Each PF In fichs
                            Ext = PF.Extension.ToUpper
                            If Ext = ".XML" Then
                                If PF.Name.ToUpper.StartsWith("BACK.") Then
                                    ' Takes the text between "Back." and the last dot. For
                                    ' example, "Back.Mer.xml" has its last dot at index 8, so
                                    ' Substring(5, 3) gives "Mer". Names matching an embedded
                                    ' style resource are skipped, so the built-in entry is the one
                                    ' kept.
                                    If Not IsAssembly(PF.Name.Substring(5, PF.Name.LastIndexOf(".") - 5)) Then
                                        Liste.Add(PF.Name.Substring(5, PF.Name.LastIndexOf(".") - 5))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                ' Sorting happens before the parallel lists are filled, so all four lists follow
                ' this sorted order.
                Liste.Sort()
                ListeObjet = New List(Of MyBackPathInterieur)
                ImageListeImages = New ArrayList
                ImageListeImages.Clear()
                ListeAssembly = New MyBooleanArray
                ' An entry is built in exactly when its name came from the embedded list.
                ' Comparing with Contains is case-sensitive here.
                For i = 0 To Liste.Count - 1
                    If ListeXNom.Contains(CStr(Liste(i))) Then
                        ListeAssembly.Add(True)
                    Else
                        ListeAssembly.Add(False)
                    End If
                Next

                ' For each entry, loads its object and paints a 48×24 preview by filling the whole
                ' bitmap with the style.
                For i = 0 To Liste.Count - 1
                    Dim B As New Bitmap(48, 24)
                    Dim g As Graphics = Graphics.FromImage(B)
                    Dim mBack As MyBackPathInterieur
                    If ListeAssembly(i) Then
                        mBack = ListeX(ListeXNom.IndexOf(CStr(Liste(i))))
                    Else
                        ' User entries are opened through the two-argument Open. This avoids the
                        ' name-based Open, which would consult the catalogue being built, and it
                        ' yields a "Defaut" style when the file cannot be read.
                        mBack = Open(CStr(Liste(i)), ListeAssembly(i))
                    End If
                    ListeObjet.Add(mBack)
                    ' DrawRectangle does nothing when the style is not painted, so such previews
                    ' remain blank bitmaps.
                    mBack.DrawRectangle(g, New Rectangle(0, 0, 48, 24))
                    g.Dispose()
                    ImageListeImages.Add(B)

                Next
            End If
            Return Liste
        End Function
        ''' <summary>
        ''' Reads a style from a fixed-layout byte record that starts at Index. Nothing is read
        ''' unless the first flag of byte Index+29 is set; in that case the result keeps its
        ''' constructor values. Bytes Index+69..71 and Index+72..74 give the RGB of Col1 and Col2.
        ''' </summary>
        Public Shared Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyBackPathInterieur
            GetFromBytes = New MyBackPathInterieur

            Dim ColF As Boolean() = MyConvert.GetBool(B(Index + 29))
            ' The following flags from the same byte set IsBack, force either colour to
            ' Transparent, and switch hatching and the gradient.
            If ColF(0) Then
                GetFromBytes.IsBack = ColF(1)
                GetFromBytes.Col1 = System.Drawing.Color.FromArgb(CType(B(Index + 69), Integer), CType(B(Index + 70), Integer), CType(B(Index + 71), Integer))
                GetFromBytes.Col2 = System.Drawing.Color.FromArgb(CType(B(Index + 72), Integer), CType(B(Index + 73), Integer), CType(B(Index + 74), Integer))

                If ColF(2) Then GetFromBytes.Col1 = System.Drawing.Color.Transparent
                If ColF(3) Then GetFromBytes.Col2 = System.Drawing.Color.Transparent
                GetFromBytes.IsHachure = ColF(4)
                GetFromBytes.IsDegrade = ColF(5)

                GetFromBytes.BackDegrade = CType(B(Index + 75), IBack.TypeDegrade)
                GetFromBytes.TypeHachure = CType(B(Index + 76), System.Drawing.Drawing2D.HatchStyle)
                ' The centre bytes are read only for the Spot kind. Other kinds keep the
                ' constructor's Centre.
                If GetFromBytes.BackDegrade = IBack.TypeDegrade.Spot Then
                    GetFromBytes.Centre = New Point(CType(B(Index + 67), Integer), CType(B(Index + 68), Integer))
                End If
                ' The opacity byte is taken as is, so any value from 0 to 255 is possible here,
                ' with no 0..100 check.
                GetFromBytes.Opacite = B(Index + 77)
            End If
        End Function
#End Region

#Region "Clone"
        ''' <summary>
        ''' Field-by-field copy into an object built with the False constructor. The icon is cloned
        ''' through its own Clone, so the copy does not share it.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim B As New MyBackPathInterieur(False)
            B.Nom = Nom
            B.IsBack = IsBack
            B.BackDegradeVitesse = BackDegradeVitesse
            B.BackDegradeSigma = BackDegradeSigma
            B.BackDegrade = BackDegrade
            B.Col1 = Col1
            B.Col2 = Col2
            B.Opacite = Opacite
            B.IsDegrade = IsDegrade
            B.IsHachure = IsHachure
            B.TypeHachure = TypeHachure
            B.mIcone = CType(mIcone.Clone(), MyBackIcone)
            B.Centre = Centre
            Return B
        End Function
#End Region

#Region "Serialisation"
        ''' <summary>
        ''' Running the parameterless constructor first gives the object its normal starting state,
        ''' including mIcone, before the stored values are applied.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' This constructor is needed for the deserialization
            Me.New()
            ' MySerialiseur.SetValues fills this object from info, the counterpart of GetValues in
            ' GetObjectData.
            MySerialiseur.SetValues(Me, info)
        End Sub

        ' This procedure is called during serialization
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            ' All field writing is left to MySerialiseur.GetValues, so what is stored is whatever
            ' that helper collects from this object.
            MySerialiseur.GetValues(Me, info)
        End Sub

#End Region

    End Class

End Namespace
