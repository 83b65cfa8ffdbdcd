' Describes a shape background as a pair of an interior fill (MyInterieur) and a border (MyBord),
' keeps named backgrounds in the shared MyBackgrounds registry, and paints both onto
' GraphicsPaths. Instances are filled from several sources: a colour, a named registry or factory
' entry, a "Proc BACKGROUND" script option set, a colour schema, a fixed-offset byte record, XML
' nodes, or an edit dialog. Almost every copy path ends in GetProprietesFromBackground, which
' takes the name and clones the border and interior. It can write itself back out as XML, as a
' COUCHEMSH fragment or as a full BACKGROUND script, and named instances are written as a bare
' name reference.
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Formes.Proprietes
Imports System.Xml.XPath
Imports Selrazo.Utilities.Formats
Imports Selrazo.Config.Formats.MSH
Imports Selrazo.Utilities.Dessin.Backgrounds
Imports Selrazo.Utilities.Schemas

Namespace Dessin
<Serializable()> Public Class MyBackground
    Inherits MyXMLObjectFactory
    Implements ICloneable
    Implements IBackground

    ''' <summary>
    ''' Public fields that sit behind the Bord and Interieur properties; every constructor sets both
    ''' before anything else, so Draw, IsEmpty and the copy methods can dereference them without a
    ''' null check.
    ''' </summary>
    Public mBord As MyBord
    Public mInterieur As MyInterieur

    ''' <summary>
    ''' A named colour is first looked up by its name in the background registry; for example, if a
    ''' background is registered as "Red", Color.Red copies that whole background, border included.
    ''' Otherwise only the fill colour is set and the fill is switched on. Colours built with
    ''' FromArgb are never named colours, so they always take the direct branch.
    ''' </summary>
    Public Sub New(ByVal C As Color)
        ' Passes False so the factory "Defaut" entry is not loaded first, since it would only be
        ' overwritten here.
        Me.New(False)
        If C.IsNamedColor Then
            If MyBackgrounds.Instance.ContainsKey(C.Name) Then
                Me.GetProprietesFromBackground(CType(MyBackgrounds.Instance.Item(C.Name), MyBackground))
            Else
                Me.Interieur.Col1 = C
                Me.Interieur.IsBack = True
            End If
        Else
            Me.Interieur.Col1 = C
            Me.Interieur.IsBack = True
        End If
    End Sub
    ''' <summary>
    ''' With HasInit True, the new instance starts as a copy of the factory entry registered as
    ''' "Defaut" for the Background type. With False, it keeps the bare border and interior built
    ''' just above.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        Me.mBord = New MyBord(False)
        Me.mInterieur = New MyInterieur(False)
        If HasInit Then
            Dim Ob As MyXMLObjectFactory
            Ob = MyInstanceFactory.Instance(Me.TypeObject).Item("Defaut")
            If Ob IsNot Nothing Then
                Me.Nom = Ob.Nom
                Me.GetProprietesFrom(DirectCast(Ob, IClipBoardable))
            End If
        End If
    End Sub
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Takes a clone of the factory entry with that name; GetProprietesFrom then clones its border
    ''' and interior again. An unknown name leaves an empty, unnamed background.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        Me.mBord = New MyBord(False)
        Me.mInterieur = New MyInterieur(False)
        If MyInstanceFactory.Instance(Me.TypeObject).ContainsKey(Nom) Then
            Dim Ob As MyXMLObjectFactory
            Ob = DirectCast(MyInstanceFactory.Instance(Me.TypeObject).Item(Nom).Clone, MyXMLObjectFactory)
            Me.Nom = Ob.Nom
            Me.GetProprietesFrom(DirectCast(Ob, IClipBoardable))
        End If
    End Sub
    ''' <summary>
    ''' Runs a "Proc BACKGROUND" block. The checks run in this order: NOM must be given and not be
    ''' empty, and an existing name needs REPLACE. After that, OUVRE NOM can seed the properties
    ''' from an existing background, the ARRIEREPLAN and BORDURE options are laid over them, and the
    ''' result is added to the registry under NOM.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim T As TimeSpan
        Dim DateDebut As Date = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc BACKGROUND, " & DateDebut.ToLongDateString & " " & DateDebut.ToLongTimeString())
        onInfoLog("")
        If Not P.Item("NOM").IsInit Then
            Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un arrière plan")
        End If
        Dim Nom As String = P.Item("NOM").GetString("")
        If Nom = "" Then
            Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un arrière plan")
        End If
        ' The name check happens before any property is read, so a refused name leaves the
        ' registry untouched.
        If Not P.Item("REPLACE").IsInit AndAlso MyBackgrounds.Instance.ContainsKey(Nom) Then
            Throw New MyErreurException("L'arrière plan " & Nom & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
        End If
        ' A missing OUVRE source only logs a warning and processing goes on from the current
        ' properties.
        If P.Item("OUVRE").IsInit AndAlso P.Item("OUVRE").Args("NOM").IsInit Then
            If MyBackgrounds.Instance.ContainsKey(P.Item("OUVRE").Args("NOM").GetString("")) Then
                Dim Obj As MyBackground
                Obj = CType(MyBackgrounds.Instance.Item(P.Item("OUVRE").Args("NOM").GetString("")), MyBackground)
                If Obj IsNot Nothing Then
                    Me.GetProprietesFrom(DirectCast(Obj, IClipBoardable))
                End If
            Else
                onInfoLog("ATTENTION:" & vbTab & "L'arrière plan prédéfini " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
            End If
        End If
        ' Options overlay the current interior and border, so values copied from OUVRE survive
        ' wherever an option is not given.
        Me.Interieur = MyInterieur.GetBackFromOption(P.Item("ARRIEREPLAN"), "", Me.Interieur)
        Me.Bord = MyBord.GetBordFromOption(P.Item("BORDURE"), "", Me.Bord)
        ' Me itself is stored, not a copy, so later changes to this instance show through the
        ' registry entry.
        MyBackgrounds.Instance.Add(Nom, DirectCast(Me, MyXMLObjectFactory))
        onInfoLog("NOTE:" & vbTab & "L'arrière plan " & Nom & " est créé.")
        T = Date.Now.Subtract(DateDebut)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc BACKGROUND, le traitement a pris : " & Fonctions.FormatIntervalTemps(T))
        onInfoLog("")
    End Sub
    Public Event InfoLog(ByVal Info As String)
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    ''' <summary>
    ''' The interior is painted before the border so the fill never covers the outline; the same
    ''' order is kept in the single-path overload.
    ''' </summary>
    Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements IBackground.Draw
        Me.Interieur.Draw(g, P)
        Me.Bord.Draw(g, P, Closed)
    End Sub

    Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements IBackground.Draw
        Me.Interieur.Draw(g, P)
        Me.Bord.Draw(g, P, Closed)
    End Sub

    Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)

    End Sub

    ''' <summary>
    ''' Depends only on the interior fill flag; a background that has a visible border but no fill
    ''' still counts as empty.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Not Me.Interieur.IsBack
        End Get
    End Property

    ''' <summary>
    ''' Reads one interior record at fixed offsets from Index. Offset +29 holds a flag byte split
    ''' into booleans: flag 0 gates the whole read, and when it is False a default MyInterieur is
    ''' returned. Flag 1 sets IsBack, flags 2 and 3 force Col1 and Col2 to transparent, and flags 4
    ''' and 5 set hatching and gradient. Colours are opaque RGB triplets, for example bytes 255,0,0
    ''' at +69..+71 give an opaque red Col1.
    ''' </summary>
    Public Shared Function GetBackFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyInterieur
        Dim mBack As New MyInterieur
        Dim Bs() As Boolean = MyConvert.GetBool(B(Index + 29))

        If Bs(0) Then
            mBack.IsBack = Bs(1)
            mBack.Col1 = Color.FromArgb(CInt(B(Index + 69)), CInt(B(Index + 70)), CInt(B(Index + 71)))
            mBack.Col2 = Color.FromArgb(CInt(B(Index + 72)), CInt(B(Index + 73)), CInt(B(Index + 74)))
            If Bs(2) Then mBack.Col1 = Color.Transparent
            If Bs(3) Then mBack.Col2 = Color.Transparent
            mBack.IsHachure = Bs(4)
            mBack.IsDegrade = Bs(5)
            mBack.BackDegrade = CType(B(Index + 75), Selrazo.Config.IInterieur.TypeDegrade)
            mBack.TypeHachure = CType(B(Index + 76), System.Drawing.Drawing2D.HatchStyle)
            ' The centre point from +67 and +68 is applied only when the gradient type is Vierge;
            ' for any other type, Centre keeps its default.
            If mBack.BackDegrade = IInterieur.TypeDegrade.Vierge Then
                mBack.Centre = New Point(CInt(B(Index + 67)), CInt(B(Index + 68)))
            End If
            mBack.Opacite = B(Index + 77)
        End If
        Return mBack
    End Function
    ''' <summary>
    ''' Reads the border part of the same record. Offset +30 holds the flag byte, with flag 0 gating
    ''' the read and flag 1 setting IsBord. The colours sit at +80..+85, and six Int16 values
    ''' follow, two bytes each from +86 to +97, in the machine byte order that BitConverter uses.
    ''' The dash cap is at +98 and the border type at +99, so the record must reach at least Index +
    ''' 100 bytes.
    ''' </summary>
    Public Shared Function GetBordFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyBord
        Dim mBord As New MyBord
        Dim Bs() As Boolean
        Bs = MyConvert.GetBool(B(Index + 30))
        If Bs(0) Then
            mBord.IsBord = Bs(1)
            mBord.Color1 = Color.FromArgb(CInt(B(Index + 80)), CInt(B(Index + 81)), CInt(B(Index + 82)))
            mBord.Color2 = Color.FromArgb(CInt(B(Index + 83)), CInt(B(Index + 84)), CInt(B(Index + 85)))
            mBord.DWidth1 = BitConverter.ToInt16(B, Index + 86)
            mBord.DWidth2 = BitConverter.ToInt16(B, Index + 88)
            mBord.Espace1 = BitConverter.ToInt16(B, Index + 90)
            mBord.Espace2 = BitConverter.ToInt16(B, Index + 92)
            mBord.EspaceDot = BitConverter.ToInt16(B, Index + 94)
            mBord.LongueurDot = BitConverter.ToInt16(B, Index + 96)
            mBord.Pointille = CType(B(Index + 98), System.Drawing.Drawing2D.DashCap)
            mBord.mType = CType(B(Index + 99), Selrazo.Config.IBord.TypeBordure)
        End If
        Return mBord
    End Function
    Public Shared Function HasNom(ByVal Op As MyOption) As Boolean
        Return MyBackground.HasNom(Op, "")
    End Function
    ''' <summary>
    ''' The prefix is joined to the argument key, so Prefix "LEG" tests the argument "LEGNOM".
    ''' </summary>
    Public Shared Function HasNom(ByVal Op As MyOption, ByVal Prefix As String) As Boolean
        Dim NomOp As MyArg = Op.Args.Item(Prefix & "NOM")
        Return NomOp.IsInit
    End Function
    Public Shared Function GetNom(ByVal Op As MyOption) As MyBackground
        Return MyBackground.GetNom(Op, "")
    End Function
    ''' <summary>
    ''' Returns what the registry yields for the name, with no clone made here. GetFromOption
    ''' depends on a Nothing result to fall back to building the background from options.
    ''' </summary>
    Public Shared Function GetNom(ByVal Op As MyOption, ByVal Prefix As String) As MyBackground
        Dim mBack As MyBackground
        Dim C As String = Op.Args.Item(Prefix & "NOM").GetString("")
        mBack = CType(MyBackgrounds.Instance.Item(C), MyBackground)
        Return mBack
    End Function
    ''' <summary>
    ''' Reads the unprefixed SCHEMA and INDICESCHEMA arguments; there is no prefix overload of this
    ''' check. Both must be set.
    ''' </summary>
    Public Shared Function HasSchema(ByVal Op As MyOption) As Boolean
        Dim mReturn As Boolean = False
        Dim SchemaOp As MyArg = Op.Args.Item("SCHEMA")
        Dim IndiceSchemaOp As MyArg = Op.Args.Item("INDICESCHEMA")
        If SchemaOp.IsInit And IndiceSchemaOp.IsInit Then
            mReturn = True
        End If
        Return mReturn
    End Function
    Public Shared Function GetSchema(ByVal Op As MyOption) As MyBackground
        Return MyBackground.GetSchema(Op, "")
    End Function
    ''' <summary>
    ''' Starts from a default-initialised background (the factory "Defaut") and copies the schema
    ''' entry only when the schema exists and the index is in range. For a schema of 5 entries,
    ''' index 4 is used and index 5 is ignored, which leaves the default.
    ''' </summary>
    Public Shared Function GetSchema(ByVal Op As MyOption, ByVal Prefix As String) As MyBackground
        Dim mBack As New MyBackground
        Dim SchemaOp As MyArg = Op.Args.Item(Prefix & "SCHEMA")
        Dim IndiceSchemaOp As MyArg = Op.Args.Item(Prefix & "INDICESCHEMA")
        If SchemaOp.IsInit And IndiceSchemaOp.IsInit Then
            Dim Schema As MySchemaCouleur
            ' The schema argument is read with "Defaut" passed as its fallback value.
            Schema = CType(MySchemaCouleurs.Instance.Item(SchemaOp.GetString("Defaut")), MySchemaCouleur)
            If Schema IsNot Nothing Then
                Dim Ind As Integer = IndiceSchemaOp.GetInteger(0)
                If Ind >= 0 And Ind < Schema.Count Then
                    mBack.GetProprietesFromBackground(Schema.Item(Ind))
                End If
            End If
        End If
        Return mBack
    End Function
    Public Shared Function GetFromOption(ByVal Op As MyOption, ByVal Defaut As MyBackground, ByVal WithName As Boolean) As MyBackground
        Return MyBackground.GetFromOption(Op, "", Defaut, WithName)
    End Function
    ''' <summary>
    ''' When WithName is set and the name resolves in the registry, that background is returned
    ''' as-is and no option overrides apply. Otherwise the options are laid over Defaut, which is
    ''' changed in place and returned, so the caller's Defaut object is modified.
    ''' </summary>
    Public Shared Function GetFromOption(ByVal Op As MyOption, ByVal Prefix As String, ByVal Defaut As MyBackground, ByVal WithName As Boolean) As MyBackground
        Dim mBack As MyBackground

        If WithName And MyBackground.HasNom(Op, Prefix) Then
            Dim mBackground As MyBackground
            mBackground = MyBackground.GetNom(Op, Prefix)
            If mBackground IsNot Nothing Then
                Return mBackground
            End If
        End If

        mBack = Defaut
        mBack.Interieur = MyInterieur.GetBackFromOption(Op, Prefix, mBack.Interieur)
        ' Border options use their own prefix; with Prefix "" they are read under keys that begin
        ' with "BORD".
        mBack.Bord = MyBord.GetBordFromOption(Op, Prefix & "BORD", mBack.Bord)
        Return mBack
    End Function
    Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As MyVariables)
        Me.Interieur.GetProprietesFromLigneTable(St, Vars)
        Me.Bord.GetProprietesFromLigneTable(St, Vars)
    End Sub
    Public Sub SetProprietesToVars(ByRef Vars As MyVariables)
        Me.Interieur.SetProprietesToVars(Vars)
        Me.Bord.SetProprietesToVars(Vars)
    End Sub
    Public Sub GetProprietesFromLegend(ByVal B As MyBackground)
        Me.Nom = B.Nom
        Me.Interieur = CType(B.Interieur.Clone, MyInterieur)
        Me.Bord = CType(B.Bord.Clone, MyBord)
    End Sub
    Public Sub GetProprietesFromBackground(ByVal B As MyBackground)
        Me.Nom = B.Nom
        Me.Bord = CType(B.Bord.Clone, MyBord)
        Me.Interieur = CType(B.Interieur.Clone(), MyInterieur)
    End Sub
    ''' <summary>
    ''' Dispatches on the source type. A background copies its name, border and interior; a border
    ''' replaces only Bord and keeps the name and interior; a bullet (MyPuce) copies from its Back.
    ''' Any other type leaves this instance unchanged.
    ''' </summary>
    Public Overloads Overrides Sub GetProprietesFrom(ByVal Ob As IClipBoardable)
        If TypeOf Ob Is MyBackground Then
            Dim B As MyBackground
            B = CType(Ob, MyBackground)
            Me.GetProprietesFromBackground(B)
        ElseIf TypeOf Ob Is MyBord Then
            Dim B As MyBord
            B = CType(Ob, MyBord)
            Me.Bord = CType(B.Clone, MyBord)
        ElseIf TypeOf Ob Is MyPuce Then
            Dim B As MyPuce
            B = CType(Ob, MyPuce)
            Me.GetProprietesFromBackground(B.Back)
        End If
    End Sub
    ''' <summary>
    ''' Compares the interior first and then the border, and stops at the first difference. The name
    ''' does not take part in the comparison.
    ''' </summary>
    Public Overloads Overrides Function Egale(ByVal Ob As IClipBoardable) As Boolean
        If TypeOf Ob Is MyBackground Then
            Dim B As MyBackground
            B = CType(Ob, MyBackground)
            If Not Me.Interieur.Egale(B.Interieur) Then
                Return False
            End If
            If Not Me.Bord.Egale(B.Bord) Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' A named background is written only as a Nom reference. An unnamed one writes its interior
    ''' syntax followed by its border syntax, and PrefixeBord is passed on to the border.
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH(ByVal PrefixeBord As String) As String
        Dim mReturn As String
        mReturn = ""
        If Me.IsNamed Then
            mReturn = mReturn & " Nom = '" & Me.Nom & "'"
        Else
            mReturn = mReturn & Me.Interieur.GetSyntaxeCOUCHEMSH
            mReturn = mReturn & Me.Bord.GetSyntaxeCOUCHEMSH(PrefixeBord)
        End If
        Return mReturn
    End Function
    ''' <summary>
    ''' Produces a script that mirrors the options SetProcOptions reads. It always includes Replace,
    ''' so running the script again overwrites the registry entry instead of failing on the existing
    ''' name. The Nom argument is used only when this background has no name of its own.
    ''' </summary>
    Public Function GetSyntaxeBackground(ByVal Nom As String) As String
        Dim mReturn As String
        mReturn = "Proc BACKGROUND ;" & vbCrLf
        If Me.IsNamed Then
            mReturn = mReturn & " Nom " & Me.Nom & " ;" & vbCrLf
        Else
            mReturn = mReturn & " Nom " & Nom & " ;" & vbCrLf
        End If
        mReturn &= "  ArrierePlan " & Me.Interieur.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
        mReturn &= "  Bordure " & Me.Bord.GetSyntaxeCOUCHEMSH("") & " ;" & vbCrLf
        mReturn &= "  Replace ;" & vbCrLf
        mReturn &= "Finproc ;"
        Return mReturn
    End Function
    Private Class MyErreurException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Builds a two-line message: the first line names the failing option and says processing
        ''' stops, and the second carries the message text, both prefixed with "ERREUR:".
        ''' </summary>
        Public Sub New(message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class
    Private Class MyAttentionException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Same layout as the error form, but with "ATTENTION:" and a line saying processing
        ''' continues.
        ''' </summary>
        Public Sub New(message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class
    ''' <summary>
    ''' Opens the simple editor on this background. On OK, the dialog's result is copied in; its
    ''' name is kept only when it counts as named and is otherwise blanked before the copy. The
    ''' dialog is closed on both paths, and the return value tells whether anything changed.
    ''' </summary>
    Public Function SetBackgroundSimple() As Boolean
        Dim D As New BackZonesSimple(Me)
        If D.ShowDialog() = DialogResult.OK Then
            Me.Nom = ""
            If D.mBack.IsNamed Then
                Me.Nom = D.mBack.Nom
            Else
                ' Blanking the dialog's copy matters because GetProprietesFromBackground copies
                ' its Nom over the one set above.
                D.mBack.Nom = ""
            End If
            Me.GetProprietesFromBackground(D.mBack)
            D.Close()
            Return True
        End If
        D.Close()
        Return False
    End Function
    ''' <summary>
    ''' Full-editor version of SetBackgroundSimple, with the same name handling and the same close
    ''' order.
    ''' </summary>
    Public Function SetBackground() As Boolean
        Dim D As New BackZones(Me)
        If D.ShowDialog() = DialogResult.OK Then
            Me.Nom = ""
            If D.mBack.IsNamed Then
                Me.Nom = D.mBack.Nom
            Else
                D.mBack.Nom = ""
            End If
            Me.GetProprietesFromBackground(D.mBack)
            D.Close()
            Return True
        End If
        D.Close()
        Return False
    End Function
    Public Function SetBorduresSimple() As Boolean
        Return Me.Bord.SetBordureSimple()
    End Function
    Public Function SetInterieurSimple() As Boolean
        Return Me.Interieur.SetInterieurSimple()
    End Function

    ''' <summary>
    ''' Names treated as built-in backgrounds; None = 99 is the marker IsInterne uses for "not
    ''' built-in".
    ''' </summary>
    Private Enum InternalEnum
        Defaut
        Selection
        Survol
        DefautCarte
        DefautPolygone
        Etiquette
        Vierge
        None = 99
    End Enum
    ''' <summary>
    ''' The name is parsed case-insensitively against InternalEnum, so "selection" counts as
    ''' built-in. Enum.TryParse also accepts numeric text, so a name such as "3" parses to
    ''' DefautCarte and returns True, while "99" gives None and returns False.
    ''' </summary>
    Public Overrides Function IsInterne() As Boolean
        If Me.Nom <> "" And Me.IsNamed Then
            Dim I As InternalEnum = InternalEnum.None
            If Not [Enum].TryParse(Of InternalEnum)(Me.Nom, True, I) Then I = InternalEnum.None
            If I <> InternalEnum.None Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Always writes the full content with the name as an attribute, even for a named background;
    ''' GetXML instead writes only a reference in that case.
    ''' </summary>
    Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String
        Dim st As String
        Dim st1 As String
        Dim s As System.Text.StringBuilder = New Text.StringBuilder()
        st = ""
        Dim i As Integer
        For i = 1 To niveau
            st = st & vbTab
        Next
        st1 = st & vbTab
        s.Append(st & "<Background Nom=""" & Me.Nom & """>" & vbCrLf)
        s.Append(Me.Interieur.GetXML(False, niveau + 1))
        s.Append(Me.Bord.GetXML(False, niveau + 1))
        Selrazo.Config.MyXML.SetBaliseFerme(s, niveau, "Background")
        Return s.ToString
    End Function

    ''' <summary>
    ''' Reads in priority order. A name already in the registry copies that entry and stops,
    ''' ignoring the child nodes. Otherwise an "Inherits" node supplies a base background, and the
    ''' "Back" and "Bord" nodes are then laid over it.
    ''' </summary>
    Public Overrides Sub SetXMLBulk(ByVal It As System.Xml.XPath.XPathNodeIterator)
        Me.Nom = ""
        Dim It1 As XPathNodeIterator
        Dim NewNom As String = It.Current.GetAttribute("Nom", "")
        If NewNom <> "" Then
            Me.Nom = NewNom
            If MyBackgrounds.Instance.ContainsKey(Me.Nom) Then
                Me.GetProprietesFromBackground(CType(MyBackgrounds.Instance.Item(Me.Nom), MyBackground))
                Exit Sub
            End If
        End If
        It1 = It.Current.Select("Inherits")
        If It1.MoveNext Then
            Dim Ob As MyBackground
            Ob = CType(MyBackgrounds.Instance.Item(It1.Current.Value), MyBackground)
            If Ob IsNot Nothing Then
                Me.GetProprietesFromBackground(Ob)
                ' Copying from the base overwrote Nom with the base's name, so the node's own name
                ' (possibly empty) is put back.
                Me.Nom = NewNom
            End If
        End If
        It1 = It.Current.Select("Back")
        If It1.MoveNext Then
            Me.Interieur.SetXMLAll(It1)
        End If
        It1 = It.Current.Select("Bord")
        If It1.MoveNext Then
            Me.Bord.SetXMLAll(It1)
        End If
    End Sub

#Region "iBackground & iBord"
    ''' <summary>
    ''' Only the fill takes the given colour; the border is always reset to black.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal c As Color)
        Me.Interieur.SetColor(c)
        Me.Bord.SetColor(Color.Black)
    End Sub
    Public Overrides Function ToString() As String
        Dim mReturn As String
        If Me.IsNamed Then
            mReturn = Me.Nom
        Else
            mReturn = "Sans nom"
        End If
        mReturn &= ", Back = " & Me.Interieur.ToString & ", Bord = " & Me.Bord.ToString
        Return mReturn
    End Function
    ''' <summary>
    ''' Writes a self-closing element that carries only the name, which SetXMLBulk resolves through
    ''' the registry when it reads it back.
    ''' </summary>
    Private Function GetXMLNamed(ByVal niveau As Integer) As String

        Dim mReturn As String = ""
        Dim st As String = ""
        Dim st1 As String = ""
        Dim i As Integer
        For i = 1 To niveau
            st = st & vbTab
        Next
        mReturn &= st & "<Background Nom=""" & Me.Nom & """/>" & vbCrLf

        Return mReturn
    End Function
    Public Overloads Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim st As String
        Dim st1 As String
        Dim s As System.Text.StringBuilder = New Text.StringBuilder()
        st = ""
        Dim i As Integer
        For i = 1 To niveau
            st = st & vbTab
        Next
        st1 = st & vbTab

        If IsHeader Then
            s.Append("<?xml version='1.0' encoding='UTF-8'?>")
            s.Append(vbCrLf)
            s.Append(vbCrLf)
        End If
        ' With a header, the full content is always written, even when the background is named, so
        ' a standalone document never depends on the registry.
        If Not IsHeader And Me.IsNamed Then
            s.Append(Me.GetXMLNamed(niveau))
        Else
            Selrazo.Config.MyXML.SetBaliseOuvre(s, niveau, "Background")
            s.Append(Me.Interieur.GetXML(False, niveau + 1))
            s.Append(Me.Bord.GetXML(False, niveau + 1))
            Selrazo.Config.MyXML.SetBaliseFerme(s, niveau, "Background")
        End If
        Return s.ToString
    End Function
#End Region
#Region "Fonctions"
    ''' <summary>
    ''' Built with New(False) so the factory default is not loaded first. The border and interior
    ''' are deep-copied through their own Clone, so the copy and the original share neither.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object Implements ICloneable.Clone
        Dim mReturn As New MyBackground(False)

        mReturn.Nom = Me.Nom
        mReturn.Bord = CType(Me.Bord.Clone(), MyBord)
        mReturn.Interieur = CType(Me.Interieur.Clone(), MyInterieur)
        Return mReturn
    End Function
    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
        Return Nothing
    End Function
#End Region
#Region "Propriétés"

    ''' <summary>
    ''' The setter uses DirectCast, so assigning an IInterieur that is not a MyInterieur throws
    ''' InvalidCastException; the Bordure setter does the same for MyBord.
    ''' </summary>
    Property Background() As Selrazo.Config.IInterieur Implements Selrazo.Config.IBackground.Background
        Get
            Return Me.Interieur
        End Get
        Set(ByVal value As Selrazo.Config.IInterieur)
            Me.Interieur = DirectCast(value, MyInterieur)
        End Set
    End Property

    Property Bordure() As Selrazo.Config.IBord Implements Selrazo.Config.IBackground.Bordure
        Get
            Return Me.Bord
        End Get
        Set(ByVal value As Selrazo.Config.IBord)
            Me.Bord = DirectCast(value, MyBord)
        End Set
    End Property

    ''' <summary>
    ''' Selects this class's entry set in MyInstanceFactory, which is the source the "Defaut" and
    ''' by-name constructors copy from.
    ''' </summary>
    Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
        Get
            Return MyInstanceFactory.TypeXMLObject.Background
        End Get
    End Property

    Public Property Bord() As MyBord
        Get
            Return Me.mBord
        End Get
        Set(ByVal value As MyBord)
            Me.mBord = value
        End Set
    End Property

    Public Property Interieur() As MyInterieur
        Get
            Return Me.mInterieur
        End Get
        Set(ByVal value As MyInterieur)
            Me.mInterieur = value
        End Set
    End Property
#End Region
End Class
End Namespace
