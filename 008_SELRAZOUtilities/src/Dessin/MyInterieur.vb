' Describes how a shape's interior is filled: nothing, a solid colour, a hatch, a linear,
' bell-shaped or radial gradient. It turns that description into GDI+ brushes for paths, regions,
' ellipses, rectangles, arcs, pies and arrow strokes. The state is two RGB colours, a 0 to 100
' opacity that the getters apply as the alpha of both colours, flags for filled, gradient and
' hatch, the gradient kind and parameters, a centre in percent, and an icon. The same state is
' copied from and written to several places: the MyInterieurs and MyInstanceFactory catalogues,
' script options, table rows bound to parser variables, XML, and a fixed byte record. The Col1
' setter also sets the opacity and switches the fill on, so the loaders assign Col1 before Opacite
' and IsBack and let those later values win.
Imports Selrazo.Config.Formats.MSH
Imports Selrazo.Utilities.Formats.SIG
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Formes.Proprietes
Imports System.Xml.XPath

Namespace Dessin
<Serializable()> Partial Public Class MyInterieur
    Inherits MyXMLObjectFactory
    Implements ICloneable, Config.IInterieur
    ''' <summary>
    ''' Error raised to stop the procedure. The option overload builds two tab-separated lines
    ''' starting with "ERREUR:", the first naming the option and the second carrying the message.
    ''' SetProcOptions uses the message-only constructor.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
            MyBase.New("ERREUR:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement va être interrompu." & ControlChars.NewLine & "ERREUR:" & ControlChars.Tab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class
    ''' <summary>
    ''' Warning counterpart of MyErreurException: the option overload builds two "ATTENTION:" lines
    ''' that say processing continues.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
            MyBase.New("ATTENTION:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement continue." & ControlChars.NewLine & "ATTENTION:" & ControlChars.Tab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Raw RGB storage. The Col1 setter stores mCol1 opaque and the Opacite setter rewrites the
    ''' alpha of both fields, but the Col1 and Col2 getters reapply Opacite whatever alpha is
    ''' stored, so reading these fields directly bypasses that rule.
    ''' </summary>
    Public mCol1, mCol2 As Color
    Public Property Col1 As Color Implements Config.IInterieur.Col1
        Get
            ' The alpha is Opacite percent of 255, narrowed to an integer with banker's rounding:
            ' Opacite 50 gives 127.5, read as 128. An Opacite outside 0..100 gives an alpha
            ' outside 0..255, which Color.FromArgb throws on.
            Return Color.FromArgb(Opacite / 100 * 255, mCol1)
        End Get
        Set(value As Color)
            ' The incoming alpha moves into the opacity percentage and the stored colour is made
            ' opaque. Alpha 128 gives 128/255*100 = 50.2, kept as 50. Color.Transparent, whose
            ' alpha is 0, gives opacity 0.
            mCol1 = Color.FromArgb(255, value)
            mOpacite = value.A / 255 * 100
            ' Assigning a colour switches the fill on, so any code that restores an IsBack value
            ' must assign it after Col1.
            IsBack = True
            If Nom <> Nothing Then
                ' The reserved name VIERGE is dropped once the fill has a non-zero opacity, so a
                ' visible fill no longer carries that name.
                If Nom.ToUpper = "VIERGE" And mOpacite > 0 Then
                    Nom = ""
                End If
            End If
        End Set
    End Property
    Public Property Col2 As Color Implements Config.IInterieur.Col2
        Get
            ' Col2 is stored with whatever alpha it arrives with, but this getter replaces that
            ' alpha with the Opacite-derived one, so both colours always read back with the same
            ' opacity.
            Return Color.FromArgb(Opacite / 100 * 255, mCol2)
        End Get
        Set(value As Color)
            mCol2 = value
        End Set
    End Property
    Public mBackDegrade As Config.IInterieur.TypeDegrade
    Public mBackDegradeSigma As Single
    Public mBackDegradeVitesse As Single
    Public mIsBack As Boolean
    Public mIsDegrade As Boolean
    Public mIsHachure As Boolean
    Public mTypeHachure As HatchStyle
    ''' <summary>
    ''' Opacity in percent, expected from 0 to 100. It drives the alpha of both colours through the
    ''' getters and the Opacite setter.
    ''' </summary>
    Public mOpacite As Integer
    
    ''' <summary>
    ''' Created by each constructor. GetProprietesFromBackground copies into this existing object
    ''' instead of replacing it, so it must exist before any copy.
    ''' </summary>
    Public mIcone As MyBackIcone
    ' Centre du Degrade a deux couleurs
    Public mCentre As Point

    Public Property BackDegrade As Config.IInterieur.TypeDegrade Implements Config.IInterieur.BackDegrade
        Get
            Return mBackDegrade
        End Get
        Set(value As Config.IInterieur.TypeDegrade)
            mBackDegrade = value
        End Set
    End Property
    Public Property BackDegradeSigma As Single Implements Config.IInterieur.BackDegradeSigma
        Get
            Return mBackDegradeSigma
        End Get
        Set(value As Single)
            mBackDegradeSigma = value
        End Set
    End Property
    Public Property BackDegradeVitesse As Single Implements Config.IInterieur.BackDegradeVitesse
        Get
            Return mBackDegradeVitesse
        End Get
        Set(value As Single)
            mBackDegradeVitesse = value
        End Set
    End Property
    ''' <summary>
    ''' Percentages of the bounding rectangle, not pixels. GetLinearGradientBrush places the radial
    ''' gradient's centre at Centre.X % of the width and Centre.Y % of the height.
    ''' </summary>
    Public Property Centre As Point Implements Config.IInterieur.Centre
        Get
            Return mCentre
        End Get
        Set(value As Point)
            mCentre = value
        End Set
    End Property
    ''' <summary>
    ''' When False, the fill-painting methods (Draw, DrawDisque, DrawRectangle, DrawArc, DrawPie,
    ''' DrawFleche) paint nothing, and GetSyntaxeCOUCHEMSH writes only IsVide.
    ''' </summary>
    Public Property IsBack As Boolean Implements Config.IInterieur.IsBack
        Get
            Return mIsBack
        End Get
        Set(value As Boolean)
            mIsBack = value
        End Set
    End Property
    Public Property IsDegrade As Boolean Implements Config.IInterieur.IsDegrade
        Get
            Return mIsDegrade
        End Get
        Set(value As Boolean)
            mIsDegrade = value
        End Set
    End Property
    Public Property IsHachure As Boolean Implements Config.IInterieur.IsHachure
        Get
            Return mIsHachure
        End Get
        Set(value As Boolean)
            mIsHachure = value
        End Set
    End Property
    Public Property Opacite As Integer Implements Config.IInterieur.Opacite
        Get
            Return mOpacite
        End Get
        Set(value As Integer)
            mOpacite = value
            ' Rewrites the stored alpha of both colours. The value mOpacite/100*255 is narrowed to
            ' an integer, so Opacite 40 gives alpha 102.
            mCol1 = Color.FromArgb(mOpacite / 100 * 255, mCol1)
            mCol2 = Color.FromArgb(mOpacite / 100 * 255, mCol2)
        End Set
    End Property
    Public Property TypeHachure As HatchStyle Implements Config.IInterieur.TypeHachure
        Get
            Return mTypeHachure
        End Get
        Set(value As HatchStyle)
            mTypeHachure = value
        End Set
    End Property


    ''' <summary>
    ''' Key of the fill catalogue in MyInstanceFactory. The constructors look up "Defaut" and the
    ''' named entries through it.
    ''' </summary>
    Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
        Get
            Return MyInstanceFactory.TypeXMLObject.Interieur
        End Get
    End Property

    ''' <summary>
    ''' True copies the catalogue entry "Defaut"; False keeps the field initialisers, as Clone needs.
    ''' The icon of the fill starts empty.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        ' The icon is created before any catalogue copy, because copying writes into mIcone.
        mIcone = New MyBackIcone
        If HasInit Then
            ' If the catalogue yields Nothing for "Defaut", the fields keep their initial values.
            ' Otherwise the name is taken from the entry and the remaining values are left to
            ' GetProprietesFrom.
            Dim B As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject).Item("Defaut")
            If B IsNot Nothing Then
                Nom = B.Nom
                GetProprietesFrom(B)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Always starts from the "Defaut" catalogue entry. GetFromBytes relies on this, so a record
    ''' without its presence flag comes back as that default.
    ''' </summary>
    Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' As MyBord.New(Nom): a registered name is cloned, else a KnownColor name sets Col1, else the
    ''' field initialisers stay (the map's background and frame fills are named this way).
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        mIcone = New MyBackIcone
        ' A Nothing name leaves only the empty icon and never reaches the ToUpper calls in
        ' SetColorFromString.
        If Nom Is Nothing Then Exit Sub
        ' A registered name takes precedence over a KnownColor of the same spelling.
        If MyInstanceFactory.Instance(TypeObject).ContainsKey(Nom) Then
            Dim B As MyXMLObjectFactory = CType(MyInstanceFactory.Instance(TypeObject).Item(Nom).Clone, MyXMLObjectFactory)
            Me.Nom = B.Nom
            GetProprietesFrom(B)
        ElseIf SetColorFromString(Nom) Then
            ' A colour given by name produces an anonymous fill, not a catalogue entry called
            ' after the colour.
            Me.Nom = ""
        End If
    End Sub
    ''' <summary>
    ''' Case-insensitive linear search over the KnownColor names. On a match Col1 goes through its
    ''' setter, so the colour's alpha becomes the opacity (Red gives 100, Transparent gives 0) and
    ''' the fill is switched on. Col2 is left untouched.
    ''' </summary>
    Public Function SetColorFromString(ByVal sColor As String) As Boolean
        Dim S, AN() As String
        AN = [Enum].GetNames(GetType(KnownColor))
        For Each S In AN
            If S.ToUpper = sColor.ToUpper Then
                Col1 = Color.FromName(S)
                Return True
            End If
        Next
        Return False
    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** SET PROC OPTIONS ***************************
    ' *****************************************************************************
    Public Sub SetProcOptions(ByVal P As Config.MyProc)
        ' Intervient dans les fonctions de dessin pour terminer convenablement la fonction
        ' dessin() appelé par la PROC. Le flag est Dessin de niveau 0 et 2

        Dim t0 As Date = Date.Now
        Dim BackBase As MyInterieur
        Dim BackAjout As MyInterieur
        Dim TpsDeTraitement As TimeSpan
        ' Progress is reported only through the InfoLog event. With no handler attached, these
        ' calls do nothing.
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & ControlChars.Tab & "Début de la Proc BACK, " & t0.ToLongDateString & " " & t0.ToLongTimeString)
        onInfoLog("")
        Dim NomBack As String

        ' V1. RECUPERATION DU NOM
        ' ************************
        ' Option NOM
        If P("NOM").IsInit = False Then
            ' NOM must be present and non-empty. Either failure throws before this instance is
            ' changed.
            Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un arrière plan")
        End If
        NomBack = P("NOM").GetString("")
        If NomBack = "" Then
            Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un arrière plan")
        End If


        ' ******************************** Traitement a l'ouverture *****************************
        ' VERIFIE SI LE BACK EXISTE DEJA
        ' I. Vérifie si l'arrière plan existe déjà
        If P("REPLACE").IsInit = False Then
            ' Without REPLACE, an existing name is an error. With REPLACE this check is skipped
            ' and the fill is added under the same name at the end.
            If MyInterieurs.Instance.ContainsKey(NomBack) = True Then
                Throw New MyErreurException("l'arrière plan " & NomBack & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
            End If
        End If
        ' Option OUVRE
        If P("OUVRE").IsInit Then
            ' OUVRE NOM seeds this fill from a registered one. An unknown name only logs a
            ' warning, and the current values are kept.
            If P("OUVRE").Args("NOM").IsInit Then
                If MyInterieurs.Instance.ContainsKey(P("OUVRE").Args("NOM").GetString("")) Then
                    BackBase = MyInterieurs.Instance.Item(P("OUVRE").Args("NOM").GetString(""))
                    If BackBase IsNot Nothing Then
                        GetProprietesFromBackground(BackBase)
                    End If
                Else
                    onInfoLog("ATTENTION:" & ControlChars.Tab & "L'arrière plan prédéfini " & P("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
                End If
            End If
        End If

        ' Passing Me as the default makes GetBackFromOption write the ARRIEREPLAN arguments
        ' straight onto this instance and return Me. The exception is when those arguments name a
        ' registered fill: that fill is returned instead and copied in the next step.
        BackAjout = GetBackFromOption(P("ARRIEREPLAN"), "", Me)


        ' ******************************** Traitement a la fermeture *****************************
        ' AJOUTE LE BACK DANS LA COLLECTION
        GetProprietesFromBackground(BackAjout)
        ' Registration happens only after every option has been applied, so any exception above
        ' leaves MyInterieurs without this name.
        MyInterieurs.Instance.Add(NomBack, Me)
        onInfoLog("NOTE:" & ControlChars.Tab & "L'arrière plan " & NomBack & " est créé.")
        ' The elapsed time covers the whole procedure, from t0 taken at entry.
        TpsDeTraitement = (Date.Now - t0)
        onInfoLog("")
        onInfoLog("NOTE:" & ControlChars.Tab & "Fin de la Proc BACK, le traitement a pris : " & Fonctions.FormatIntervalTemps(TpsDeTraitement))
        onInfoLog("")

    End Sub

    ' DELEGATE D'EVENEMENT POUR ENVOYER DES INFORMATIONS CONCERNANT LE TRAITEMENT
    Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
    ''' <summary>
    ''' Raised for each log line of SetProcOptions, including the empty lines used as spacing.
    ''' </summary>
    Public Event InfoLog As InfoLogEventHandler
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    Public Function GetSyntaxeCOUCHEMSH() As String
        Return GetSyntaxeCOUCHEMSH("")
    End Function
    ''' <summary>
    ''' Builds a space-separated string of keywords, each prefixed by Prefix, that mirror the
    ''' arguments GetBackFromOption reads. Colours are written by name through
    ''' MyColor.GetNearestNamedColor, so an exact RGB value is not carried. With Prefix "", an
    ''' opaque plain fill yields " COLOR1 = &lt;name&gt; COLOR2 = &lt;name&gt; OPACITE = 100 ".
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String) As String
        Dim St As String
        St = " "
        If IsBack = True Then
            ' Col1.A and Col2.A come from Opacite, so an opacity of 0 writes both colours as
            ' Transparent.
            If Col1.A = 0 Then
                St &= Prefix & "COLOR1 = Transparent "
            Else
                St &= Prefix & "COLOR1 = " & MyColor.GetNearestNamedColor(Col1).Name & " "
            End If
            If Col2.A = 0 Then
                St &= Prefix & "COLOR2 = Transparent "
            Else
                St &= Prefix & "COLOR2 = " & MyColor.GetNearestNamedColor(Col2).Name & " "
            End If
            St &= Prefix & "OPACITE = " & Opacite.ToString & " "

            ' The gradient and hatch keywords appear only when their flag is on, so absence means
            ' off.
            If IsDegrade = True Then
                St &= Prefix & "IsDegrade "
                St &= Prefix & "DEGRADE = " & BackDegrade.ToString & " "
            End If
            If IsHachure = True Then
                St &= Prefix & "IsHachure "
                St &= Prefix & "STYLEHACHURE = " & TypeHachure.ToString & " "
            End If
        Else
            ' An empty fill writes only IsVide; colours and opacity are omitted.
            St &= Prefix & "IsVide"
        End If
        Return St
    End Function
    ''' <summary>
    ''' Only MyBackground and MyPuce sources copy anything, each through the MyInterieur it holds. A
    ''' MyBord, or any other type, leaves this fill unchanged.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal ob As IClipBoardable)
        If TypeOf ob Is MyBackground Then
            Dim B As MyBackground = ob
            GetProprietesFromBackground(B.Interieur)
        ElseIf TypeOf ob Is MyBord Then
        ElseIf TypeOf ob Is MyPuce Then
            Dim P As MyPuce = ob
            GetProprietesFromBackground(P.Back.Interieur)
        End If

    End Sub
    ''' <summary>
    ''' The copy order matters. Nom comes first so that the VIERGE rule in the Col1 setter sees the
    ''' new name. Col1 comes before Opacite and IsBack so that the explicit values overwrite the
    ''' ones the Col1 setter derives. The icon is copied into the existing mIcone.
    ''' </summary>
    Public Sub GetProprietesFromBackground(ByVal B As MyInterieur)
        Nom = B.Nom
        BackDegradeVitesse = B.BackDegradeVitesse
        BackDegradeSigma = B.BackDegradeSigma
        BackDegrade = B.BackDegrade
        Col1 = B.Col1
        Col2 = B.Col2
        Opacite = B.Opacite
        IsBack = B.IsBack
        IsDegrade = B.IsDegrade
        IsHachure = B.IsHachure
        TypeHachure = B.TypeHachure
        Centre = B.Centre
        mIcone.GetProprietesFromIcone(B.mIcone)
    End Sub
    ''' <summary>
    ''' Publishes the fill into the parser variables R, G, B, R2, G2, B2, HACHURE, DEGRADE, ISBACK,
    ''' TYPEHACHURE, TYPEDEGRADE, OPACITE, CENTREX and CENTREY, the same names
    ''' GetProprietesFromLigneTable reads back. Here the indices are used without a range check.
    ''' </summary>
    Public Sub SetProprietesToVars(ByRef Vars As Parseur.MyVariables)
        Dim I1, I2, I6, I7, I8, I9, I10, I11, I12, I13, I14 As Short
        I1 = Vars.IndiceVariable("R")
        I2 = Vars.IndiceVariable("G")
        I6 = Vars.IndiceVariable("B")
        I7 = Vars.IndiceVariable("R2")
        I8 = Vars.IndiceVariable("G2")
        I9 = Vars.IndiceVariable("B2")
        I10 = Vars.IndiceVariable("HACHURE")
        I11 = Vars.IndiceVariable("DEGRADE")
        I14 = Vars.IndiceVariable("ISBACK")
        I12 = Vars.IndiceVariable("TYPEHACHURE")
        I13 = Vars.IndiceVariable("TYPEDEGRADE")
        Dim I17 As Short = Vars.IndiceVariable("OPACITE")

        Dim I18 As Short = Vars.IndiceVariable("CENTREX")
        Dim I19 As Short = Vars.IndiceVariable("CENTREY")
        ' Only RGB is published; the alpha travels separately as OPACITE.
        Vars(I1).Valeur = Col1.R.ToString
        Vars(I2).Valeur = Col1.G.ToString
        Vars(I6).Valeur = Col1.B.ToString
        Vars(I7).Valeur = Col2.R.ToString
        Vars(I8).Valeur = Col2.G.ToString
        Vars(I9).Valeur = Col2.B.ToString
        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns each flag into 0 or 1, which the row
        ' reader interprets with <> 0.
        Vars(I10).Valeur = Math.Abs(CInt(IsHachure)).ToString
        Vars(I11).Valeur = Math.Abs(CInt(IsDegrade)).ToString
        Vars(I14).Valeur = Math.Abs(CInt(IsBack)).ToString
        ' Enums are written by name, for example BackwardDiagonal, which Enum.Parse accepts on the
        ' way back.
        Vars(I12).Valeur = TypeHachure.ToString
        Vars(I13).Valeur = BackDegrade.ToString

        Vars(I17).Valeur = Opacite.ToString

        Vars(I18).Valeur = Centre.X.ToString
        Vars(I19).Valeur = Centre.Y.ToString
        mIcone.SetProprietesToVars(Vars)

    End Sub





    ''' <summary>
    ''' Reads one table row. St holds the cell texts, and each variable index is the column of one
    ''' property. A negative index means the column is absent and the property usually keeps its
    ''' current value.
    ''' </summary>
    Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As Parseur.MyVariables)
        Dim I1 As Short = -1
        Dim I2 As Short = -1
        Dim I3 As Short = -1
        Dim I4 As Short = -1
        Dim I5 As Short = -1
        Dim I6 As Short = -1
        Dim I7 As Short = -1
        Dim I8 As Short = -1
        Dim I9 As Short = -1
        Dim I10 As Short = -1
        Dim I11 As Short = -1
        Dim I12 As Short = -1
        Dim I13 As Short = -1
        Dim I14 As Short = -1

        I1 = Vars.IndiceVariable("R")
        I2 = Vars.IndiceVariable("G")
        I3 = Vars.IndiceVariable("B")
        I4 = Vars.IndiceVariable("HACHURE")
        I5 = Vars.IndiceVariable("R2")
        I6 = Vars.IndiceVariable("G2")
        I7 = Vars.IndiceVariable("B2")
        I8 = Vars.IndiceVariable("TYPEHACHURE")
        I9 = Vars.IndiceVariable("TYPEDEGRADE")
        I10 = Vars.IndiceVariable("DEGRADE")
        I11 = Vars.IndiceVariable("ISBACK")
        I12 = Vars.IndiceVariable("OPACITE")
        I13 = Vars.IndiceVariable("CENTREX")
        I14 = Vars.IndiceVariable("CENTREY")
        ' Cells are converted from text implicitly. A non-numeric colour, flag or opacity cell
        ' throws into the outer Catch, which silently drops every later field while still letting
        ' the icon read the row.
        Try
            ' All three components must have a column before Col1 is touched; with only R and G
            ' present, Col1 keeps its value.
            If I1 >= 0 And I3 >= 0 And I2 >= 0 Then
                Dim R As Short = St(I1)
                Dim G As Short = St(I2)
                Dim B As Short = St(I3)
                ' Three-component FromArgb is opaque, so the Col1 setter resets the opacity to 100
                ' and switches the fill on. The OPACITE column is applied afterwards.
                Col1 = Color.FromArgb(R, G, B)
            End If
            If I5 >= 0 And I7 >= 0 And I6 >= 0 Then
                Dim R As Short = St(I5)
                Dim G As Short = St(I6)
                Dim B As Short = St(I7)
                Col2 = Color.FromArgb(R, G, B)
            End If

            ' Cas des trais il n'y a pas d'option ISBACK, les trais ne sont pas visible
            If I11 >= 0 Then
                IsBack = (CShort(St(I11)) <> 0)
            Else
                ' A row without an ISBACK column is treated as filled.
                IsBack = True
            End If
            If I4 >= 0 Then
                IsHachure = (CShort(St(I4)) <> 0)
                If I8 >= 0 Then
                    Try
                        ' An unrecognised hatch name falls back to BackwardDiagonal. This
                        ' Enum.Parse is case-sensitive and also accepts numeric text.
                        TypeHachure = [Enum].Parse(GetType(HatchStyle), St(I8))
                    Catch ex As Exception
                        TypeHachure = HatchStyle.BackwardDiagonal
                    End Try
                End If
            Else
                IsDegrade = False
            End If
            If I10 >= 0 Then
                IsDegrade = (CShort(St(I10)) <> 0)
                If I9 >= 0 Then
                    Try
                        ' An unrecognised gradient name falls back to LinAiVsVMx.
                        BackDegrade = [Enum].Parse(GetType(Config.IInterieur.TypeDegrade), St(I9))
                    Catch ex As Exception
                        BackDegrade = Config.IInterieur.TypeDegrade.LinAiVsVMx
                    End Try
                End If
            Else
                ' Without a DEGRADE column the gradient is switched off, even if it was on before.
                IsDegrade = False
            End If
            If I12 >= 0 Then
                ' Goes through the Opacite setter, so a cell of 40 gives both colours alpha 102.
                Opacite = CShort(St(I12))
                If Opacite > 100 Or Opacite < 0 Then
                    Opacite = 100
                End If
            End If

            ' Centre is read only when both columns exist. Text that does not convert falls back
            ' to the middle of the shape, 50% by 50%.
            If I13 >= 0 And I14 >= 0 Then
                Try
                    Centre = New Point(CShort(St(I13)), CShort(St(I14)))
                Catch ex As Exception
                    Centre = New Point(50, 50)
                End Try
            End If

        Catch ex As Exception
        End Try
        ' The icon reads its own columns from the same row, outside the Try, whatever happened
        ' above.
        mIcone.GetProprietesFromLigneTable(St, Vars)
    End Sub

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** SetInterieur *******************************
    ' *****************************************************************************



    Public Function SetInterieurSimple() As Boolean
        ' Edits this fill in a modal BackZonesSimple dialog built from it. On OK the dialog's fill
        ' is copied back and True is returned. Any other result leaves this fill unchanged and
        ' returns False. The dialog is closed on both paths.
        Dim Setting As New BackZonesSimple(Me)
        If Setting.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Nom = ""
            If Setting.mBack.Interieur.IsNamed Then
                Nom = Setting.mBack.Interieur.Nom
            Else
                ' Clearing the dialog's name first makes the copy below, which includes Nom, leave
                ' this fill anonymous.
                Setting.mBack.Interieur.Nom = ""
            End If
            GetProprietesFromBackground(Setting.mBack.Interieur)
            Setting.Close()
            Return True
        End If
        Setting.Close()
        Return False
    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** SetInterieur *******************************
    ' *****************************************************************************
    Public Function SetInterieur() As Boolean
        ' Same flow as SetInterieurSimple, using the full BackZones dialog.
        Dim Setting As New BackZones(Me)
        If Setting.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Nom = ""
            If Setting.mBack.Interieur.IsNamed Then
                Nom = Setting.mBack.Interieur.Nom
            Else
                Setting.mBack.Interieur.Nom = ""
            End If
            GetProprietesFromBackground(Setting.mBack.Interieur)
            Setting.Close()
            Return True
        End If
        Setting.Close()
        Return False
    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** GetBackFromOption **************************
    ' *****************************************************************************
    Public Shared Function GetBackFromOption(ByVal Op As Config.MyOption, ByVal Defaut As MyInterieur) As MyInterieur
        ' No prefix: reads the plain NOM, DEGRADE, COLOR1 and so on.
        Return GetBackFromOption(Op, "", Defaut)
    End Function
    ''' <summary>
    ''' Prefix lets one option carry several fills: Prefix "FOND" reads FONDNOM, FONDCOLOR1,
    ''' FONDDEGRADE and so on. A NOM that names a registered fill returns that fill and ignores
    ''' every other argument. An unknown NOM falls through to argument parsing.
    ''' </summary>
    Public Shared Function GetBackFromOption(ByVal Op As Config.MyOption, ByVal Prefix As String, ByVal Defaut As MyInterieur) As MyInterieur

        ' Vérifie si le prefix est inclut dans le Prefix + NOM
        If HasNom(Op, Prefix) = True Then
            ' Récupère l'objet contenu dans un Cache Inventaire
            Dim Cache As MyInterieur = GetNom(Op, Prefix)
            If Cache IsNot Nothing Then
                Return Cache
            End If
            ' Aucun objet enregistré sous ce Nom
        End If

        ' On continue l'extraction des paramètres
        GetBackFromOption = Defaut
        ' 1. Récupération de l'arrière plan de base
        ' *****************************************
        ' Degrade

        ' Récupère l'option de degradé
        If Op.Args(Prefix & "DEGRADE").IsInit = True Then
            ' Defaut is modified in place and returned; it is the same object, not a copy. A
            ' DEGRADE text that is not an exact, case-sensitive TypeDegrade name falls back to
            ' Erf. The later assignments run whether or not their argument exists: ISVIDE,
            ' ISDEGRADE and ISHACHURE are presence flags, so leaving them out means filled, no
            ' gradient and no hatch, whatever Defaut held. OPACITE is applied after the colours,
            ' so it sets the final alpha.
            Try
                GetBackFromOption.BackDegrade = [Enum].Parse(GetType(Config.IInterieur.TypeDegrade), Op.Args(Prefix & "DEGRADE").Texte, False)
            Catch ex As Exception
                GetBackFromOption.BackDegrade = Config.IInterieur.TypeDegrade.Erf
            End Try
        End If

        ' Récupère l'option de style de hachure
        GetBackFromOption.TypeHachure = Op.Args(Prefix & "STYLEHACHURE").GetStyleHachure(GetBackFromOption.TypeHachure)
        ' Récupère la première couleur
        GetBackFromOption.Col1 = Op.Args(Prefix & "COLOR1").GetColor(GetBackFromOption.Col1)
        ' Récupère la seconde couleur
        GetBackFromOption.Col2 = Op.Args(Prefix & "COLOR2").GetColor(GetBackFromOption.Col2)
        ' Vérifie si l'arrière plan est un vide
        GetBackFromOption.IsBack = Not (Op.Args(Prefix & "ISVIDE").IsInit)
        ' Vérifie si l'arrière plan est un degradé
        GetBackFromOption.IsDegrade = Op.Args(Prefix & "ISDEGRADE").IsInit
        ' Vérifie si l'arrière plan est un hachage
        GetBackFromOption.IsHachure = Op.Args(Prefix & "ISHACHURE").IsInit
        ' Récupère l'opacité
        GetBackFromOption.Opacite = Op.Args(Prefix & "OPACITE").GetInteger(GetBackFromOption.Opacite)
    End Function
    Public Shared Function HasNom(ByVal Op As Config.MyOption) As Boolean
        ' No prefix: tests the plain NOM argument.
        Return HasNom(Op, "")
    End Function
    ''' <summary>
    ''' Only checks that a NOM argument is present, not that it names a registered fill; GetNom does
    ''' the lookup.
    ''' </summary>
    Public Shared Function HasNom(ByVal Op As Config.MyOption, ByVal Prefix As String) As Boolean
        ' S'il existe un Nom, c'est un Backg déjà existant exit de la fonction
        HasNom = Op.Args(Prefix & "NOM").IsInit
    End Function
    Public Shared Function GetNom(ByVal Op As Config.MyOption) As MyInterieur
        ' No prefix: looks up the plain NOM argument.
        Return GetNom(Op, "")
    End Function
    Public Shared Function GetNom(ByVal Op As Config.MyOption, ByVal Prefix As String) As MyInterieur
        Dim STmp As String
        STmp = Op.Args(Prefix & "NOM").GetString("")
        ' Returns whatever MyInterieurs.Instance.Item gives for the name. GetBackFromOption treats
        ' Nothing as "not registered".
        GetNom = MyInterieurs.Instance.Item(STmp)
    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** DRAW ***************************************
    ' *****************************************************************************
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
        ' Closed is ignored, because an interior is always filled as a closed area.
        Draw(g, P)
    End Sub
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
        ' Closed is ignored here too.
        Draw(g, P)
    End Sub
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)
    End Sub
    Public Overloads Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath)
        Dim I As Integer
        ' Nothing entries are skipped. Each path gets its own brush sized to its own bounds, so a
        ' gradient restarts on every path.
        For I = 0 To P.Length - 1
            If P(I) IsNot Nothing Then
                Draw(g, P(I))
            End If
        Next
    End Sub
    Public Overloads Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath)
        Dim R As RectangleF
        Dim bk As Brush
        Dim pn As Pen

        ' Affiche le background uniquement s'il est demandé
        If IsBack AndAlso Not P Is Nothing Then
            Try
                ' The brush is sized to the path's bounds. A path with zero width or height is not
                ' filled at all.
                R = P.GetBounds()
                If R.Width = 0 Or R.Height = 0 Then
                    Exit Sub
                End If
                pn = New Pen(Col1, 1)
                bk = GetBrush(R)
                pn.Brush = bk
                ' Any GDI+ failure while building the brush or filling is swallowed, so a bad path
                ' draws nothing instead of interrupting the caller's drawing.
                g.FillPath(bk, P)
                bk.Dispose()
                pn.Dispose()
            Catch ex As Exception
                ' Exception dans les cas de GDI
            End Try
        End If
    End Sub
    Public Overloads Sub Draw(ByVal g As Graphics, ByVal R As Region)
        Dim Rect As RectangleF
        Dim bk As Brush
        Dim pn As Pen

        ' Affiche le background uniquement s'il est demandé
        If IsBack AndAlso Not R Is Nothing AndAlso Not R.IsEmpty(g) Then
            ' Same flow as the path overload, but the bounds come from the region in g's
            ' coordinates, and errors are not caught here.
            Rect = R.GetBounds(g)
            If Rect.Width = 0 Or Rect.Height = 0 Then
                Exit Sub
            End If
            pn = New Pen(Col1, 1)
            bk = GetBrush(Rect)
            pn.Brush = bk
            g.FillRegion(bk, R)
            bk.Dispose()
            pn.Dispose()
        End If
    End Sub

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** DRAW ICONE *********************************
    ' *****************************************************************************
    Public Sub DrawIcone(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer, ByVal Back As MyBackground)
        ' The icon is drawn whether or not IsBack is set; Back is handed through to it.
        mIcone.Draw(g, x, y, Back)
    End Sub


    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** Get Brush **********************************
    ' *****************************************************************************
    Public Function GetBrush(ByVal R As RectangleF) As Brush
        ' Gradient takes precedence over hatch, and hatch over solid, so a fill with both flags on
        ' paints as a gradient. The caller owns the returned brush and disposes it.
        If IsDegrade Then
            Return GetLinearGradientBrush(R)
        ElseIf IsHachure Then
            Return GetHatchBrush()
        Else
            Return GetSolidBrush()
        End If
    End Function
    Public Function GetSolidBrush() As Brush
        Return New SolidBrush(Col1)
    End Function
    Public Function GetLinearGradientBrush(ByVal R As RectangleF) As Brush
        Dim B As SolidBrush
        Dim Bd As LinearGradientBrush
        Dim Bp As PathGradientBrush
        Dim GP As GraphicsPath

        ' A zero width or height makes a LinearGradientBrush throw, so a solid Col1 brush is
        ' returned instead.
        If R.Width = 0 Or R.Height = 0 Then
            Return New SolidBrush(Col1)
        End If
        If BackDegrade = Config.IInterieur.TypeDegrade.Aucun Then
            B = New SolidBrush(Col1)
            Return B
        ElseIf BackDegrade = Config.IInterieur.TypeDegrade.LinAiVsHMx Then
            Bd = New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Horizontal)
            Return Bd
        ElseIf BackDegrade = Config.IInterieur.TypeDegrade.LinAiVsVMx Then
            Bd = New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Vertical)
            Return Bd
        ElseIf BackDegrade = Config.IInterieur.TypeDegrade.Sigma Then
            Bd = New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Horizontal)
            Bd.SetSigmaBellShape(BackDegradeSigma, BackDegradeVitesse)
            Return Bd
        ElseIf BackDegrade = Config.IInterieur.TypeDegrade.Erf Then
            Bd = New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Vertical)
            Bd.SetSigmaBellShape(BackDegradeSigma, BackDegradeVitesse)
            Return Bd
        ElseIf BackDegrade = Config.IInterieur.TypeDegrade.Rectangle Then
            GP = New GraphicsPath
            GP.AddEllipse(GetRectangleEllipse(R))
            Bp = New PathGradientBrush(GP)
            GP.Dispose()
            Bp.CenterColor = Col1
            Bp.SurroundColors = {Col2}
            Bp.WrapMode = WrapMode.Clamp
            Bp.CenterPoint = New PointF(R.X + (Centre.X * R.Width / 100), R.Y + (Centre.Y * R.Height / 100))
            Return Bp
        Else
            ' Any other TypeDegrade value yields Nothing.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' A circle centred on R with a radius of half R's diagonal, so the radial gradient reaches
    ''' every corner. For R = (0, 0, 200, 100) the centre is (100, 50) and the radius is sqrt(100² +
    ''' 50²) ≈ 111.8, giving (-11.8, -61.8, 223.6, 223.6). A zero radius becomes 0.0001, so the
    ''' ellipse is never a point.
    ''' </summary>
    Public Function GetRectangleEllipse(ByVal R As RectangleF) As RectangleF
        Dim Ctr As PointF
        Ctr = New PointF(R.X + (R.Width / 2), R.Y + (R.Height / 2))
        Dim Dist As Double = System.Math.Sqrt((R.X - Ctr.X) ^ 2 + (R.Y - Ctr.Y) ^ 2)
        If Dist <= 0 Then
            Dist = 0.0001
        End If
        Return New RectangleF(CSng(Ctr.X - Dist), CSng(Ctr.Y - Dist), CSng(2 * Dist), CSng(2 * Dist))
    End Function
    Public Function GetHatchBrush() As Brush
        ' Col1 is the colour of the hatch lines and Col2 the background between them, both with
        ' the fill's opacity.
        Return New HatchBrush(TypeHachure, Col1, Col2)
    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** FormeBase **********************************
    ' *****************************************************************************
    ' Dessine un disque
    Public Sub DrawDisque(ByVal g As Graphics, ByVal R As RectangleF)
        Dim Bk As Brush
        If IsBack Then
            ' Evite de gerer les cas pourris
            If R.Width = 0 Or R.Height = 0 Then
                Exit Sub
            End If
            ' The brush is built from this shape's own bounds, so a gradient spans the shape
            ' rather than the whole drawing; it is disposed right after filling.
            Bk = GetBrush(R)
            g.FillEllipse(Bk, R)
            Bk.Dispose()
        End If
    End Sub

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** FormeBase **********************************
    ' *****************************************************************************
    ' Dessine un rectangle
    Public Sub DrawRectangle(ByVal g As Graphics, ByVal R As RectangleF)
        Dim Bk As Brush
        If IsBack Then
            ' Evite de gerer les cas pourris
            If R.Width = 0 Or R.Height = 0 Then
                Exit Sub
            End If
            Bk = GetBrush(R)
            g.FillRectangle(Bk, R)
            Bk.Dispose()
        End If
    End Sub

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** FormeBase **********************************
    ' *****************************************************************************
    ' Dessine un Arc
    Public Sub DrawArc(ByVal g As Graphics, ByVal R As RectangleF, ByVal StartAngle As Single, ByVal SweepAngle As Single)
        Dim Bk As Brush
        Dim GP As GraphicsPath
        If IsBack Then
            ' Evite de gerer les cas pourris
            If R.Width = 0 Or R.Height = 0 Then
                Exit Sub
            End If
            Bk = GetBrush(R)
            GP = New GraphicsPath
            ' FillPath closes the open arc with a straight chord, so the area painted is the
            ' segment between the arc and its chord. Both angles are in degrees.
            GP.AddArc(R, StartAngle, SweepAngle)
            g.FillPath(Bk, GP)
            GP.Dispose()
            Bk.Dispose()
        End If
    End Sub

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** FormeBase **********************************
    ' *****************************************************************************
    ' Dessine un Camembert
    Public Sub DrawPie(ByVal g As Graphics, ByVal R As RectangleF, ByVal Angle1 As Single, ByVal Angle2 As Single)
        Dim Bk As Brush
        If IsBack Then
            ' Evite de gerer les cas pourris
            If R.Width = 0 Or R.Height = 0 Then
                Exit Sub
            End If
            Bk = GetBrush(R)
            ' The rectangle is rounded to integers for FillPie. Angle1 is the start angle and
            ' Angle2 the sweep, both in degrees, measured clockwise.
            g.FillPie(Bk, Rectangle.Round(R), Angle1, Angle2)
            Bk.Dispose()
        End If
    End Sub


    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** FormeBase **********************************
    ' *****************************************************************************
    ' Dessine une fleche
    Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal AAC As AdjustableArrowCap)
        ' Strokes the cardinal spline through oP with a pen Epaisseur wide, painted with this
        ' fill's brush and ending in the AAC cap. A zero width draws nothing.
        If IsBack Then
            Dim PP As GraphicsPath
            Dim Py As Pen
            Dim By As Brush
            Dim R As RectangleF

            If Epaisseur = 0 Then
                Exit Sub
            End If
            PP = New GraphicsPath
            ' A fixed tension of 0.5.
            PP.AddCurve(oP, 0.5)
            R = PP.GetBounds
            ' The brush rectangle is the curve's bounds grown by Epaisseur on each side, then
            ' shifted by -Epaisseur/2. For bounds (0, 0, 100, 0) and Epaisseur 4 this gives (-4,
            ' -4, 108, 8), then (-6, -6, 108, 8). Growing it also gives a straight horizontal or
            ' vertical curve the non-zero height or width a gradient brush needs.
            R.Inflate(Epaisseur, Epaisseur)
            R.Offset(-Epaisseur / 2, -Epaisseur / 2)
            By = GetBrush(R)
            Py = New Pen(By, Epaisseur)
            Py.CustomEndCap = AAC
            g.DrawPath(Py, PP)
            PP.Dispose()
            By.Dispose()
            Py.Dispose()
        End If
    End Sub
    Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal Tension As Integer, ByVal AAC As AdjustableArrowCap)
        If IsBack Then
            Dim PP As GraphicsPath
            Dim Py As Pen
            Dim By As Brush
            Dim R As RectangleF

            If Epaisseur = 0 Then
                Exit Sub
            End If
            PP = New GraphicsPath
            ' Tension is given in hundredths: 50 gives the 0.5 of the other overload, and 0 gives
            ' straight segments.
            PP.AddCurve(oP, Tension / 100)
            R = PP.GetBounds
            R.Inflate(Epaisseur, Epaisseur)
            R.Offset(-Epaisseur / 2, -Epaisseur / 2)
            By = GetBrush(R)
            Py = New Pen(By, Epaisseur)
            Py.CustomEndCap = AAC
            g.DrawPath(Py, PP)
            PP.Dispose()
            By.Dispose()
            Py.Dispose()
        End If
    End Sub


    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** Interne ************************************
    ' *****************************************************************************
    Private Enum InternalEnum
        ''' <summary>
        ''' Reserved fill names checked by IsInterne; None = 99 stands for "no match".
        ''' </summary>
        Defaut
        CarteSelection
        Survol
        DefautCarte
        DefautPolygone
        Etiquette
        Vierge
        None = 99
    End Enum
    ''' <summary>
    ''' A fill is internal when its name matches an InternalEnum member, ignoring case, so "vierge"
    ''' counts. Enum.TryParse also accepts numeric text, so a name such as "42" counts too, while
    ''' "99" maps to None and does not.
    ''' </summary>
    Public Overrides Function IsInterne() As Boolean
        If Nom <> "" And IsNamed() Then
            Dim I As InternalEnum = InternalEnum.None
            If Not [Enum].TryParse(Nom, True, I) Then I = InternalEnum.None
            If I <> InternalEnum.None Then
                Return True
            End If
        End If
        Return False
    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** GetXML *************************************
    ' *****************************************************************************

    Public Overrides Function GetXMLAll(niveau As Integer) As String
        ' Writes the full <Back Nom="..."> element, always with IsBack and Col1. Opacite is
        ' written only when it differs from 100. Col2 and the gradient, hatch and centre tags are
        ' written only when a gradient or hatch is on; when they are absent, SetXMLBulk keeps its
        ' current values for them.
        Dim St As New Text.StringBuilder
        Dim S1, S2 As String

        ' Construction de la Tabulation
        S1 = ""
        ' One tab per level: niveau 2 indents the opening tag by two tabs and its children by
        ' three.
        For i As Integer = 1 To niveau
            S1 &= ControlChars.Tab
        Next
        S2 = S1 & ControlChars.Tab


        St.Append(S1 & "<Back Nom=" & ControlChars.Quote & Nom & ControlChars.Quote & ">" & ControlChars.NewLine)
        Config.MyXML.SetBalise(St, niveau + 1, "IsBack", IsBack.ToString)
        Config.MyXML.SetBaliseColor(St, niveau + 1, "Col1", Col1)
        If Opacite <> 100 Then
            Config.MyXML.SetBalise(St, niveau + 1, "Opacite", Opacite.ToString)
        End If
        If IsDegrade Or IsHachure Then
            Config.MyXML.SetBaliseColor(St, niveau + 1, "Col2", Col2)
            Config.MyXML.SetBalise(St, niveau + 1, "BackDegradeVitesse", BackDegradeVitesse.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "BackDegradeSigma", BackDegradeSigma.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "BackDegrade", BackDegrade.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "IsDegrade", IsDegrade.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "IsHachure", IsHachure.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "TypeHachure", TypeHachure.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "Centre", Config.MyXML.GetXMLPoint(Centre))
        End If
        Config.MyXML.SetBaliseFerme(St, niveau, "Back")
        Return St.ToString

    End Function
    ''' <summary>
    ''' Three cases. A Nom already registered copies that fill and ignores the body. Otherwise an
    ''' Inherits child naming a registered fill seeds the values first. Then each child tag that is
    ''' present overrides one property, and absent tags leave it unchanged.
    ''' </summary>
    Public Overrides Sub SetXMLBulk(ByVal It As XPathNodeIterator)
        ' Met en place le nom
        Nom = ""
        Dim It1 As XPathNodeIterator
        ' Récupère le nom
        Dim N As String = It.Current.GetAttribute("Nom", "")
        If N <> "" Then
            ' S'il existe un Nom, c'est un Backg déjà existant exit de la fonction
            Nom = N
            If MyInterieurs.Instance.ContainsKey(Nom) Then
                GetProprietesFromBackground(MyInterieurs.Instance(Nom))
                Exit Sub
            End If
        End If
        ' Vérifie si l'inheritance est déjà défini
        It1 = It.Current.Select("Inherits")
        If It1.MoveNext() Then
            ' Looks up the Inherits text in MyInterieurs; a Nothing result skips the seeding.
            Dim BackBase As MyInterieur = MyInterieurs.Instance(It1.Current.Value)
            If BackBase IsNot Nothing Then
                GetProprietesFromBackground(BackBase)
                ' Restores the element's own name, which the copy above replaced with the base's
                ' name.
                Nom = N
            End If
        End If
        It1 = It.Current.Select("BackDegradeVitesse")
        If It1.MoveNext Then
            BackDegradeVitesse = Single.Parse(It1.Current.Value)
        End If

        It1 = It.Current.Select("BackDegradeSigma")
        If It1.MoveNext Then
            BackDegradeSigma = Single.Parse(It1.Current.Value)
        End If

        It1 = It.Current.Select("BackDegrade")
        If It1.MoveNext Then
            ' Parsed ignoring case; an unknown name throws to the caller.
            BackDegrade = [Enum].Parse(GetType(Config.IInterieur.TypeDegrade), It1.Current.Value, True)
        End If

        It1 = It.Current.Select("Col1")
        If It1.MoveNext Then
            Col1 = Config.MyXML.GetColorFromXML(It1)
        End If

        ' Définit si c'est un fond ou une coupure. Read after Col1, whose setter turns the fill on.
        It1 = It.Current.Select("IsBack")
        If It1.MoveNext Then
            IsBack = Boolean.Parse(It1.Current.Value)
        End If

        It1 = It.Current.Select("Col2")
        If It1.MoveNext Then
            Col2 = Config.MyXML.GetColorFromXML(It1)
        End If

        It1 = It.Current.Select("Opacite")
        If It1.MoveNext Then
            ' Read after both colours, so its value replaces the opacity the Col1 setter derived.
            ' Without this tag, the opacity is the one implied by the alpha of the colour read for
            ' Col1.
            Opacite = Integer.Parse(It1.Current.Value)
        End If

        It1 = It.Current.Select("IsDegrade")
        If It1.MoveNext Then
            IsDegrade = Boolean.Parse(It1.Current.Value)
        End If

        It1 = It.Current.Select("IsHachure")
        If It1.MoveNext Then
            IsHachure = Boolean.Parse(It1.Current.Value)
        End If

        It1 = It.Current.Select("TypeHachure")
        If It1.MoveNext Then
            TypeHachure = [Enum].Parse(GetType(HatchStyle), It1.Current.Value, True)
        End If

        It1 = It.Current.Select("Centre")
        If It1.MoveNext Then
            ' Read as "x;y", for example "50;50". Any other number of parts leaves Centre
            ' unchanged, and non-integer parts throw.
            Dim StTmp() As String = It1.Current.Value.Split(";")
            If StTmp.Length = 2 Then
                Centre = New Point(Integer.Parse(StTmp(0)), Integer.Parse(StTmp(1)))
            End If
        End If

    End Sub

    Public Overrides Sub SetColor(ByVal c As Color)
        ' Turns this into a plain solid fill. The opacity follows c's alpha through the Col1
        ' setter.
        Col1 = c
        IsBack = True
        IsDegrade = False
        IsHachure = False
    End Sub

    ''' <summary>
    ''' Compares appearance, not identity. Two empty fills are equal whatever their colours. Filled
    ''' ones must match on Col1, opacity and both flags; on the gradient parameters, centre and Col2
    ''' only when a gradient is on; and on hatch style and Col2 only when hatching is on. Nom and
    ''' the icon are never compared.
    ''' </summary>
    Public Overrides Function Egale(ByVal ob As IClipBoardable) As Boolean
        Dim B As MyInterieur = ob

        If Me.IsBack <> B.IsBack Then
            Return False
        End If
        If Me.IsBack And B.IsBack Then
            If Not MyColor.Equals(Col1, B.Col1) Then
                Return False
            End If
            If Me.Opacite <> B.Opacite Then
                Return False
            End If
            If Me.IsDegrade <> B.IsDegrade Then
                Return False
            End If
            If Me.IsHachure <> B.IsHachure Then
                Return False
            End If
            If Me.IsDegrade Then
                If Me.BackDegradeVitesse <> B.BackDegradeVitesse Then
                    Return False
                End If
                If Me.BackDegradeSigma <> B.BackDegradeSigma Then
                    Return False
                End If
                If Me.BackDegrade <> B.BackDegrade Then
                    Return False
                End If
                If Not Me.Centre.Equals(B.Centre) Then
                    Return False
                End If
                If Not MyColor.Equals(Col2, B.Col2) Then
                    Return False
                End If
            End If
            If Me.IsHachure Then
                If Me.TypeHachure <> B.TypeHachure Then
                    Return False
                End If
                If Not MyColor.Equals(Col2, B.Col2) Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' A bodyless reference &lt;Back Nom="..."/&gt;. SetXMLBulk resolves it through MyInterieurs
    ''' when that name is registered there.
    ''' </summary>
    Private Function GetXMLNamed(ByVal niveau As Integer) As String

        Dim St, S1, S2 As String
        St = ""
        S1 = ""
        S2 = ""
        For i As Integer = 1 To niveau
            S1 &= ControlChars.Tab
        Next
        St &= S1 & "<Back Nom=" & ControlChars.Quote & Nom & ControlChars.Quote & "/>" & ControlChars.NewLine
        Return St

    End Function
    ''' <summary>
    ''' With IsHeader False, a named fill is written as a bare reference. Otherwise the full element
    ''' is written, preceded by the XML declaration when IsHeader is True. Unlike GetXMLAll, this
    ''' full form opens &lt;Back&gt; without a Nom attribute, so the name is not written.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim St As New Text.StringBuilder
        Dim S1, S2 As String

        ' Construction de la Tabulation
        S1 = ""
        For i As Integer = 1 To niveau
            S1 &= ControlChars.Tab
        Next
        S2 = S1 & ControlChars.Tab


        If IsHeader = True Then
            St.Append("<?xml version='1.0' encoding='UTF-8'?>")
            St.Append(ControlChars.NewLine)
            St.Append(ControlChars.NewLine)
        End If
        If IsHeader = False And IsNamed() Then
            Return Me.GetXMLNamed(niveau)
        End If

        Config.MyXML.SetBaliseOuvre(St, niveau, "Back")
        Config.MyXML.SetBalise(St, niveau + 1, "IsBack", IsBack.ToString)
        Config.MyXML.SetBaliseColor(St, niveau + 1, "Col1", Col1)
        If Opacite <> 100 Then
            Config.MyXML.SetBalise(St, niveau + 1, "Opacite", Opacite.ToString)
        End If
        If IsDegrade Or IsHachure Then
            Config.MyXML.SetBaliseColor(St, niveau + 1, "Col2", Col2)
            Config.MyXML.SetBalise(St, niveau + 1, "BackDegradeVitesse", BackDegradeVitesse.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "BackDegradeSigma", BackDegradeSigma.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "BackDegrade", BackDegrade.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "IsDegrade", IsDegrade.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "IsHachure", IsHachure.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "TypeHachure", TypeHachure.ToString)
            Config.MyXML.SetBalise(St, niveau + 1, "Centre", Config.MyXML.GetXMLPoint(Centre))
        End If
        Config.MyXML.SetBaliseFerme(St, niveau, "Back")
        Return St.ToString

    End Function

    ' *****************************************************************************
    ' *****************************************************************************
    ' ******************************** FromBytes **********************************
    ' *****************************************************************************
    ''' <summary>
    ''' Writes this fill into a 100-byte record, the reverse of GetFromBytes at Index 0: flags at 29,
    ''' centre at 67 and 68, Col1 RGB at 69 to 71, Col2 at 72 to 74, gradient type at 75, hatch
    ''' style at 76 and opacity at 77. The border of the same record goes to other bytes.
    ''' </summary>
    Public Sub SetBytes(ByVal B() As Byte)
        Dim Bl(7) As Boolean
        ' Bl(0) marks the record as holding a fill; GetFromBytes reads nothing without it. Bl(2)
        ' and Bl(3) record a zero alpha, and since the alpha comes from Opacite, an opacity of 0
        ' sets both.
        Bl(0) = True
        Bl(1) = IsBack
        Bl(2) = (Col1.A = 0)
        Bl(3) = (Col2.A = 0)
        Bl(4) = IsHachure
        Bl(5) = IsDegrade
        B(29) = MyConvert.BoolToByte(Bl)
        ' The centre is clamped to the byte range: -5 is stored as 0 and 300 as 255.
        B(67) = CByte(Math.Max(0, Math.Min(255, Centre.X)))
        B(68) = CByte(Math.Max(0, Math.Min(255, Centre.Y)))
        B(69) = Col1.R : B(70) = Col1.G : B(71) = Col1.B
        B(72) = Col2.R : B(73) = Col2.G : B(74) = Col2.B
        ' Enums are stored as their numeric value, which GetFromBytes casts back.
        B(75) = CByte(BackDegrade)
        B(76) = CByte(TypeHachure)
        B(77) = CByte(Opacite)
    End Sub

    ''' <summary>
    ''' Rebuilds a fill from the record starting at B(Index). It starts from the "Defaut" catalogue
    ''' entry via the parameterless constructor and overwrites it with the stored values only when
    ''' the presence flag is set.
    ''' </summary>
    Public Shared Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyInterieur
        Dim Bl1() As Boolean
        Dim Back As New MyInterieur

        Bl1 = MyConvert.GetBool(B(Index + 29))
        If Bl1(0) Then
            ' The stored colours are opaque RGB. The transparency flags may then replace them, and
            ' the stored opacity, applied last, sets the final alpha of both.
            Back.Col1 = Color.FromArgb(B(Index + 69), B(Index + 70), B(Index + 71))
            Back.Col2 = Color.FromArgb(B(Index + 72), B(Index + 73), B(Index + 74))
            If Bl1(2) Then
                Back.Col1 = Color.Transparent
            End If
            If Bl1(3) Then
                Back.Col2 = Color.Transparent
            End If
            ' Set after Col1, whose setter turns the fill on.
            Back.IsBack = Bl1(1)
            Back.IsHachure = Bl1(4)
            Back.IsDegrade = Bl1(5)
            Back.BackDegrade = CType(B(Index + 75), Config.IInterieur.TypeDegrade)

            ' Type de hachure
            Back.TypeHachure = CType(B(Index + 76), HatchStyle)

            ' Centre du degrade
            If Back.BackDegrade = Config.IInterieur.TypeDegrade.Rectangle Then
                ' Centre is read from the record only for the Rectangle kind, the one gradient
                ' that uses it; other kinds keep the default's centre.
                Back.Centre = New Point(B(Index + 67), B(Index + 68))
            End If

            ' Transparence du fond
            Back.Opacite = B(Index + 77)
        End If
        Return Back
    End Function

    ' Assigne le Clone de cet Objet
    Public Overrides Function Clone() As Object Implements ICloneable.Clone
        ' New(False) skips loading the catalogue default. IsBack is assigned after Col1, so the
        ' setter's switch-on does not override it. The clone gets the icon's own Clone rather than
        ' sharing mIcone.
        Dim Ob As New MyInterieur(False)
        Ob.Nom = Me.Nom
        Ob.BackDegradeVitesse = Me.BackDegradeVitesse
        Ob.BackDegradeSigma = Me.BackDegradeSigma
        Ob.BackDegrade = Me.BackDegrade
        Ob.Col1 = Me.Col1
        Ob.Col2 = Me.Col2
        Ob.Opacite = Me.Opacite
        Ob.IsDegrade = Me.IsDegrade
        Ob.IsHachure = Me.IsHachure
        Ob.TypeHachure = Me.TypeHachure
        Ob.IsBack = Me.IsBack
        Ob.mIcone = CType(mIcone.Clone(), MyBackIcone)
        Ob.Centre = Me.Centre
        Return Ob
    End Function

    Public Overrides Function CloneSansPositions(Ob As Object) As Object
        Return Nothing
    End Function

End Class
End Namespace
