' Holds one border style: widths, gaps, dash sizes, two colors, opacity and a type number. It can
' be loaded from named presets, script options, table rows, XML or a fixed byte record, and it can
' stroke GDI+ shapes. GetPen1 and GetPen2 turn the fields into up to two pens, sized by
' GetEpaisseur1 and GetEpaisseur2 and dashed by SetDash. Each stroking method strokes the second
' pen first and the first pen over it, disposes both, and draws nothing unless IsBord is set.
' Opacity lives both in mOpacite and in the alpha of the colors, and the Color1 and Opacite
' setters update each other.
Imports Selrazo.Config
Imports Selrazo.Utilities.Expressions
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Formats

Namespace Dessin

    <Serializable()> Public Class MyBord
        Inherits MyXMLObjectFactory
        Implements ICloneable, IBord


        ''' <summary>
        ''' Private error type; only the message-only constructor is used, by SetProcOptions, to
        ''' stop the BORD procedure.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            ''' <summary>
            ''' Builds a two-line message: the first line names the option and says processing
            ''' stops, the second carries the message, and each line starts with ERREUR and a tab.
            ''' </summary>
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
        ''' <summary>
        ''' Same layout as MyErreurException, but its lines start with ATTENTION and say processing
        ''' continues.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                ' The first line names the option, the second carries the message; both start with
                ' ATTENTION and a tab.
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Raised once per progress line written by SetProcOptions through onInfoLog; empty strings
        ''' are raised as spacer lines.
        ''' </summary>
        Public Event InfoLog(ByVal Info As String)

        ''' <summary>
        ''' Backing fields are public, so Inflate and the pen builders read and scale them directly.
        ''' Lengths are Single drawing units and default to 1, except mEspaceDot, which defaults to
        ''' 10.
        ''' </summary>
        Public mDWidth1 As Single = 1
        Public mEspace1 As Single = 1
        Public mDWidth2 As Single = 1
        Public mEspace2 As Single = 1
        Public mColor1 As Drawing.Color = Color.Black
        Public mColor2 As Drawing.Color = Color.Black
        ''' <summary>
        ''' A percentage from 0 to 100. Writing this field directly bypasses the Opacite setter, so
        ''' the alpha kept in mColor1 and mColor2 is not refreshed.
        ''' </summary>
        Public mOpacite As Integer = 100
        Public mTension As Integer = 0
        Public mEspaceDot As Single = 10
        Public mLongueurDot As Single = 1
        Public mPointille As Drawing.Drawing2D.DashCap = Drawing.Drawing2D.DashCap.Flat
        Public mIsBord As Boolean = False
        ''' <summary>
        ''' GetEpaisseur1, GetEpaisseur2, GetPen1 and GetPen2 switch on the numeric value of this
        ''' field.
        ''' </summary>
        Public mType As IBord.TypeBordure = IBord.TypeBordure.Defaut

        ''' <summary>
        ''' Names reserved for built-in borders. IsInterne matches Nom against them, ignoring case,
        ''' and None is its no-match value.
        ''' </summary>
        Private Enum InternalEnum
            Defaut
            CarteSelection
            Survol
            DefautCarte
            Selection
            Vierge
            None = 99
        End Enum

        ''' <summary>
        ''' le clone avec true rend defaut sinon rend vide
        ''' </summary>
        ''' <param name="HasInit"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal HasInit As Boolean)
            ' When the Defaut preset is not registered, the object keeps its declared field
            ' defaults and Nom stays unset.
            If HasInit Then
                Dim B As MyXMLObjectFactory
                ' TypeObject returns Bords, so this reads the border entry of the factory.
                B = MyInstanceFactory.Instance(TypeObject).Item("Defaut")
                If B IsNot Nothing Then
                    Nom = B.Nom
                    GetProprietesFrom(B)
                End If
            End If
        End Sub
        ''' <summary>
        ''' The parameterless form always tries to start from the Defaut preset.
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub
        ''' <summary>
        ''' Tries Nom first as a registered border and copies a clone of it. Otherwise it tries Nom
        ''' as a known color name, which sets Color1 and clears Nom. If neither matches, the fields
        ''' keep their declared defaults and Nom is not assigned.
        ''' </summary>
        Public Sub New(ByVal Nom As String)
            If MyInstanceFactory.Instance(TypeObject).ContainsKey(Nom) Then
                Dim B As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject).Item(Nom).Clone
                Me.Nom = B.Nom
                GetProprietesFrom(B)
            ElseIf SetColorFromString(Nom) Then
                Me.Nom = ""
            End If
        End Sub
        'transforme un string en couleur
        Public Function SetColorFromString(ByVal sColor As String) As Boolean
            Dim a(), st As String
            Dim i As Integer
            ' Compares against every KnownColor name ignoring case, so "red" and "RED" both give
            ' Red, and the first match wins. Setting Color1 also resets opacity from the color's
            ' alpha: "transparent" has alpha 0, so mOpacite becomes 0.
            a = [Enum].GetNames(GetType(KnownColor))
            For i = 0 To UBound(a)
                st = a(i)
                If st.ToUpper = sColor.ToUpper Then
                    Me.Color1 = Color.FromName(st)
                    Return True
                End If
            Next
            Return False
        End Function
        Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Bords
            End Get
        End Property
        ''' <summary>
        ''' Runs the BORD script procedure. It checks NOM and REPLACE, can start from a preset named
        ''' by OUVRE, overlays the BORDURE option and registers the result under NOM. Start, end and
        ''' elapsed time are logged through InfoLog.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Const NOMPROC = "BORD"
            Dim T As DateTime = Now
            Dim T1 As TimeSpan
            Dim B As MyBord
            Dim Nom As String
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc " & NOMPROC & ", " & T.ToLongDateString & " " & T.ToLongTimeString)
            onInfoLog("")
            ' NOM must be present and non-empty; both failures throw before anything is
            ' registered.
            If Not P.Item("NOM").IsInit Then Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer une bordure")
            Nom = P.Item("NOM").GetString("")
            If Nom = "" Then
                Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer une bordure")
            End If
            ' Without REPLACE an existing name is an error. With REPLACE the check is skipped and
            ' the Add below receives a name that is already present.
            If Not P.Item("REPLACE").IsInit Then
                If MyBords.Instance.ContainsKey(Nom) Then
                    Throw New MyErreurException("La bordure " & Nom & " exite déjà. Utilisez l'option REPLACE pour la remplacer.")
                End If
            End If
            ' OUVRE with a NOM argument loads that preset into this object first, so the BORDURE
            ' arguments are layered on top of it. An unknown preset only logs a warning and
            ' processing goes on.
            If P.Item("OUVRE").IsInit Then
                If P.Item("OUVRE").Args("NOM").IsInit Then
                    If MyBords.Instance.ContainsKey(P.Item("OUVRE").Args("NOM").GetString("")) Then
                        B = MyBords.Instance.Item(P.Item("OUVRE").Args("NOM").GetString("")).Clone
                        If B IsNot Nothing Then GetProprietesFromBord(B)
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "La bordure prédéfini " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
                    End If
                End If
            End If
            ' Me is passed as the default, so the BORDURE arguments are written into this very
            ' object and B is Me. The exception is when BORDURE names a registered border; B is
            ' then a clone of that border.
            B = GetBordFromOption(P.Item("BORDURE"), "", Me)
            ' Copies B into this object; when B is Me, this rewrites each field with its own
            ' value.
            GetProprietesFromBord(B)
            MyBords.Instance.Add(Nom, B)
            onInfoLog("NOTE:" & vbTab & "La bordure " & Nom & " est créée.")
            ' Elapsed time runs from T, captured before the first log line.
            T1 = DateTime.Now.Subtract(T)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc " & NOMPROC & ", le traitement a pris : " & Fonctions.FormatIntervalTemps(T1))
            onInfoLog("")
        End Sub
        ''' <summary>
        ''' Protected so derived classes can log through the same event.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub
        ''' <summary>
        ''' Accepts a border itself, the Bord of a MyBackground, or the Back.Bord of a MyPuce. Any
        ''' other type leaves this object unchanged.
        ''' </summary>
        Public Overrides Sub GetProprietesFrom(ByVal ob As IClipBoardable)
            If TypeOf (ob) Is MyBord Then
                GetProprietesFromBord(DirectCast(ob, MyBord))
            ElseIf TypeOf (ob) Is MyBackground Then
                Dim B As MyBord
                B = DirectCast(ob, MyBackground).Bord
                GetProprietesFromBord(B)
            ElseIf TypeOf (ob) Is MyPuce Then
                Dim B As MyBord
                B = DirectCast(ob, MyPuce).Back.Bord
                GetProprietesFromBord(B)
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the script arguments for this border, with Prefixe before each key; when IsBord
        ''' is false it returns a single space. Colors are written as the Name of the color that
        ''' MyColor.GetNearestNamedColor returns, not as raw RGB.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal Prefixe As String) As String
            Dim st As String = " "
            If Me.IsBord Then
                Dim st1 As String = Prefixe
                ' ISBORD takes the prefix without a trailing BORD, as GetBordFromOption reads it.
                ' Prefixe "FONDBORD" therefore gives " FONDISBORD FONDBORDCOLOR1 = ...".
                If st1.EndsWith("BORD") Then st1 = st1.Substring(0, st1.Length - 4)
                st = st & st1 & "ISBORD "
                st = st & Prefixe & "COLOR1 = " & MyColor.GetNearestNamedColor(Me.Color1).Name & " "
                st = st & Prefixe & "COLOR2 = " & MyColor.GetNearestNamedColor(Me.Color2).Name & " "
                st = st & Prefixe & "WIDTH1 = " & Me.DWidth1.ToString & " "
                st = st & Prefixe & "WIDTH2 = " & Me.DWidth2.ToString & " "
                st = st & Prefixe & "ESPACE1 = " & Me.Espace1.ToString & " "
                st = st & Prefixe & "ESPACE2 = " & Me.Espace2.ToString & " "
                st = st & Prefixe & "ESPACEDOT = " & Me.EspaceDot.ToString & " "
                st = st & Prefixe & "OPACITE = " & Me.Opacite.ToString & " "
                st = st & Prefixe & "LONGDOT = " & Me.LongueurDot.ToString & " "
                st = st & Prefixe & "TYPE = " & Me.mType.ToString & " "
            Else
                st = st & ""
            End If
            Return st
        End Function
        ''' <summary>
        ''' Copies Nom and every style field from B. Color1 comes before Opacite: the Color1 setter
        ''' derives opacity from alpha, then the Opacite assignment sets the exact value and applies
        ''' it to both colors. The Color2 setter forces alpha 255, so the same later assignment
        ''' gives Color2 its alpha.
        ''' </summary>
        Public Sub GetProprietesFromBord(ByVal B As MyBord)
            Me.Nom = B.Nom
            Me.Color1 = B.Color1
            Me.Color2 = B.Color2
            Me.DWidth1 = B.DWidth1
            Me.DWidth2 = B.DWidth2
            Me.Espace1 = B.Espace1
            Me.Espace2 = B.Espace2
            Me.EspaceDot = B.EspaceDot
            Me.LongueurDot = B.LongueurDot
            Me.Pointille = B.Pointille
            Me.Opacite = B.Opacite
            Me.Tension = B.Tension
            Me.IsBord = B.IsBord
            Me.mType = B.mType
        End Sub

        ''' <summary>
        ''' Opens the simple border dialog on this object. On OK it copies the dialog's mBord back
        ''' and returns True; the form is closed on both paths.
        ''' </summary>
        Public Function SetBordureSimple() As Boolean
            Dim BF As New Formes.Proprietes.BordReseauSimple(Me)
            Dim R As Boolean
            ' ShowDialog refuses a form that is already visible, so visibility is cleared first.
            BF.Visible = False
            R = BF.ShowDialog() = DialogResult.OK
            If R Then
                ' Nom is cleared, then taken from the dialog only for a named border. mBord.Nom is
                ' blanked in the unnamed branch, so the copy below does not bring a name back.
                Nom = ""
                If BF.mBord.IsNamed Then
                    Nom = BF.mBord.Nom
                Else
                    BF.mBord.Nom = ""
                End If
                GetProprietesFromBord(BF.mBord)
                BF.Close()
                Return True
            Else
                BF.Close()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Same flow as SetBordureSimple, but with the full border dialog.
        ''' </summary>
        Public Function SetBordure() As Boolean
            Dim BF As New Formes.Proprietes.BordReseau(Me)
            Dim R As Boolean
            BF.Visible = False
            R = BF.ShowDialog() = DialogResult.OK
            If R Then
                Nom = ""
                If BF.mBord.IsNamed Then
                    Nom = BF.mBord.Nom
                Else
                    BF.mBord.Nom = ""
                End If
                GetProprietesFromBord(BF.mBord)
                BF.Close()
                Return True
            Else
                BF.Close()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Writes this border into script variables found by name. Color1 goes to R3, G3 and B3 and
        ''' Color2 to R4, G4 and B4, followed by type, ISBORD, lengths, dash cap and opacity, all as
        ''' strings. Alpha is not written, since opacity has its own variable.
        ''' </summary>
        Public Sub SetProprietesToVars(ByRef Vars As MyVariables)
            Dim RBord1, GBord1, BBord1, RBord2, GBord2, BBord2, TypeBordure, IsBord As Short
            Dim width1, width2, iEspace1, iEspace2, edot, LDot As Short
            Dim DashCap As Short
            Dim Opacite As Short
            RBord1 = Vars.IndiceVariable("R3")
            GBord1 = Vars.IndiceVariable("G3")
            BBord1 = Vars.IndiceVariable("B3")
            RBord2 = Vars.IndiceVariable("R4")
            GBord2 = Vars.IndiceVariable("G4")
            BBord2 = Vars.IndiceVariable("B4")
            TypeBordure = Vars.IndiceVariable("TYPEBORDURE")
            IsBord = Vars.IndiceVariable("ISBORD")
            width1 = Vars.IndiceVariable("W1")
            width2 = Vars.IndiceVariable("W2")
            iEspace1 = Vars.IndiceVariable("E1")
            iEspace2 = Vars.IndiceVariable("E2")
            edot = Vars.IndiceVariable("EDOT")
            LDot = Vars.IndiceVariable("LDOT")
            DashCap = Vars.IndiceVariable("DASHCAP")
            Opacite = Vars.IndiceVariable("OPACITEBORD")

            Vars(RBord1).Valeur = Me.Color1.R.ToString
            Vars(GBord1).Valeur = Me.Color1.G.ToString
            Vars(BBord1).Valeur = Me.Color1.B.ToString
            Vars(RBord2).Valeur = Me.Color2.R.ToString
            Vars(GBord2).Valeur = Me.Color2.G.ToString
            Vars(BBord2).Valeur = Me.Color2.B.ToString

            ' The enumeration name is written, not its number; GetProprietesFromLigneTable parses
            ' it back with Enum.Parse.
            Vars(TypeBordure).Valeur = Me.mType.ToString
            ' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into "1" and False into
            ' "0".
            Vars(IsBord).Valeur = Math.Abs(CInt(Me.IsBord)).ToString

            Vars(width1).Valeur = Me.DWidth1.ToString
            Vars(width2).Valeur = Me.DWidth2.ToString
            Vars(iEspace1).Valeur = Me.Espace1.ToString
            Vars(iEspace2).Valeur = Me.Espace2.ToString
            Vars(edot).Valeur = Me.EspaceDot.ToString
            Vars(LDot).Valeur = Me.LongueurDot.ToString
            Vars(DashCap).Valeur = Me.Pointille.ToString()
            Vars(Opacite).Valeur = Me.Opacite.ToString
        End Sub
        ''' <summary>
        ''' Reads a border from one table row. St holds the cells, and Vars gives the column of each
        ''' named variable. A negative index means the column is absent and the field keeps its
        ''' value, except ISBORD, which then becomes True, and W1, which then becomes 1.
        ''' </summary>
        Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As Selrazo.Parseur.MyVariables)
            Dim R As Integer
            Dim G As Integer
            Dim B As Integer
            Dim R3 As Short = -1
            Dim G3 As Short = -1
            Dim B3 As Short = -1
            Dim R4 As Short = -1
            Dim G4 As Short = -1
            Dim B4 As Short = -1
            Dim TypeBordure As Short = -1
            Dim width1 As Short = -1
            Dim width2 As Short = -1
            Dim iEspace1 As Short = -1
            Dim iEspace2 As Short = -1
            Dim edot As Short = -1
            Dim LDot As Short = -1
            Dim DashCap As Short = -1
            Dim Opacite As Short = -1
            Dim IsBord As Short = -1
            R3 = Vars.IndiceVariable("R3")
            G3 = Vars.IndiceVariable("G3")
            B3 = Vars.IndiceVariable("B3")
            R4 = Vars.IndiceVariable("R4")
            G4 = Vars.IndiceVariable("G4")
            B4 = Vars.IndiceVariable("B4")
            TypeBordure = Vars.IndiceVariable("TYPEBORDURE")
            width1 = Vars.IndiceVariable("W1")
            width2 = Vars.IndiceVariable("W2")
            iEspace1 = Vars.IndiceVariable("E1")
            iEspace2 = Vars.IndiceVariable("E2")
            edot = Vars.IndiceVariable("EDOT")
            LDot = Vars.IndiceVariable("LDOT")
            DashCap = Vars.IndiceVariable("DASHCAP")
            Opacite = Vars.IndiceVariable("OPACITEBORD")
            IsBord = Vars.IndiceVariable("ISBORD")

            ' Any conversion failure silently ends the read at that field. Fields read before it
            ' keep their new values and those after it keep their old ones.
            Try
                ' A color is set only when all three of its columns exist. A component outside 0
                ' to 255 makes Color.FromArgb throw, and the outer Catch ends the read.
                If R3 >= 0 And G3 >= 0 And B3 >= 0 Then
                    R = CShort(St(R3))
                    G = CShort(St(G3))
                    B = CShort(St(B3))
                    ' FromArgb with three components gives alpha 255, so this also resets opacity
                    ' to 100 until the OPACITEBORD column is read below.
                    Color1 = Color.FromArgb(R, G, B)
                End If
                If R4 >= 0 And G4 >= 0 And B4 >= 0 Then
                    R = CShort(St(R4))
                    G = CShort(St(G4))
                    B = CShort(St(B4))
                    ' The Color2 setter leaves opacity unchanged.
                    Color2 = Color.FromArgb(R, G, B)
                End If
                If IsBord >= 0 Then
                    ' Any nonzero number counts as a border, so "1" and "-1" both give True.
                    Me.IsBord = CShort(St(IsBord)) <> 0
                Else
                    Me.IsBord = True
                End If
                If TypeBordure >= 0 Then
                    ' The parse is case-sensitive and also accepts numeric text. An unknown name
                    ' falls back to Defaut here instead of ending the row.
                    Try
                        mType = [Enum].Parse(GetType(IBord.TypeBordure), St(TypeBordure))
                    Catch ex As Exception
                        mType = IBord.TypeBordure.Defaut
                    End Try
                End If
                If DashCap >= 0 Then
                    Try
                        ' An unreadable dash cap falls back to Flat without ending the row.
                        Pointille = [Enum].Parse(GetType(Drawing2D.DashCap), St(DashCap))
                    Catch ex As Exception
                        Pointille = Drawing2D.DashCap.Flat
                    End Try
                End If
                If width1 >= 0 Then
                    ' CInt rounds halves to even, so a cell "2.5" gives 2 and "3.5" gives 4.
                    Me.DWidth1 = CInt(St(width1))
                Else
                    Me.DWidth1 = 1
                End If
                If width2 >= 0 Then
                    Me.DWidth2 = CInt(St(width2))
                End If
                If iEspace1 >= 0 Then
                    Me.Espace1 = CInt(St(iEspace1))
                End If
                If iEspace2 >= 0 Then
                    Me.Espace2 = CInt(St(iEspace2))
                End If
                If edot >= 0 Then
                    Me.EspaceDot = CInt(St(edot))
                End If
                If LDot >= 0 Then
                    Me.LongueurDot = CInt(St(LDot))
                End If
                If Opacite >= 0 Then
                    ' The Opacite setter also applies the value to the alpha of both stored
                    ' colors.
                    Me.Opacite = CInt(St(Opacite))
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Reuses border lengths as an arrow cap. Espace1 and Espace2 divided by 10 give its width
        ''' and height, and EspaceDot divided by 10 gives the middle inset. With the defaults 1, 1
        ''' and 10, that is a 0.1 by 0.1 cap with inset 1.
        ''' </summary>
        Public Function GetAdjustableArrowCap() As Drawing2D.AdjustableArrowCap
            Dim cap As New Drawing2D.AdjustableArrowCap(mEspace1 / 10, mEspace2 / 10)
            cap.MiddleInset = mEspaceDot / 10
            cap.Filled = True
            Return cap
        End Function

        'renvoi l'epaiseur en largeur du pen1
        Private Function GetEpaisseur1() As Single
            ' Total width of every band the first pen covers, so GetPen1 can express bands as
            ' fractions of it. For types 3, 5 and 9 with DWidth1 2 and Espace1 1 it is 2*2+1 = 5.
            ' A value not listed reaches Case Else with no Return and gives 0.
            Select Case mType
                Case 0, 1, 2, 4, 12
                    Return mDWidth1
                Case 3, 5, 9
                    Return 2 * mDWidth1 + mEspace1
                Case 8, 10
                    Return mDWidth1 + mEspace1 + mDWidth2
                Case 7, 11
                    Return mEspace2 + 2 * mDWidth2
                Case 6
                    Return mDWidth1
                Case Else
            End Select
        End Function
        ''' <summary>
        ''' Scales every length by Rapport and leaves colors, opacity, type and tension alone. Calls
        ''' compound: 2 then 0.5 gives back the original lengths, up to Single rounding.
        ''' </summary>
        Public Sub Inflate(ByVal Rapport As Single) Implements IBord.Inflate
            mDWidth1 *= Rapport
            mDWidth2 *= Rapport
            mEspace1 *= Rapport
            mEspace2 *= Rapport
            mEspaceDot *= Rapport
            mLongueurDot *= Rapport
        End Sub
        'renvoi l'epaiseur en largeur du pen2
        Private Function GetEpaisseur2() As Single
            ' Width of the second pen, 0 for types the first pen draws alone. For 8 and 10 it
            ' equals GetEpaisseur1, so both pens span the same band. For 1, 7 and 11 it covers two
            ' DWidth2 lines around an Espace2 gap. Unlisted values, 6 included, give 0.
            Select Case mType
                Case 0, 3, 4, 5, 9
                    Return 0
                Case 8, 10
                    Return mDWidth1 + mEspace1 + mDWidth2
                Case 1, 7, 11
                    Return mEspace2 + 2 * mDWidth2
                Case 2, 12
                    Return mDWidth2
                Case Else
            End Select
        End Function
        ''' <summary>
        ''' Creates the first pen at GetEpaisseur1 width with round joins. Sizes are turned into
        ''' fractions of that width because CompoundArray positions run from 0 to 1 across the pen,
        ''' and dash lengths are multiples of its width.
        ''' </summary>
        Private Function GetPen1() As Drawing.Pen
            'renvoi consistitution du pen1
            Dim epaisseur As Single = GetEpaisseur1()
            Dim width, espace, edot, LDot As Single
            Dim p As Drawing.Pen
            Dim PC As Single() 'compound array sazs objet
            Dim PC2 As Single() 'avec objet
            ' For type 3 with DWidth1 2 and Espace1 1: epaisseur 5, width 0.4 and espace 0.2. The
            ' array {0, 0.4, 0.6, 1} then draws two 2-unit lines with a 1-unit gap.
            width = mDWidth1 / epaisseur
            espace = mEspace1 / epaisseur
            edot = mEspaceDot / epaisseur
            ' Dash sizes become multiples of the pen width: LongueurDot 1, EspaceDot 10 and width
            ' 2 give 0.5 and 5.
            LDot = mLongueurDot / epaisseur
            p = New Drawing.Pen(Color1, epaisseur)
            p.LineJoin = Drawing2D.LineJoin.Round
            If p.Width > Integer.MaxValue Then p.Width = Integer.MaxValue
            Select Case mType
                ' These types get a plain solid pen DWidth1 wide.
                Case 0, 1, 2
                    Return p
                Case 4
                    SetDash(p, LDot, edot)
                    Return p
                Case 5
                    SetDash(p, LDot, edot)
                    PC2 = {0, width, width + espace, width + espace + width}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 3, 9
                    PC2 = {0, width, width + espace, width + espace + width}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 8, 10
                    ' Fills only the first band, DWidth1 wide, and leaves the rest of the width
                    ' empty. GetPen2 fills the opposite edge with {0, 0, 1 - width, 1}, so an
                    ' Espace1 gap separates the two lines.
                    PC2 = {0, width, 1, 1}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 7, 11, 12
                    SetDash(p, LDot, edot)
                    Return p
                Case Else
                    ' Unlisted values, 6 included, give Nothing, and the drawing methods skip a
                    ' Nothing pen.
                    Return Nothing
            End Select
        End Function
        ''' <summary>
        ''' Creates the second pen, which each stroking method draws first so that the first pen
        ''' lies on top. It uses miter joins, while the first pen uses round joins.
        ''' </summary>
        Private Function GetPen2() As Drawing.Pen
            'renvoi consistitution du pen2
            Dim epaisseur As Single = GetEpaisseur2()
            Dim width, espace, edot, LDot As Single
            Dim p As Drawing.Pen
            Dim PC As Single() 'compound array sazs objet
            Dim PC2 As Single() 'avec objet
            width = mDWidth2 / epaisseur
            espace = mEspace2 / epaisseur
            edot = mEspaceDot / epaisseur
            LDot = mLongueurDot / epaisseur
            p = New Drawing.Pen(Color2, epaisseur)
            p.LineJoin = Drawing2D.LineJoin.Miter
            If p.Width > Integer.MaxValue Then p.Width = Integer.MaxValue
            Select Case mType
                Case 2
                    SetDash(p, LDot, edot)
                    ' Flat caps are forced here and replace the Pointille cap that SetDash has
                    ' just set.
                    p.DashCap = Drawing.Drawing2D.DashCap.Flat
                    Return p
                Case 12
                    ' Draws marks across the first pen's line. The pen is LongueurDot wide, and
                    ' each dash lasts DWidth1 along the path. With DWidth1 4, LongueurDot 2 and
                    ' EspaceDot 6: edot 3, LDot 1, and the pattern {2, 2} in width units means 4
                    ' on and 4 off. The period, 8, is EspaceDot plus LongueurDot. When DWidth1
                    ' reaches that sum, the gap term is not positive and SetDash leaves the pen
                    ' solid.
                    p.Width = mLongueurDot
                    epaisseur = GetEpaisseur1()
                    edot = mEspaceDot / mLongueurDot
                    LDot = mLongueurDot / mLongueurDot
                    p.DashOffset = -LDot / 2
                    SetDash(p, epaisseur / mLongueurDot, edot + LDot - epaisseur / mLongueurDot)
                    p.DashCap = Drawing.Drawing2D.DashCap.Flat
                    Return p
                Case 1, 11
                    ' Two DWidth2 lines around an Espace2 gap. DWidth2 1 and Espace2 3 give width
                    ' 5 and the array {0, 0.2, 0.8, 1}; the first pen, centered on the same path,
                    ' sits inside the gap.
                    PC2 = {0, width, width + espace, width + espace + width}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 7
                    ' Same double line as types 1 and 11, dashed.
                    SetDash(p, LDot, edot)
                    PC2 = {0, width, width + espace, width + espace + width}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 8
                    ' Types 8 and 10 build the same pen: a dashed band DWidth2 wide along the far
                    ' edge of the shared width.
                    SetDash(p, LDot, edot)
                    PC2 = {0, 0, 1 - width, 1}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 10
                    SetDash(p, LDot, edot)
                    PC2 = {0, 0, 1 - width, 1}
                    PC = PC2
                    p.CompoundArray = PC
                    Return p
                Case 9
                    ' Replaces p with a Color1 pen at the first pen's width. It is dashed and
                    ' fills only the last DWidth1 fraction, the same outer band that GetPen1 draws
                    ' solid for type 9.
                    epaisseur = GetEpaisseur1()
                    width = mDWidth1 / epaisseur
                    espace = mEspace1 / epaisseur
                    edot = mEspaceDot / epaisseur
                    LDot = mLongueurDot / epaisseur
                    p = New Drawing.Pen(Color1, epaisseur)
                    SetDash(p, LDot, edot)

                    PC2 = {0, 0, 1 - width, 1}
                    Dim PC1 As Single()
                    PC1 = PC2
                    p.CompoundArray = PC1
                    Return p
            End Select
            ' Values 0, 3, 4, 5 and 6, and any other unmatched value, reach here, so only the
            ' first pen draws.
            Return Nothing
        End Function
        ''' <summary>
        ''' Sets a two-entry custom dash pattern, in multiples of the pen width, only when both
        ''' lengths are positive; otherwise the pen stays solid. Dash ends use Pointille, and
        ''' MiterLimit 1 keeps miter joins from reaching past the pen at sharp corners.
        ''' </summary>
        Private Sub SetDash(ByRef p As System.Drawing.Pen, ByVal LongDot As Single, ByVal EspDot As Single)
            Dim T As Single()
            If LongDot > 0 And EspDot > 0 Then
                p.DashStyle = Drawing.Drawing2D.DashStyle.Custom
                T = New Single() {LongDot, EspDot}
                p.DashPattern = T
                p.DashCap = mPointille
                p.MiterLimit = 1
            End If
        End Sub
        ''' <summary>
        ''' Builds a polyline path from Pts, closed when Closed is set, and strokes it with the
        ''' second pen, then the first.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pts() As PointF, ByVal Closed As Boolean)
            If IsBord Then
                Dim p As Pen, p2 As Pen
                Dim P1 As Drawing2D.GraphicsPath

                p = GetPen1()
                p2 = GetPen2()
                P1 = New Drawing2D.GraphicsPath
                P1.AddLines(Pts)
                If Closed Then P1.CloseFigure()
                P1.FillMode = Drawing2D.FillMode.Winding
                If p2 IsNot Nothing Then
                    g.DrawPath(p2, P1)
                    p2.Dispose()
                End If
                If p IsNot Nothing Then
                    g.DrawPath(p, P1)
                    p.Dispose()
                End If
                P1.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Tension is a percentage that the / operator turns into a Double: 50 becomes 0.5 for
        ''' AddCurve. The curve is shaped by this parameter, not by the Tension property.
        ''' </summary>
        Public Overloads Sub Draw(ByVal G As Graphics, ByVal Pts As PointF(), ByVal Tension As Integer, ByVal Closed As Boolean)
            If IsBord Then
                Dim P As Pen, P2 As Pen
                Dim P1 As Drawing2D.GraphicsPath
                P = GetPen1()
                P2 = GetPen2()
                P1 = New Drawing2D.GraphicsPath
                P1.AddCurve(Pts, Tension / 100)
                If Closed Then P1.CloseFigure()
                If P2 IsNot Nothing Then
                    G.DrawPath(P2, P1)
                    P2.Dispose()
                End If
                If P IsNot Nothing Then
                    G.DrawPath(P, P1)
                    P.Dispose()
                End If
                P1.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Sends each non-null path to the single-path overload. The Try also keeps one failing
        ''' path from stopping the remaining ones.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
            If IsBord Then
                For i As Integer = 0 To P.Length - 1
                    If P(i) IsNot Nothing Then
                        Try
                            Draw(g, P(i), Closed)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Strokes an existing path, second pen first. Any exception from building the pens or
        ''' drawing is swallowed, so the caller sees nothing drawn rather than an error.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements IBord.Draw
            If IsBord Then
                If P IsNot Nothing Then
                    Try
                        Dim p1 As Pen, p2 As Pen
                        p1 = GetPen1()
                        p2 = GetPen2()
                        If p2 IsNot Nothing Then
                            g.DrawPath(p2, P)
                            p2.Dispose()
                        End If
                        If p1 IsNot Nothing Then
                            g.DrawPath(p1, P)
                            p1.Dispose()
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Sub
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)
            'pas besoin de tracer un point dans un bord
        End Sub
        ''' <summary>
        ''' Converts to RectangleF and uses the float overload.
        ''' </summary>
        Public Sub DrawDisque(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle)
            DrawDisque(g, New RectangleF(R.Location, R.Size))
        End Sub
        Public Sub DrawDisque(ByVal g As System.Drawing.Graphics, ByVal R As RectangleF)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                If p2 IsNot Nothing Then
                    g.DrawEllipse(p2, R)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawEllipse(p1, R)
                    p1.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Integer rectangle version; same pen order as the other stroking methods.
        ''' </summary>
        Public Sub DrawRectangle(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                If p2 IsNot Nothing Then
                    g.DrawRectangle(p2, R)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawRectangle(p1, R)
                    p1.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Float rectangle version, passed as separate coordinates.
        ''' </summary>
        Public Sub DrawRectangle(ByVal g As System.Drawing.Graphics, ByVal R As RectangleF)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                If p2 IsNot Nothing Then
                    g.DrawRectangle(p2, R.X, R.Y, R.Width, R.Height)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawRectangle(p1, R.X, R.Y, R.Width, R.Height)
                    p1.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Pie outline; both angles are in degrees, as GDI+ expects.
        ''' </summary>
        Public Sub DrawPie(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                If p2 IsNot Nothing Then
                    g.DrawPie(p2, R, Angle1, Angle2)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawPie(p1, R, Angle1, Angle2)
                    p1.Dispose()
                End If
            End If
        End Sub
        Public Sub DrawPie(ByVal g As System.Drawing.Graphics, ByVal R As RectangleF, ByVal Angle1 As Single, ByVal Angle2 As Single)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                If p2 IsNot Nothing Then
                    g.DrawPie(p2, R.X, R.Y, R.Width, R.Height, Angle1, Angle2)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawPie(p1, R.X, R.Y, R.Width, R.Height, Angle1, Angle2)
                    p1.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Straight segment; both pens share the same end points.
        ''' </summary>
        Public Sub DrawLine(ByVal g As System.Drawing.Graphics, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                If p2 IsNot Nothing Then
                    g.DrawLine(p2, x1, y1, x2, y2)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawLine(p1, x1, y1, x2, y2)
                    p1.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Also switches g to antialiasing and leaves it set after returning, unlike the other
        ''' stroking methods.
        ''' </summary>
        Public Sub DrawArc(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal StartAngle As Single, ByVal SweepAngle As Single)
            If IsBord Then
                Dim p1 As Pen, p2 As Pen
                p1 = GetPen1()
                p2 = GetPen2()
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                If p2 IsNot Nothing Then
                    g.DrawArc(p2, R, StartAngle, SweepAngle)
                    p2.Dispose()
                End If
                If p1 IsNot Nothing Then
                    g.DrawArc(p1, R, StartAngle, SweepAngle)
                    p1.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Short form with an empty prefix.
        ''' </summary>
        Public Shared Function GetBordFromOption(ByVal Op As MyOption, ByVal Defaut As MyBord) As MyBord
            Return GetBordFromOption(Op, "", Defaut)
        End Function
        ''' <summary>
        ''' Returns a clone of a registered border when the option names one. Otherwise it fills
        ''' Defaut in place from the prefixed arguments and returns that same object, so Defaut must
        ''' not be Nothing on that path.
        ''' </summary>
        Public Shared Function GetBordFromOption(ByVal Op As MyOption, ByVal Prefix As String, ByVal Defaut As MyBord) As MyBord
            Dim B As MyBord
            If HasNom(Op, Prefix) Then
                Dim st1 = Prefix
                ' HasNom checks Prefix & "NOM", but the name itself is read with a leading BORD
                ' removed. With Prefix "BORD", both BORDNOM and NOM must be present, and the
                ' border is taken from NOM.
                If st1.StartsWith("BORD") Then st1 = st1.Substring(4)
                If Op.Args.ArgExist(st1 & "NOM") Then
                    Dim theBord = GetNom(Op, st1)
                    ' GetNom already returns a clone, and this clones it again. When GetNom gives
                    ' Nothing, the argument path below runs instead.
                    If theBord IsNot Nothing Then Return theBord.Clone()
                End If
            End If
            B = Defaut
            ' The parse is case-sensitive, and an unreadable TYPE value falls back to Defaut.
            If Op.Args(Prefix & "TYPE").IsInit Then
                Try
                    B.mType = [Enum].Parse(GetType(IBord.TypeBordure), Op.Args(Prefix & "TYPE").Texte, False)
                Catch ex As Exception
                    B.mType = IBord.TypeBordure.Defaut
                End Try
            End If

            ' Each getter is handed the current value of Defaut as its fallback.
            B.DWidth1 = Op.Args(Prefix & "WIDTH1").GetInteger(B.DWidth1)
            B.DWidth2 = Op.Args(Prefix & "WIDTH2").GetInteger(B.DWidth2)
            ' Colors are assigned before OPACITE, so an OPACITE argument wins over any alpha
            ' carried by COLOR1.
            B.Color1 = Op.Args(Prefix & "COLOR1").GetColor(B.Color1)
            B.Color2 = Op.Args(Prefix & "COLOR2").GetColor(B.Color2)
            B.Espace1 = Op.Args(Prefix & "ESPACE1").GetInteger(B.Espace1)
            B.Espace2 = Op.Args(Prefix & "ESPACE2").GetInteger(B.Espace2)
            B.EspaceDot = Op.Args(Prefix & "ESPACEDOT").GetInteger(B.EspaceDot)
            Dim st = Prefix
            ' ISBORD uses the prefix without a trailing BORD: "FONDBORD" reads "FONDISBORD".
            ' Unlike the other fields, its value is not kept from Defaut; it is True only when
            ' that argument is present.
            If st.EndsWith("BORD") Then st = st.Substring(0, st.Length - 4)
            B.IsBord = Op.Args(st & "ISBORD").IsInit
            B.Opacite = Op.Args(Prefix & "OPACITE").GetInteger(B.Opacite)
            B.LongueurDot = Op.Args(Prefix & "LONGDOT").GetInteger(B.LongueurDot)
            Return B
        End Function
        Public Shared Function HasNom(ByVal Op As MyOption) As Boolean
            Return HasNom(Op, "")
        End Function
        ''' <summary>
        ''' True when the prefixed NOM argument was given.
        ''' </summary>
        Public Shared Function HasNom(ByVal Op As MyOption, ByVal Prefix As String) As Boolean
            If Op.Args(Prefix & "NOM").IsInit Then Return True
            Return False
        End Function
        Public Shared Function GetNom(ByVal Op As MyOption) As MyBord
            Return GetNom(Op, "")
        End Function
        ''' <summary>
        ''' Looks up the NOM value in MyBords.Instance and returns a clone, so a caller can change
        ''' it without touching the registered entry.
        ''' </summary>
        Public Shared Function GetNom(ByVal Op As MyOption, ByVal Prefix As String) As MyBord
            Dim B As MyBord
            Dim Nom As String = Op.Args(Prefix & "NOM").GetString("")
            B = MyBords.Instance.Item(Nom)
            If B IsNot Nothing Then
                Return B.Clone()
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' True only for a non-empty named border whose Nom parses, ignoring case, to a value other
        ''' than None. "survol" is internal and "Bleu" is not. Numeric text also parses, so "3"
        ''' counts as internal while "99" does not.
        ''' </summary>
        Public Overrides Function IsInterne() As Boolean
            If Nom <> "" And IsNamed() Then
                Dim IntE = InternalEnum.None
                If Not [Enum].TryParse(Of InternalEnum)(Nom, True, IntE) Then IntE = InternalEnum.None
                If IntE <> InternalEnum.None Then Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Writes the full Bord element with a Nom attribute and always includes IsBord and Color1.
        ''' Opacite and DWidth1 are written only when they differ from 100 and 1, and the other
        ''' fields only when the type is not Defaut. SetXMLBulk reads the same tag names, and a
        ''' missing tag leaves the reader's current value.
        ''' </summary>
        Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String
            Dim sb As New Text.StringBuilder
            Dim Sp1 As String = ""
            Dim Sp As String = ""
            For i As Integer = 1 To niveau
                Sp1 = Sp1 & vbTab
            Next
            Sp = Sp1 & vbTab
            sb.Append(Sp1 & "<Bord Nom=""" & Nom & """>" & vbNewLine)

            MyXML.SetBalise(sb, niveau + 1, "IsBord", Me.IsBord.ToString)
            MyXML.SetBaliseColor(sb, niveau + 1, "Color1", Me.Color1)
            If Opacite <> 100 Then MyXML.SetBalise(sb, niveau + 1, "Opacite", Me.Opacite.ToString)
            If Me.DWidth1 <> 1 Then MyXML.SetBalise(sb, niveau + 1, "DWidth1", Me.DWidth1.ToString)

            If Type <> IBord.TypeBordure.Defaut Then
                MyXML.SetBaliseColor(sb, niveau + 1, "Color2", Me.Color2)
                MyXML.SetBalise(sb, niveau + 1, "Tension", Me.Tension.ToString)
                MyXML.SetBalise(sb, niveau + 1, "DWidth2", Me.DWidth2.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Espace1", Me.Espace1.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Espace2", Me.Espace2.ToString)
                MyXML.SetBalise(sb, niveau + 1, "EspaceDot", Me.EspaceDot.ToString)
                MyXML.SetBalise(sb, niveau + 1, "LongueurDot", Me.LongueurDot.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Pointille", Me.Pointille.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Type", Me.mType.ToString)
            End If

            MyXML.SetBaliseFerme(sb, niveau, "Bord")
            Return sb.ToString
        End Function
        ''' <summary>
        ''' A Nom attribute naming a registered border short-circuits: the registered values are
        ''' copied and the child tags are ignored. Otherwise an Inherits child seeds the values from
        ''' another registered border, and each child that is present then replaces one field.
        ''' </summary>
        Public Overrides Sub SetXMLBulk(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Nom = ""
            Dim it2 As Xml.XPath.XPathNodeIterator
            Dim Ref As String = It.Current.GetAttribute("Nom", "")
            If Ref <> "" Then
                Nom = Ref
                If MyBords.Instance.ContainsKey(Nom) Then
                    GetProprietesFromBord(MyInstanceFactory.Instance(TypeObject).Item(Nom))
                    Exit Sub
                End If
            End If
            it2 = It.Current.Select("Inherits")
            If it2.MoveNext Then
                ' GetProprietesFromBord copies the inherited border's name, so Nom is set back to
                ' this element's own attribute, which may be empty.
                Dim B As MyBord = MyInstanceFactory.Instance(TypeObject).Item(it2.Current.Value)
                If B IsNot Nothing Then
                    GetProprietesFromBord(B)
                    Nom = Ref
                End If
            End If

            it2 = It.Current.Select("IsBord")
            ' Boolean.Parse accepts "True" and "False" in any case, which matches the writer's
            ' ToString output.
            If it2.MoveNext Then IsBord = Boolean.Parse(it2.Current.Value)

            it2 = It.Current.Select("Color1")
            If it2.MoveNext Then Color1 = MyXML.GetColorFromXML(it2)
            it2 = It.Current.Select("Color2")
            If it2.MoveNext Then Color2 = MyXML.GetColorFromXML(it2)
            it2 = It.Current.Select("Opacite")
            ' Opacite is read after both colors, so this tag decides the final alpha of both.
            If it2.MoveNext Then Opacite = Integer.Parse(it2.Current.Value)

            it2 = It.Current.Select("Tension")
            If it2.MoveNext Then Tension = Integer.Parse(it2.Current.Value)

            it2 = It.Current.Select("DWidth1")
            ' Single.Parse and the writer's ToString both use the current culture.
            If it2.MoveNext Then DWidth1 = Single.Parse(it2.Current.Value)
            it2 = It.Current.Select("DWidth1")
            If it2.MoveNext Then DWidth1 = Single.Parse(it2.Current.Value)
            it2 = It.Current.Select("DWidth2")
            If it2.MoveNext Then DWidth2 = Single.Parse(it2.Current.Value)

            it2 = It.Current.Select("Espace1")
            If it2.MoveNext Then Espace1 = Single.Parse(it2.Current.Value)
            it2 = It.Current.Select("Espace2")
            If it2.MoveNext Then Espace2 = Single.Parse(it2.Current.Value)
            it2 = It.Current.Select("EspaceDot")
            If it2.MoveNext Then EspaceDot = Single.Parse(it2.Current.Value)
            it2 = It.Current.Select("LongueurDot")
            If it2.MoveNext Then LongueurDot = Single.Parse(it2.Current.Value)

            it2 = It.Current.Select("Pointille")
            ' Both enumerations parse ignoring case, and an unknown name throws to the caller,
            ' unlike in the table reader.
            If it2.MoveNext Then Me.Pointille = [Enum].Parse(GetType(Drawing2D.DashCap), it2.Current.Value, True)
            it2 = It.Current.Select("Type")
            If it2.MoveNext Then mType = [Enum].Parse(GetType(IBord.TypeBordure), it2.Current.Value, True)
        End Sub
        ''' <summary>
        ''' Makes this a plain visible border of color c. The Color1 setter takes opacity from the
        ''' alpha of c.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal c As Drawing.Color)
            Me.Color1 = c
            Me.IsBord = True
            Me.mType = IBord.TypeBordure.Defaut
        End Sub
        ''' <summary>
        ''' Lengths match within 0.001. Two objects that are not borders are equal whatever their
        ''' other fields hold. For borders, Color1, Opacite, DWidth1 and type must match, and the
        ''' remaining fields matter only when the type is not Defaut.
        ''' </summary>
        Public Overrides Function Egale(ByVal Ob As IClipBoardable) As Boolean
            If TypeOf (Ob) Is MyBord Then
                Dim B = DirectCast(Ob, MyBord)
                If Me.IsBord <> B.IsBord Then Return False
                If Me.IsBord And B.IsBord Then
                    If Not MyColor.Equals(Me.Color1, B.Color1) Then Return False
                    If Me.Opacite <> B.Opacite Then Return False
                    If Not Math.Abs(Me.DWidth1 - B.DWidth1) < 0.001 Then Return False
                    If mType <> B.mType Then Return False
                    ' The types are already equal here, so this only tests whether that common
                    ' type is not Defaut.
                    If Me.mType <> IBord.TypeBordure.Defaut And B.mType <> IBord.TypeBordure.Defaut Then
                        If Not MyColor.Equals(Me.Color2, B.Color2) Then Return False
                        If Not Math.Abs(Me.DWidth2 - B.DWidth2) < 0.001 Then Return False
                        If Not Math.Abs(Me.Espace1 - B.Espace1) < 0.001 Then Return False
                        If Not Math.Abs(Me.Espace2 - B.Espace2) < 0.001 Then Return False
                        If Not Math.Abs(Me.EspaceDot - B.EspaceDot) < 0.001 Then Return False
                        If Not Math.Abs(Me.LongueurDot - B.LongueurDot) < 0.001 Then Return False
                        If Me.Pointille <> B.Pointille Then Return False
                        If Me.Tension <> B.Tension Then Return False
                    End If

                End If
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' A self-closing element holding only the name. SetXMLBulk resolves it through the
        ''' registry when that name is registered.
        ''' </summary>
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            Dim Res As String = ""
            Dim Sp1 As String = ""
            Dim Sp As String = ""
            For i As Integer = 1 To niveau
                Sp1 = Sp1 & vbTab
            Next
            Res = Res & Sp1 & "<Bord Nom=""" & Me.Nom & """/>" & vbNewLine
            Return Res
        End Function
        ''' <summary>
        ''' With IsHeader, writes an XML declaration and the full element, even for a named border.
        ''' Without it, a named border is written only as a name reference.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            'renvoi le bord en XML
            Dim sb As New Text.StringBuilder
            Dim Sp1 As String = ""
            Dim Sp As String = ""
            For i As Integer = 1 To niveau
                Sp1 = Sp1 & vbTab
            Next
            Sp = Sp1 & vbTab
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbNewLine)
                sb.Append(vbNewLine)
            End If
            If Not IsHeader And IsNamed() Then
                Return GetXMLNamed(niveau)
            End If
            ' Opens Bord with no Nom attribute, unlike GetXMLAll, so SetXMLBulk reading this
            ' element leaves Nom empty.
            MyXML.SetBaliseOuvre(sb, niveau, "Bord")

            MyXML.SetBalise(sb, niveau + 1, "IsBord", Me.IsBord.ToString)
            MyXML.SetBaliseColor(sb, niveau + 1, "Color1", Me.Color1)
            If Opacite <> 100 Then MyXML.SetBalise(sb, niveau + 1, "Opacite", Me.Opacite.ToString)
            If Me.DWidth1 <> 1 Then MyXML.SetBalise(sb, niveau + 1, "DWidth1", Me.DWidth1.ToString)

            If Type <> IBord.TypeBordure.Defaut Then
                MyXML.SetBaliseColor(sb, niveau + 1, "Color2", Me.Color2)
                MyXML.SetBalise(sb, niveau + 1, "Tension", Me.Tension.ToString)
                MyXML.SetBalise(sb, niveau + 1, "DWidth2", Me.DWidth2.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Espace1", Me.Espace1.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Espace2", Me.Espace2.ToString)
                MyXML.SetBalise(sb, niveau + 1, "EspaceDot", Me.EspaceDot.ToString)
                MyXML.SetBalise(sb, niveau + 1, "LongueurDot", Me.LongueurDot.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Pointille", Me.Pointille.ToString)
                MyXML.SetBalise(sb, niveau + 1, "Type", Me.mType.ToString)
            End If
            MyXML.SetBaliseFerme(sb, niveau, "Bord")
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Copies T into B starting at Index; B must have room for every byte of T.
        ''' </summary>
        Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
            For i = Index To Index + T.Length - 1
                B(i) = T(i - Index)
            Next
        End Sub
        ''' <summary>
        ''' Writes this border into a 100-byte record, the reverse of GetFromBytes at Index 0: flags
        ''' at 30, Color1 RGB at 80 to 82, Color2 at 83 to 85, the six lengths as Int16 from 86 to
        ''' 97, dash cap at 98 and type at 99. The fill of the same record goes to other bytes.
        ''' </summary>
        Public Sub SetBytes(ByVal B() As Byte)
            Dim BA(7) As Boolean
            ' BA(0) marks the record as holding a border, and GetFromBytes tests it before reading
            ' anything else. BA(1) carries IsBord.
            BA(0) = True
            BA(1) = IsBord
            B(30) = MyConvert.BoolToByte(BA)
            ' Only the RGB bytes are stored, so colors read back by GetFromBytes have full alpha
            ' and opacity 100.
            B(80) = Color1.R : B(81) = Color1.G : B(82) = Color1.B
            B(83) = Color2.R : B(84) = Color2.G : B(85) = Color2.B
            ' Lengths are stored as Int16: CShort rounds 2.5 to 2 and throws OverflowException
            ' above 32767.
            SetByte(B, 86, BitConverter.GetBytes(CShort(DWidth1)))
            SetByte(B, 88, BitConverter.GetBytes(CShort(DWidth2)))
            SetByte(B, 90, BitConverter.GetBytes(CShort(Espace1)))
            SetByte(B, 92, BitConverter.GetBytes(CShort(Espace2)))
            SetByte(B, 94, BitConverter.GetBytes(CShort(EspaceDot)))
            SetByte(B, 96, BitConverter.GetBytes(CShort(LongueurDot)))
            ' CByte takes the numeric value of each enumeration.
            B(98) = CByte(Pointille)
            B(99) = CByte(mType)
        End Sub
        ''' <summary>
        ''' Starts from a new MyBord, which loads the Defaut preset when one is registered. The
        ''' fields are overwritten only when BA(0) is set; otherwise that default is returned. Index
        ''' is the start of the record, so several records can share one array.
        ''' </summary>
        Public Shared Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyBord
            Dim BA() As Boolean
            Dim Bord As New MyBord()

            BA = MyConvert.GetBool(B(Index + 30))

            If BA(0) Then
                Bord.IsBord = BA(1)
                ' FromArgb with three bytes gives alpha 255, so the Color1 setter sets opacity to
                ' 100.
                Bord.Color1 = Color.FromArgb(B(Index + 80), B(Index + 81), B(Index + 82))
                Bord.Color2 = Color.FromArgb(B(Index + 83), B(Index + 84), B(Index + 85))
                Bord.DWidth1 = BitConverter.ToInt16(B, Index + 86)
                Bord.DWidth2 = BitConverter.ToInt16(B, Index + 88)
                Bord.Espace1 = BitConverter.ToInt16(B, Index + 90)
                Bord.Espace2 = BitConverter.ToInt16(B, Index + 92)
                Bord.EspaceDot = BitConverter.ToInt16(B, Index + 94)
                Bord.LongueurDot = BitConverter.ToInt16(B, Index + 96)

                ' CType does not check that the byte names a defined value.
                Bord.Pointille = CType(B(Index + 98), Drawing2D.DashCap)
                Bord.mType = CType(B(Index + 99), IBord.TypeBordure)
            End If
            Return Bord
        End Function
        ''' <summary>
        ''' Starts from MyBord(False), so no preset is loaded, then copies Nom and every style
        ''' field. Color1 comes before Opacite, so the explicit Opacite assignment fixes the final
        ''' alpha of both colors.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim op1 As New MyBord(False)
            op1.Nom = Nom
            op1.mType = mType
            op1.DWidth1 = DWidth1
            op1.DWidth2 = DWidth2
            op1.Espace1 = Espace1
            op1.Espace2 = Espace2
            op1.EspaceDot = EspaceDot
            op1.LongueurDot = LongueurDot
            op1.Pointille = Pointille
            op1.Color1 = Color1
            op1.Color2 = Color2
            op1.Tension = Tension
            op1.Opacite = Opacite
            op1.IsBord = IsBord
            Return op1
        End Function
        Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
            'ne pas cloner les positions et lesformules
            'ne pas effectuer
            Return Nothing
        End Function

#Region "Interface"
        'cette propriete ne donne acces a la couleur que si opacite est a 100
        Public Property Color1() As System.Drawing.Color Implements IBord.Color1
            Get
                ' Alpha comes from Opacite: 50 gives CInt(127.5) = 128, because CInt rounds halves
                ' to even.
                Return System.Drawing.Color.FromArgb(CInt(CDbl(Opacite) / 100 * 255), mColor1)
            End Get
            Set(ByVal value As System.Drawing.Color)
                ' Stores an opaque copy and derives the percentage from the incoming alpha: 128
                ' gives CInt(50.2) = 50.
                mColor1 = System.Drawing.Color.FromArgb(255, value)
                mOpacite = CInt(CDbl(value.A) / 255 * 100)
            End Set
        End Property
        Public Property Color2() As System.Drawing.Color Implements IBord.Color2
            Get
                ' Uses the same alpha from Opacite as Color1.
                Return System.Drawing.Color.FromArgb(CInt(CDbl(Opacite) / 100 * 255), mColor2)
            End Get
            Set(ByVal value As System.Drawing.Color)
                ' Forces alpha 255 and leaves opacity unchanged.
                mColor2 = System.Drawing.Color.FromArgb(255, value)
            End Set
        End Property
        Public Property DWidth1() As Single Implements IBord.DWidth1
            Get
                Return mDWidth1
            End Get
            Set(ByVal value As Single)
                mDWidth1 = value
            End Set
        End Property
        Public Property DWidth2() As Single Implements IBord.DWidth2
            Get
                Return mDWidth2
            End Get
            Set(ByVal value As Single)
                mDWidth2 = value
            End Set
        End Property
        Public Property Espace1() As Single Implements IBord.Espace1
            Get
                Return mEspace1
            End Get
            Set(ByVal value As Single)
                mEspace1 = value
            End Set
        End Property
        Public Property Espace2() As Single Implements IBord.Espace2
            Get
                Return mEspace2
            End Get
            Set(ByVal value As Single)
                mEspace2 = value
            End Set
        End Property
        Public Property EspaceDot() As Single Implements IBord.EspaceDot
            Get
                Return mEspaceDot
            End Get
            Set(ByVal value As Single)
                mEspaceDot = value
            End Set
        End Property
        Public Property IsBord() As Boolean Implements IBord.IsBord
            Get
                Return mIsBord
            End Get
            Set(ByVal value As Boolean)
                mIsBord = value
            End Set
        End Property
        Public Property LongueurDot() As Single Implements IBord.LongueurDot
            Get
                Return mLongueurDot
            End Get
            Set(ByVal value As Single)
                mLongueurDot = value
            End Set
        End Property
        Public Property Opacite() As Integer Implements IBord.Opacite
            Get
                Return mOpacite
            End Get
            Set(ByVal value As Integer)
                ' Opacite must stay between 0 and 100: 101 gives alpha 258, and FromArgb throws
                ' ArgumentException.
                mOpacite = value
                mColor1 = System.Drawing.Color.FromArgb(CInt(CDbl(mOpacite) / 100 * 255), mColor1)
                mColor2 = System.Drawing.Color.FromArgb(CInt(CDbl(mOpacite) / 100 * 255), mColor2)
            End Set
        End Property
        Public Property Pointille() As System.Drawing.Drawing2D.DashCap Implements IBord.Pointille
            Get
                Return mPointille
            End Get
            Set(ByVal value As System.Drawing.Drawing2D.DashCap)
                mPointille = value
            End Set
        End Property
        Public Property Tension() As Integer Implements IBord.Tension
            Get
                Return mTension
            End Get
            Set(ByVal value As Integer)
                mTension = value
            End Set
        End Property
        ''' <summary>
        ''' Many methods read and write mType directly rather than through this property.
        ''' </summary>
        Public Property Type() As IBord.TypeBordure Implements IBord.Type
            Get
                Return mType
            End Get
            Set(ByVal value As IBord.TypeBordure)
                mType = value
            End Set
        End Property

#End Region
    End Class


End Namespace
