' Describes a line border made of one or two pens with dash settings, colours and opacity, and
' draws it along point lists, curves, paths, ellipses, rectangles, pies, lines and arcs. Each
' drawing method builds up to two GDI+ pens from the border type and strokes the second pen before
' the first, so the first is painted on top. Borders come from the option arguments of the BORD
' procedure or a COUCHEMSH option, from variable table rows, from a fixed byte layout, from an
' edit dialog, and from XML read out of embedded resources or per-name user files. Named borders
' are looked up first in the shared ListeObjet, whose entries ListeAssembly flags by index as
' built in, and file writes or deletions then call GetListe(True). Loaders usually build a blank
' object with New(False) and copy values into their target through GetProprietesFromBord, which
' also copies the name.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports SELRAZO.Config
Imports SELRAZO.Utilities.Formats
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities.Dessin.Formes
Imports SELRAZO.Utilities.Serialisation
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Runtime.Serialization
Imports SELRAZO.Utilities.Formes

Namespace Dessin


<Serializable()> _
Partial Public Class MyBordReseau
    Implements System.ICloneable, System.Runtime.Serialization.ISerializable, IClipBoardable, SELRAZO.Config.IBord

    ''' <summary>
    ''' Name under which the border is stored or referenced, empty for an unnamed border. Lookups
    ''' compare it case-insensitively, and GetProprietesFromBord copies it along with the drawing
    ''' values.
    ''' </summary>
    Public Nom As String

    ''' <summary>
    ''' Drawing lengths, all scaled together by Inflate. DWidth1 and DWidth2 are strip thicknesses,
    ''' and Espace1 and Espace2 are the gaps the compound arrays of GetPen1 and GetPen2 leave
    ''' between strips. EspaceDot and LongueurDot are the gap and dash length of dashed lines, and
    ''' GetAdjustableArrowCap reuses Espace1, Espace2 and EspaceDot divided by ten.
    ''' </summary>
    Public mDWidth1 As Single = 1
    Public mEspace1 As Single = 1
    Public mDWidth2 As Single = 1
    Public mEspace2 As Single = 1
    Public mColor1 As Color = Color.Black
    Public mColor2 As Color = Color.Black
    ''' <summary>
    ''' Opacite goes to MyColor.OpacityColor when pens are made, and 100 is the value the XML
    ''' writers leave out. mTension is compared, cloned and saved, but the curve Draw overload takes
    ''' its own tension argument.
    ''' </summary>
    Public mOpacite As Integer = 100
    Public mTension As Integer = 0
    Public mEspaceDot As Single = 10
    Public mLongueurDot As Single = 1
    ''' <summary>
    ''' mPointille is the dash cap SetDash puts on dashed pens. While mIsBord is False the drawing
    ''' methods draw nothing. mType selects the pen layout in GetEpaisseur1/2 and GetPen1/2.
    ''' </summary>
    Public mPointille As DashCap = DashCap.Flat
    Public mIsBord As Boolean = False
    Public mType As SELRAZO.Config.IBord.TypeBordure = SELRAZO.Config.IBord.TypeBordure.simple

    Public Shared Liste As ArrayList
    Public Shared ImageListeImages As ArrayList
    ''' <summary>
    ''' Raised through onInfoLog with each progress or warning line of SetProcOptions.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)


#Region "OPTIONS DE LA COMMANDE BORD"
    ''' <summary>
    ''' Raised by SetProcOptions to stop the BORD procedure. The overload taking an option builds a
    ''' two-line message, each line tagged ERREUR, naming the option and saying processing stops.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Warning counterpart of MyErreurException: both message lines are tagged ATTENTION and state
    ''' that processing continues.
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
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' With HasInit True, the stored border named Defaut, name included, is copied into the new
    ''' object, and the field initializers stay if it cannot be opened. Passing False skips that
    ''' lookup, which lets loaders get a blank object without reading the default border first.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)

        ' Demande au bord de s'initialiser
        If HasInit = True Then
            Dim B As MyBordReseau = Open("Defaut")
            If B IsNot Nothing Then
                Me.Nom = B.Nom
                GetProprietesFromBord(B)
            Else
                'On conserve les propriétés par défaut
            End If
        End If

    End Sub


    ''' <summary>
    ''' Always loads the Defaut border. The deserialization constructor relies on this before it
    ''' overwrites the values.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Copies the stored border of that name when NomExist finds it. An unknown name keeps the
    ''' field initializers and leaves Nom unset; it does not fall back to the Defaut border.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim B As MyBordReseau = Open(Nom)
            If B IsNot Nothing Then
                Me.Nom = B.Nom
                GetProprietesFromBord(B)
            Else
                'On conserve les propriétés par défaut
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes a border from a byte block through Open(B, Index). When decoding throws, Open
    ''' returns Nothing and the field initializers stay.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim Bo As MyBordReseau = Open(B, Index)
        If Bo IsNot Nothing Then
            GetProprietesFromBord(Bo)
        Else
            'On conserve les propriétés par défaut
        End If
    End Sub

    ''' <summary>
    ''' Runs the BORD procedure in a fixed order. NOM must be given and non-empty. Without REPLACE
    ''' an existing name is refused, and with REPLACE a built-in resource border is refused. OUVRE
    ''' can then load a stored border as the starting point, the BORDURE arguments override it, and
    ''' the result is saved under the name. Each refusal throws before anything is written.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)

        ' Start time, kept for the elapsed time logged at the end.
        Dim DateDebut As DateTime = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc BORD, " & DateDebut.ToLongDateString & " " & DateDebut.ToLongTimeString)
        onInfoLog("")

        If P.Item("NOM").IsInit = False Then
            Throw (New MyErreurException("Vous devez utiliser l'option NOM pour créer une bordure"))
        End If
        ' GetString with an empty default means a NOM option given without a value is caught by
        ' the next test.
        Dim NomBord As String = P.Item("NOM").GetString("")
        If NomBord = "" Then
            Throw (New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer une bordure"))
        End If
        If P.Item("REPLACE").IsInit = False Then
            If NomExist(NomBord) = True Then
                Throw (New MyErreurException("La bordure " & NomBord & " exite déjà. Utilisez l'option REPLACE pour la remplacer."))
            End If
        Else
            ' REPLACE only protects the borders shipped as embedded resources; user files of the
            ' same name may be overwritten.
            If IsAssembly(NomBord) = True Then
                Throw (New MyErreurException("La bordure " & NomBord & " est un interne à Cynorel et ne peut pas être modifiée."))
            End If
        End If

        ' OUVRE with a NOM argument loads a base border into this object, so the BORDURE arguments
        ' only need to give the differences. An unknown name only logs a warning and the current
        ' values are kept.
        If P.Item("OUVRE").IsInit = True Then
            If P.Item("OUVRE").Args("NOM").IsInit = True Then
                If NomExist(P.Item("OUVRE").Args("NOM").GetString("")) Then
                    Dim Bo As MyBordReseau = Open(P.Item("OUVRE").Args("NOM").GetString(""))
                    If Bo IsNot Nothing Then
                        GetProprietesFromBord(Bo)
                        'Les options vont modifier les propriétés de l'objet actuel. 
                        'On conserve ensuite l'objet pour créer la bordure, pas l'objet ouvert.
                    Else
                        'On utilise les options définies
                    End If
                Else
                    onInfoLog("ATTENTION:" & vbTab & "La bordure prédéfini " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
                End If
            End If
        End If

        ' Me is passed as the default, and GetBordFromOption fills and returns that same reference
        ' unless BORDURE names a stored border, which is then returned instead.
        Dim Bo2 As MyBordReseau = MyBordReseau.GetBordFromOption(P.Item("BORDURE"), "", Me)
        ' When Bo2 is Me this copy changes nothing; when it is a stored border its values, name
        ' included, replace the current ones before SaveXML writes the file and sets Nom to
        ' NomBord.
        GetProprietesFromBord(Bo2)

        'Il ne reste plus qu'à créer le bord et sauvegarder la liste
        Me.SaveXML(NomBord)


        onInfoLog("NOTE:" & vbTab & "La bordure " & NomBord & " est créée.")
        Dim TempsTraitement As TimeSpan = System.DateTime.Now.Subtract(DateDebut)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc BORD, le traitement a pris : " & Fonctions.FormatIntervalTemps(TempsTraitement))
        onInfoLog("")
    End Sub
#End Region


    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    ''' <summary>
    ''' Builds the option text that reproduces this border in a COUCHEMSH command, with each key
    ''' prefixed by Prefixe. The ISBORD flag drops a trailing BORD from the prefix, so Prefixe
    ''' "FONDBORD" writes "FONDISBORD" but "FONDBORDCOLOR1 = ...". Colours are written as the
    ''' nearest named colour, so exact RGB values need not survive a round trip, and Tension and
    ''' Pointille are not written. A border with IsBord False yields a single space.
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH(ByVal Prefixe As String) As String
        Dim St As String = " "
        If Me.IsBord = True Then
            Dim P As String = Prefixe
            If P.EndsWith("BORD") Then
                P = P.Substring(0, P.Length - 4)
            End If
            St &= P & "ISBORD "
            St &= Prefixe & "COLOR1 = " & MyColor.GetNearestNamedColor(Me.Color1).Name & " "
            St &= Prefixe & "COLOR2 = " & MyColor.GetNearestNamedColor(Me.Color2).Name & " "
            St &= Prefixe & "WIDTH1 = " & Me.DWidth1.ToString & " "
            St &= Prefixe & "WIDTH2 = " & Me.DWidth2.ToString & " "
            St &= Prefixe & "ESPACE1 = " & Me.Espace1.ToString & " "
            St &= Prefixe & "ESPACE2 = " & Me.Espace2.ToString & " "
            St &= Prefixe & "ESPACEDOT = " & Me.EspaceDot.ToString & " "
            St &= Prefixe & "OPACITE = " & Me.Opacite.ToString & " "
            St &= Prefixe & "LONGDOT = " & Me.LongueurDot.ToString & " "
            St &= Prefixe & "TYPE = " & Me.mType.ToString & " "
        Else
            St &= ""
        End If
        Return St.ToString
    End Function


    ''' <summary>
    ''' Copies every drawing value and the name from B into this object; B must not be Nothing.
    ''' Color is a structure, so the two objects share no state afterwards.
    ''' </summary>
    Public Sub GetProprietesFromBord(ByVal B As MyBordReseau)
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
    ''' Clipboard paste. It accepts a border directly, or takes the border held by a
    ''' MyPathBackground (Bord) or by a MyPuce (mBack.Bord). Any other type leaves this border
    ''' unchanged.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal Ob As IClipBoardable) Implements IClipBoardable.GetProprietesFrom
        If TypeOf Ob Is MyBordReseau Then
            Dim B As MyBordReseau = CType(Ob, MyBordReseau)
            GetProprietesFromBord(B)
        ElseIf TypeOf Ob Is MyPathBackground Then
            Dim P As MyPathBackground = CType(Ob, MyPathBackground)
            Dim B As MyBordReseau = P.Bord
            GetProprietesFromBord(B)
        ElseIf TypeOf Ob Is MyPuce Then
            Dim P As MyPuce = CType(Ob, MyPuce)
            Dim B As MyBordReseau = P.mBack.Bord
            GetProprietesFromBord(B)
        End If
    End Sub


#Region "METHODES POUR LA FORME BORDURESHAPE"
    ''' <summary>
    ''' Opens the border dialog on this object. On OK the edited border is copied back and the
    ''' function returns True; Cancel returns False and changes nothing.
    ''' </summary>
    Public Function SetBordure() As Boolean
        Dim Fr As Proprietes.BordReseau = New Proprietes.BordReseau(Me)

        If Fr.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Me.Nom = ""
            ' IsNamed may adopt the name of an equal stored border; otherwise the dialog border's
            ' name is cleared. GetProprietesFromBord then copies that name in, so Nom ends up as
            ' the dialog border's name either way.
            If Fr.mBord.IsNamed Then Me.Nom = Fr.mBord.Nom Else Fr.mBord.Nom = ""
            Me.GetProprietesFromBord(Fr.mBord)
            Fr.Close()
            Return True
        Else
            Fr.Close()
            Return False
        End If
    End Function


#End Region

#Region "METHODES POUR LA FORME INSERER SYNTAXE COUCHEMSH"

    ''' <summary>
    ''' Writes the border into the variables R3/G3/B3 (Color1 components), R4/G4/B4 (Color2),
    ''' TYPEBORDURE, ISBORD, W1, W2, E1, E2, EDOT, LDOT, DASHCAP and OPACITEBORD. These are the same
    ''' names GetProprietesFromLigneTable reads back.
    ''' </summary>
    Public Sub SetProprietesToVars(ByRef Vars As MyVariables)
        Dim R3, G3, B3, R4, G4, B4, TYPEBORDURE, ISBORD, W1, W2, E1, E2, EDOT, LDOT, DASHCAP, OPACITEBORD As Short
        R3 = Vars.IndiceVariable("R3")
        G3 = Vars.IndiceVariable("G3")
        B3 = Vars.IndiceVariable("B3")
        R4 = Vars.IndiceVariable("R4")
        G4 = Vars.IndiceVariable("G4")
        B4 = Vars.IndiceVariable("B4")
        TYPEBORDURE = Vars.IndiceVariable("TYPEBORDURE")
        ISBORD = Vars.IndiceVariable("ISBORD")
        W1 = Vars.IndiceVariable("W1")
        W2 = Vars.IndiceVariable("W2")
        E1 = Vars.IndiceVariable("E1")
        E2 = Vars.IndiceVariable("E2")
        EDOT = Vars.IndiceVariable("EDOT")
        LDOT = Vars.IndiceVariable("LDOT")
        DASHCAP = Vars.IndiceVariable("DASHCAP")
        OPACITEBORD = Vars.IndiceVariable("OPACITEBORD")


        Vars.Item(R3).Valeur = Me.Color1.R.ToString
        Vars.Item(G3).Valeur = Me.Color1.G.ToString
        Vars.Item(B3).Valeur = Me.Color1.B.ToString
        Vars.Item(R4).Valeur = Me.Color2.R.ToString
        Vars.Item(G4).Valeur = Me.Color2.G.ToString
        Vars.Item(B4).Valeur = Me.Color2.B.ToString
        Vars.Item(TYPEBORDURE).Valeur = Me.mType.ToString
        ' CType(True, Integer) is -1 in VB, so Abs turns the flag into "1" or "0".
        Vars.Item(ISBORD).Valeur = Math.Abs(CType(Me.IsBord, Integer)).ToString
        Vars.Item(W1).Valeur = Me.DWidth1.ToString
        Vars.Item(W2).Valeur = Me.DWidth2.ToString
        Vars.Item(E1).Valeur = Me.Espace1.ToString
        Vars.Item(E2).Valeur = Me.Espace2.ToString
        Vars.Item(EDOT).Valeur = Me.EspaceDot.ToString
        Vars.Item(LDOT).Valeur = Me.LongueurDot.ToString
        Vars.Item(DASHCAP).Valeur = Me.Pointille.ToString
        Vars.Item(OPACITEBORD).Valeur = Me.Opacite.ToString
    End Sub

    ''' <summary>
    ''' Reads one table row St whose columns are found through the same variable names
    ''' SetProprietesToVars uses. IndiceVariable gives a negative index for a missing variable, and
    ''' a missing column leaves its value as it was, except ISBORD, which defaults to True, and W1,
    ''' which defaults to 1. Tension is not read.
    ''' </summary>
    Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As MyVariables)
        Dim R As Integer
        Dim V As Integer
        Dim B As Integer
        Dim R2 As Integer
        Dim V2 As Integer
        Dim B2 As Integer

        Dim R3 As Short = -1
        Dim V3 As Short = -1
        Dim B3 As Short = -1
        Dim R4 As Short = -1
        Dim V4 As Short = -1
        Dim B4 As Short = -1
        Dim Typeborde As Short = -1
        Dim ep As Short = -1
        Dim ep2 As Short = -1
        Dim e As Short = -1
        Dim e2 As Short = -1
        Dim ed As Short = -1
        Dim ld As Short = -1
        Dim da As Short = -1
        Dim op As Short = -1
        Dim IsBorde As Short = -1

        R3 = Vars.IndiceVariable("R3")
        V3 = Vars.IndiceVariable("G3")
        B3 = Vars.IndiceVariable("B3")
        R4 = Vars.IndiceVariable("R4")
        V4 = Vars.IndiceVariable("G4")
        B4 = Vars.IndiceVariable("B4")
        Typeborde = Vars.IndiceVariable("TYPEBORDURE")
        ep = Vars.IndiceVariable("W1")
        ep2 = Vars.IndiceVariable("W2")
        e = Vars.IndiceVariable("E1")
        e2 = Vars.IndiceVariable("E2")
        ed = Vars.IndiceVariable("EDOT")
        ld = Vars.IndiceVariable("LDOT")
        da = Vars.IndiceVariable("DASHCAP")
        op = Vars.IndiceVariable("OPACITEBORD")
        IsBorde = Vars.IndiceVariable("ISBORD")
        ' Conversions run in field order and any failure is swallowed by the outer Catch. Fields
        ' before a bad column are already changed, while later fields keep their previous values.
        Try
            ' A colour is set only when all three component columns exist. A component outside 0
            ' to 255 makes FromArgb throw, which ends the read.
            If R3 >= 0 And B3 >= 0 And V3 >= 0 Then
                R = CType(St(R3), Short)
                V = CType(St(V3), Short)
                B = CType(St(B3), Short)
                Me.Color1 = Color.FromArgb(R, V, B)
            End If
            If R4 >= 0 And B4 >= 0 And V4 >= 0 Then
                R2 = CType(St(R4), Short)
                V2 = CType(St(V4), Short)
                B2 = CType(St(B4), Short)
                Me.Color2 = Color.FromArgb(R2, V2, B2)
            End If
            If IsBorde >= 0 Then
                ' Numeric text converts through Short to Boolean, so "0" gives False and any other
                ' number gives True.
                Me.IsBord = CType(St(IsBorde), Short)
            Else
                Me.IsBord = True
                'Si pas de paramètres
            End If

            ' An unknown type name falls back to simple without aborting the row, and DASHCAP
            ' likewise falls back to Flat.
            If Typeborde >= 0 Then
                Try
                    mType = CType(System.Enum.Parse(GetType(SELRAZO.Config.IBord.TypeBordure), St(Typeborde)), SELRAZO.Config.IBord.TypeBordure)
                Catch ex As Exception
                    mType = SELRAZO.Config.IBord.TypeBordure.simple
                End Try
            End If

            If da >= 0 Then
                Try
                    Me.Pointille = CType(System.Enum.Parse(GetType(DashCap), St(da)), DashCap)
                Catch ex As Exception
                    Me.Pointille = DashCap.Flat
                End Try
            End If
            ' CInt rounds ties to the even integer, so "2.5" gives 2 and "3.5" gives 4. The fields
            ' are Single, but only whole values come through here.
            If ep >= 0 Then
                Me.DWidth1 = CInt(St(ep))
            Else
                Me.DWidth1 = 1
            End If
            If ep2 >= 0 Then
                Me.DWidth2 = CInt(St(ep2))
            End If
            If e >= 0 Then
                Me.Espace1 = CInt(St(e))
            End If
            If e2 >= 0 Then
                Me.Espace2 = CInt(St(e2))
            End If
            If ed >= 0 Then
                Me.EspaceDot = CInt(St(ed))
            End If
            If ld >= 0 Then
                Me.LongueurDot = CInt(St(ld))
            End If
            If op >= 0 Then
                Me.Opacite = CInt(St(op))
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "METHODES POUR LA FORME BORDSMALL"

    ''' <summary>
    ''' Builds a filled arrow cap from the spacing values divided by ten: Espace1 sets the width,
    ''' Espace2 the height and EspaceDot the middle inset. With Espace1 = 30, Espace2 = 20 and
    ''' EspaceDot = 10 the cap is 3 by 2 with inset 1, which AdjustableArrowCap scales by the pen
    ''' width.
    ''' </summary>
    Public Function GetAdjustableArrowCap() As AdjustableArrowCap
        Dim Cap As AdjustableArrowCap = New AdjustableArrowCap(Me.Espace1 / 10, Me.Espace2 / 10)
        Cap.MiddleInset = Me.EspaceDot / 10
        Cap.Filled = True

        Return Cap
    End Function

    ''' <summary>
    ''' Total width of the first pen for the current type, which GetPen1 divides every length by.
    ''' For pointille with DWidth1 = 2 and Espace1 = 1 it is 2*2 + 1 = 5, and for tiercesinf with
    ''' DWidth1 = 2, Espace1 = 1 and DWidth2 = 3 it is 6. A type matched by no case returns 0.
    ''' </summary>
    Private Function GetEpaisseur1() As Single

        Select Case mType
            Case IBord.TypeBordure.simple, IBord.TypeBordure.deuxlignesplein, IBord.TypeBordure.tiercessup, IBord.TypeBordure.deuxlignespointille, IBord.TypeBordure.deuxligneslignespointillé
                Return Me.DWidth1
            Case IBord.TypeBordure.deuxligneslignepleine, IBord.TypeBordure.pointille, IBord.TypeBordure.deuxlignespointilleplein
                Return 2 * Me.DWidth1 + Me.Espace1
            Case IBord.TypeBordure.tiercesinf, IBord.TypeBordure.doubleinf
                Return Me.DWidth1 + Me.Espace1 + Me.DWidth2
            Case IBord.TypeBordure.deuxlignespointillé, IBord.TypeBordure.deuxlignespleinligne
                Return Me.Espace2 + 2 * Me.DWidth2
            Case IBord.TypeBordure.image
                'Pour la forme image, cela concerne l'épaisseur de la ligne d'usage
                Return Me.DWidth1
        End Select
    End Function

    ''' <summary>
    ''' Total width of the second pen. It is 0 for simple, deuxligneslignepleine,
    ''' deuxlignespointille, pointille and deuxlignespointilleplein. For tiercesinf and doubleinf it
    ''' equals GetEpaisseur1, so both pens cover the same band.
    ''' </summary>
    Private Function GetEpaisseur2() As Single

        Select Case mType
            Case IBord.TypeBordure.simple, IBord.TypeBordure.deuxligneslignepleine, IBord.TypeBordure.deuxlignespointille, IBord.TypeBordure.pointille, IBord.TypeBordure.deuxlignespointilleplein
                Return 0
            Case IBord.TypeBordure.tiercesinf, IBord.TypeBordure.doubleinf
                Return Me.DWidth1 + Me.Espace1 + Me.DWidth2
            Case IBord.TypeBordure.deuxlignesplein, IBord.TypeBordure.deuxlignespointillé, IBord.TypeBordure.deuxlignespleinligne
                Return Me.Espace2 + 2 * Me.DWidth2
            Case IBord.TypeBordure.tiercessup, IBord.TypeBordure.deuxligneslignespointillé
                Return Me.DWidth2
        End Select
    End Function


    ''' <summary>
    ''' Scales every length by Rapport: with 2, DWidth1 goes from 1 to 2 and EspaceDot from 10 to
    ''' 20. Colours, opacity, tension and type are unchanged, and the backing fields are written
    ''' directly.
    ''' </summary>
    Public Sub Inflate(ByVal Rapport As Single) Implements IBord.Inflate
        mDWidth1 *= Rapport
        mDWidth2 *= Rapport
        mEspace1 *= Rapport
        mEspace2 *= Rapport
        mEspaceDot *= Rapport
        mLongueurDot *= Rapport
    End Sub

    ''' <summary>
    ''' Builds the first pen, with width GetEpaisseur1 and colour Color1 at Opacite. GDI+ takes
    ''' compound arrays as fractions of the pen width and dash patterns as multiples of it, so each
    ''' absolute length is divided by the total width first.
    ''' </summary>
    Private Function GetPen1() As Pen

        Dim Epaisseur As Single = GetEpaisseur1()
        Dim relativeDWidth1 = Me.DWidth1 / Epaisseur
        Dim relativeEspace1 = Me.Espace1 / Epaisseur
        Dim relativeEspaceDot = Me.EspaceDot / Epaisseur
        Dim relativeLongueurDot = Me.LongueurDot / Epaisseur

        'Evitons toute bugs
        Dim MyPen As Pen = New Pen(MyColor.OpacityColor(Me.Color1, CType(Me.Opacite, Short)), Epaisseur)
        MyPen.LineJoin = LineJoin.Round
        ' Clamps an oversized width to a fixed ceiling before the pen is used.
        If MyPen.Width > 2.147483647E+9F Then MyPen.Width = 2.147483647E+9F

        Select Case mType

            ' A plain solid line of DWidth1. For deuxlignesplein and tiercessup the other line
            ' comes from GetPen2.
            Case IBord.TypeBordure.simple, IBord.TypeBordure.deuxlignesplein, IBord.TypeBordure.tiercessup
                Return MyPen

            Case IBord.TypeBordure.deuxlignespointille, IBord.TypeBordure.deuxlignespointillé, IBord.TypeBordure.deuxlignespleinligne, IBord.TypeBordure.deuxligneslignespointillé
                SetDash(MyPen, relativeLongueurDot, relativeEspaceDot)
                Return MyPen

            ' Two dashed strips. With DWidth1 = 2 and Espace1 = 1 the width is 5, and the array
            ' {0, 0.4, 0.6, 1} draws strips over 0 to 0.4 and 0.6 to 1 of the width, leaving a
            ' one-unit gap.
            Case IBord.TypeBordure.pointille
                SetDash(MyPen, relativeLongueurDot, relativeEspaceDot)

                Dim myFloat4 As Single() = {0, relativeDWidth1, _
                    relativeDWidth1 + relativeEspace1, relativeDWidth1 + _
               relativeEspace1 + relativeDWidth1}
                MyPen.CompoundArray = myFloat4
                Return MyPen

            ' Same two-strip layout as pointille, but solid.
            Case IBord.TypeBordure.deuxligneslignepleine, IBord.TypeBordure.deuxlignespointilleplein
                Dim myFloat1 As Single() = {0, relativeDWidth1, relativeDWidth1 + _
                    relativeEspace1, relativeDWidth1 + relativeEspace1 + _
                    relativeDWidth1}
                MyPen.CompoundArray = myFloat1
                Return MyPen

            ' One strip of DWidth1 at the near edge plus a zero-width band at the far edge. With
            ' DWidth1 = 2, Espace1 = 1 and DWidth2 = 3 the width is 6 and the strip spans 0 to
            ' 0.333; GetPen2 fills 0.5 to 1, so the gap between them is Espace1.
            Case IBord.TypeBordure.tiercesinf, IBord.TypeBordure.doubleinf
                Dim myFloat3 As Single() = _
                    {0, relativeDWidth1, 1, 1}
                MyPen.CompoundArray = myFloat3
                Return MyPen
        End Select

        ' Reached by types with no case here, such as image; callers skip a Nothing pen.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the second pen, with width GetEpaisseur2 and colour Color2; callers draw it before
    ''' the first pen. For the types whose second width is 0 no case matches, so the pen is disposed
    ''' and Nothing returned.
    ''' </summary>
    Private Function GetPen2() As Pen

        Dim Epaisseur As Single = GetEpaisseur2()
        Dim relativeDWidth2 = Me.DWidth2 / Epaisseur
        Dim relativeEspace2 = Me.Espace2 / Epaisseur
        Dim relativeEspaceDot = EspaceDot / Epaisseur
        Dim relativeLongueurDot = LongueurDot / Epaisseur

        Dim myPen As New Pen(MyColor.OpacityColor(Me.mColor2, CType(Me.Opacite, Short)), Epaisseur)
        myPen.LineJoin = LineJoin.Miter
        If myPen.Width > 2.147483647E+9F Then myPen.Width = 2.147483647E+9F

        Select Case mType

            ' A second line of DWidth2 under the solid first line, dashed with LongueurDot and
            ' EspaceDot and flat-capped whatever Pointille says.
            Case IBord.TypeBordure.tiercessup
                SetDash(myPen, relativeLongueurDot, relativeEspaceDot)
                myPen.DashCap = DashCap.Flat
                Return myPen

            ' The second pen is made LongueurDot wide and dashed so that each dash is DWidth1 long
            ' along the path. With DWidth1 = 2, LongueurDot = 6 and EspaceDot = 4 the pattern is
            ' {0.333, 1.333}, i.e. dashes 2 long and gaps 8 long. That period of 10 equals the
            ' first pen's dash of 6 plus gap of 4.
            Case IBord.TypeBordure.deuxligneslignespointillé
                'Pour la forme image, il n'y a pas de deuxième ligne.
                'Dans ce cas cela signifie en fait une ligne en pointillée de même couleurs
                'Donc on superpose sur la ligne principale (de type image avec jeu de pointillés) une ligne de la même couleur (pour reboucher les trous, et sans les pointillées pour que cela fasse un remplissage
                myPen.Width = Me.LongueurDot
                'Ici, lorsque l'on calcule Epaisseur (à partir de L1 et L2, on obtient en fait le rapport épaisseur/longueur des pointillés, pas l'épaisseur !)
                Epaisseur = Me.GetEpaisseur1
                relativeEspaceDot = (EspaceDot) / Me.LongueurDot
                relativeLongueurDot = (LongueurDot) / Me.LongueurDot

                ' relativeLongueurDot is 1 here, so the offset is half a pen width, shifting the
                ' pattern start by LongueurDot/2 in absolute terms.
                myPen.DashOffset = -(relativeLongueurDot) / 2
                'La longueur: 
                SetDash(myPen, Epaisseur / Me.LongueurDot, relativeEspaceDot + relativeLongueurDot - Epaisseur / Me.LongueurDot)

                myPen.DashCap = DashCap.Flat
                Return myPen

            ' Two strips of DWidth2 with Espace2 between them. With DWidth2 = 2 and Espace2 = 4
            ' the width is 8 and the array is {0, 0.25, 0.75, 1}. The first pen, centred on the
            ' same path, lies in the middle.
            Case IBord.TypeBordure.deuxlignesplein, IBord.TypeBordure.deuxlignespleinligne
                Dim myFloat3 As Single() = _
                    {0, relativeDWidth2, relativeDWidth2 + relativeEspace2, relativeDWidth2 + _
                     relativeEspace2 + relativeDWidth2}
                myPen.CompoundArray = myFloat3
                Return myPen

            ' Same two strips as above, dashed with LongueurDot and EspaceDot.
            Case IBord.TypeBordure.deuxlignespointillé
                SetDash(myPen, relativeLongueurDot, relativeEspaceDot)
                Dim myFloat4 As Single() = _
                    {0, relativeDWidth2, relativeDWidth2 + relativeEspace2, relativeDWidth2 + _
                     relativeEspace2 + relativeDWidth2}
                myPen.CompoundArray = myFloat4
                Return myPen

            ' A strip of DWidth2 at the far edge of the shared width after a zero-width band; with
            ' the numbers used in GetPen1 it spans 0.5 to 1.
            Case IBord.TypeBordure.tiercesinf
                SetDash(myPen, relativeLongueurDot, relativeEspaceDot)
                Dim myFloat2 As Single() = _
                    {0, 0, 1 - relativeDWidth2, 1}
                myPen.CompoundArray = myFloat2
                Return myPen

            ' Builds the same dashed far-edge strip as tiercesinf.
            Case IBord.TypeBordure.doubleinf
                SetDash(myPen, relativeLongueurDot, relativeEspaceDot)
                Dim myFloat2 As Single() = {0, 0, 1 - relativeDWidth2, 1}
                myPen.CompoundArray = myFloat2
                Return myPen

            ' Rebuilt from the first line's values: a Color1 pen of width 2*DWidth1 + Espace1 that
            ' dashes a DWidth1 band at the far edge, the band the solid first pen also covers.
            Case IBord.TypeBordure.deuxlignespointilleplein

                Epaisseur = Me.GetEpaisseur1
                relativeDWidth2 = Me.DWidth1 / Epaisseur
                relativeEspace2 = Me.Espace1 / Epaisseur
                relativeEspaceDot = Me.EspaceDot / Epaisseur
                relativeLongueurDot = Me.LongueurDot / Epaisseur

                ' The pen made above has Color2 and width 0, so it is disposed before being
                ' replaced.
                myPen.Dispose()
                myPen = New Pen(MyColor.OpacityColor(Me.Color1, CType(Me.Opacite, Short)), Epaisseur)

                SetDash(myPen, relativeLongueurDot, relativeEspaceDot)
                Dim myFloat2 As Single() = {0, 0, 1 - relativeDWidth2, 1}
                myPen.CompoundArray = myFloat2
                Return myPen
        End Select

        myPen.Dispose()
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies a custom dash of LongDot on and EspDot off, both in multiples of the pen width.
    ''' Width 5 with LongueurDot 1 and EspaceDot 10 gives {0.2, 2}, i.e. 1 and 10 units. Nothing
    ''' changes if either value is zero or negative, which leaves the pen solid; every dashed pen
    ''' gets MiterLimit 1.
    ''' </summary>
    Private Sub SetDash(ByRef p As Pen, ByVal LongDot As Single, ByVal EspDot As Single)
        If LongDot > 0 And EspDot > 0 Then
            p.DashStyle = Drawing2D.DashStyle.Custom
            Dim myFloat1 As Single() = {LongDot, EspDot}
            p.DashPattern = myFloat1
            p.DashCap = Me.Pointille

            p.MiterLimit = 1
        End If
    End Sub

    ''' <summary>
    ''' Strokes the polyline through Pts, closed on request. The second pen goes first so the first
    ''' is painted over it, and the pens and the path are disposed here.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal Pts() As PointF, ByVal Closed As Boolean)

        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()

            'On trace une ligne avec les propriétés de cette bordure
            Dim MyPath As New GraphicsPath
            MyPath.AddLines(Pts)
            If Closed = True Then
                MyPath.CloseFigure()
            End If
            MyPath.FillMode = FillMode.Winding
            If myPen2 IsNot Nothing Then
                g.DrawPath(myPen2, MyPath)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawPath(myPen1, MyPath)
                myPen1.Dispose()
            End If
            MyPath.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same as the polyline overload but along a cardinal spline. Tension is a percentage, so 50
    ''' becomes 0.5; the border's own Tension field is not used.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal Pts() As PointF, ByVal Tension As Integer, ByVal Closed As Boolean)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()

            'On trace une ligne avec les propriétés de cette bordure
            Dim MyPath As New GraphicsPath
            MyPath.AddCurve(Pts, CType(Tension / 100, Single))
            If Closed = True Then
                MyPath.CloseFigure()
            End If
            If myPen2 IsNot Nothing Then
                g.DrawPath(myPen2, MyPath)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawPath(myPen1, MyPath)
                myPen1.Dispose()
            End If
            MyPath.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws each non-null path separately and swallows a failure on one path, so the rest are
    ''' still drawn. Closed is passed on, but the single-path overload does not use it.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath, ByVal Closed As Boolean) Implements IClipBoardable.Draw
        If Me.IsBord Then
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
    ''' Strokes an existing path with both pens, second first. Any exception is swallowed, so a
    ''' failing draw can leave only the second pen painted.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean) Implements IBord.Draw, IClipBoardable.Draw
        If Me.IsBord AndAlso P IsNot Nothing Then
            'On trace une ligne avec les propriétés de cette bordure
            Try
                Dim myPen1 As Pen = GetPen1()
                Dim myPen2 As Pen = GetPen2()


                If myPen2 IsNot Nothing Then
                    g.DrawPath(myPen2, P)
                    myPen2.Dispose()
                End If
                If myPen1 IsNot Nothing Then
                    g.DrawPath(myPen1, P)
                    myPen1.Dispose()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region

#Region "La forme cercle"


    Public Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double) Implements IClipBoardable.Draw


    End Sub


    ''' <summary>
    ''' Converts the integer rectangle and defers to the RectangleF overload.
    ''' </summary>
    Public Sub DrawDisque(ByVal g As Graphics, ByVal R As Rectangle)
        Me.DrawDisque(g, New RectangleF(R.Location, R.Size))
    End Sub

    ''' <summary>
    ''' Draws the ellipse inscribed in R with both pens, second first.
    ''' </summary>
    Public Sub DrawDisque(ByVal g As Graphics, ByVal R As RectangleF)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()
            If myPen2 IsNot Nothing Then
                g.DrawEllipse(myPen2, R)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawEllipse(myPen1, R)
                myPen1.Dispose()
            End If
        End If
    End Sub

#End Region

#Region "GRAPHICPATHSYNTHESE"

    ''' <summary>
    ''' Rectangle outline with both pens, second pen first.
    ''' </summary>
    Public Sub DrawRectangle(ByVal g As Graphics, ByVal R As Rectangle)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()
            If myPen2 IsNot Nothing Then
                g.DrawRectangle(myPen2, R)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawRectangle(myPen1, R)
                myPen1.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Float version; the coordinates are passed separately to the Single overload of
    ''' DrawRectangle.
    ''' </summary>
    Public Sub DrawRectangle(ByVal g As Graphics, ByVal R As RectangleF)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()
            If myPen2 IsNot Nothing Then
                g.DrawRectangle(myPen2, R.X, R.Y, R.Width, R.Height)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawRectangle(myPen1, R.X, R.Y, R.Width, R.Height)
                myPen1.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pie outline starting at Angle1 and sweeping Angle2 degrees, drawn with both pens, second
    ''' first.
    ''' </summary>
    Public Sub DrawPie(ByVal g As Graphics, ByVal R As Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()
            If myPen2 IsNot Nothing Then
                g.DrawPie(myPen2, R, Angle1, Angle2)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawPie(myPen1, R, Angle1, Angle2)
                myPen1.Dispose()
            End If
        End If
    End Sub

    Public Sub DrawPie(ByVal g As Graphics, ByVal R As RectangleF, ByVal Angle1 As Single, ByVal Angle2 As Single)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()
            If myPen2 IsNot Nothing Then
                g.DrawPie(myPen2, R.X, R.Y, R.Width, R.Height, Angle1, Angle2)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawPie(myPen1, R.X, R.Y, R.Width, R.Height, Angle1, Angle2)
                myPen1.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A single segment with both pens; with a compound pen the strips run parallel to the segment.
    ''' </summary>
    Public Sub DrawLine(ByVal g As Graphics, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()
            If myPen2 IsNot Nothing Then
                g.DrawLine(myPen2, x1, y1, x2, y2)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawLine(myPen1, x1, y1, x2, y2)
                myPen1.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arc of R from StartAngle over SweepAngle. It switches the caller's Graphics to anti-aliasing
    ''' and leaves it set after returning.
    ''' </summary>
    Public Sub DrawArc(ByVal g As Graphics, ByVal R As Rectangle, ByVal StartAngle As Single, ByVal SweepAngle As Single)
        If Me.IsBord Then
            Dim myPen1 As Pen = GetPen1()
            Dim myPen2 As Pen = GetPen2()

            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If myPen2 IsNot Nothing Then
                g.DrawArc(myPen2, R, StartAngle, SweepAngle)
                myPen2.Dispose()
            End If
            If myPen1 IsNot Nothing Then
                g.DrawArc(myPen1, R, StartAngle, SweepAngle)
                myPen1.Dispose()
            End If
        End If
    End Sub
#End Region


#Region "METHODES POUR LA LECTURE / ECRITURE EN XML"
    ''' <summary>
    ''' Shortcut with no argument prefix.
    ''' </summary>
    Public Shared Function GetBordFromOption(ByVal Op As SELRAZO.Config.MyOption, ByVal Defaut As MyBordReseau) As MyBordReseau
        Return MyBordReseau.GetBordFromOption(Op, "", Defaut)
    End Function

    ''' <summary>
    ''' Builds a border from option arguments whose keys are Prefix plus names such as WIDTH1 or
    ''' COLOR1. If a NOM argument names a stored border that opens, that border is returned as is.
    ''' Otherwise Defaut itself, not a copy, is updated in place and returned, and each argument
    ''' falls back to its current value.
    ''' </summary>
    Public Shared Function GetBordFromOption(ByVal Op As SELRAZO.Config.MyOption, ByVal Prefix As String, ByVal Defaut As MyBordReseau) As MyBordReseau
        If HasNom(Op, Prefix) = True Then
            Dim Pref As String = Prefix
            ' The NOM lookup strips a leading BORD from the prefix: HasNom tests Prefix & "NOM",
            ' while ArgExist and GetNom use the shorter key, so "BORDFOND" gives "FONDNOM".
            If Pref.StartsWith("BORD") Then
                Pref = Pref.Substring(4)
            End If
            If Op.Args.ArgExist(Pref & "NOM") Then
                Dim B As MyBordReseau = GetNom(Op, Pref)
                If B IsNot Nothing Then
                    Return B
                End If
            End If
        End If


        Dim Bord As MyBordReseau = Defaut

        '        On remplit les propriétés de la bordure en partant en premier lieu de la bordure par défaut.
        If Op.Args(Prefix & "TYPE").IsInit Then
            Try
                Bord.mType = CType(System.Enum.Parse(GetType(SELRAZO.Config.IBord.TypeBordure), Op.Args(Prefix & "TYPE").Texte, False), SELRAZO.Config.IBord.TypeBordure)
            Catch ex As Exception
                'C'est qu'il y a sans doute une erreur de syntaxe
                Bord.mType = SELRAZO.Config.IBord.TypeBordure.simple
            End Try
        End If

        '        On crée la bordure avec les options fournies.
        Bord.DWidth1 = Op.Args(Prefix & "WIDTH1").GetInteger(Bord.DWidth1)
        ' Widths and spacings go through GetInteger, so only whole values are taken from the
        ' arguments.
        Bord.DWidth2 = Op.Args(Prefix & "WIDTH2").GetInteger(Bord.DWidth2)
        Bord.Color1 = Op.Args(Prefix & "COLOR1").GetColor(Bord.Color1)
        Bord.Color2 = Op.Args(Prefix & "COLOR2").GetColor(Bord.Color2)
        Bord.Espace1 = Op.Args(Prefix & "ESPACE1").GetInteger(Bord.Espace1)
        Bord.Espace2 = Op.Args(Prefix & "ESPACE2").GetInteger(Bord.Espace2)
        Bord.EspaceDot = Op.Args(Prefix & "ESPACEDOT").GetInteger(Bord.EspaceDot)
        Dim P As String = Prefix
        If P.EndsWith("BORD") Then
            P = P.Substring(0, P.Length - 4)
        End If
        ' ISBORD is a presence flag keyed by the prefix without a trailing BORD, as in
        ' GetSyntaxeCOUCHEMSH. Absent means False, even if Defaut was True.
        Bord.IsBord = Op.Args(P & "ISBORD").IsInit
        Bord.Opacite = Op.Args(Prefix & "OPACITE").GetInteger(Bord.Opacite)
        Bord.LongueurDot = Op.Args(Prefix & "LONGDOT").GetInteger(Bord.LongueurDot)

        Return Bord
    End Function

    Public Shared Function HasNom(ByVal Op As SELRAZO.Config.MyOption) As Boolean
        Return HasNom(Op, "")
    End Function

    ''' <summary>
    ''' True when the NOM argument under Prefix was given, whatever its value.
    ''' </summary>
    Public Shared Function HasNom(ByVal Op As SELRAZO.Config.MyOption, ByVal Prefix As String) As Boolean
        If Op.Args(Prefix & "NOM").IsInit Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function GetNom(ByVal Op As SELRAZO.Config.MyOption) As MyBordReseau
        Return GetNom(Op, "")
    End Function


    ''' <summary>
    ''' Opens the border named by the NOM argument; an empty or unknown name goes through the
    ''' fallbacks of Open.
    ''' </summary>
    Public Shared Function GetNom(ByVal Op As SELRAZO.Config.MyOption, ByVal Prefix As String) As MyBordReseau
        Dim Nom As String = Op.Args(Prefix & "NOM").GetString("")
        ' Si le bord existe dans le fichier on le crée.
        Return Open(Nom)
    End Function

#Region "METHODES POUR LA GESTION DE LA LISTE DES BORDURES ENREGISTRES"

#Region "GET XML ASSEMBLY"
    ''' <summary>
    ''' Reads every Bord element of the embedded list resource into a new list. Each entry starts
    ''' blank with New(False), so only the XML content and the field defaults apply. The stream is
    ''' closed once XPathDocument has loaded it.
    ''' </summary>
    Public Shared Function GetXMLAssembly() As List(Of MyBordReseau)
        Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim myIO As Stream = myAssembly.GetManifestResourceStream("SELRAZO.Utilities.Bords.Liste.xml")

        Dim myXPathDoc As XPathDocument = New XPathDocument(myIO)
        myIO.Close()
        Dim Xpn As XPathNavigator = myXPathDoc.CreateNavigator
        Dim MyIt As XPathNodeIterator = Xpn.Select("Bords/Bord")


        'On remet à zéro la liste des bords
        Dim liste As List(Of MyBordReseau) = New List(Of MyBordReseau)
        While MyIt.MoveNext

            Dim B As MyBordReseau = New MyBordReseau(False)
            B.SetXMLAll(MyIt)
            liste.Add(B)
        End While

        Return liste

    End Function

    ''' <summary>
    ''' Writes the borders flagged in ListeAssembly into one list file, as a Bords root holding each
    ''' border's GetXMLAll output; ListeObjet and ListeAssembly must be filled and aligned by index
    ''' first. The whole text is built in memory and written at once, replacing any existing file.
    ''' </summary>
    Public Shared Sub CreateAssemblyFile()
        Dim Chemin As String = Config.Fonctions.RenvoiFichier("COULEURS.Bords.Liste.xml")
        Dim sw As StringBuilder = New StringBuilder

        sw.Append("<?xml version='1.0' encoding='UTF-8'?>")
        sw.Append(vbNewLine)
        sw.Append(vbNewLine)

        Dim Niveau As Integer = 0
        Dim fs As FileStream = New FileStream(Chemin, FileMode.Create)


        Dim Sw2 As StreamWriter = New StreamWriter(fs)

        MyXML.SetBaliseOuvre(sw, Niveau, "Bords")

        For i As Integer = 0 To Liste.Count - 1
            If ListeAssembly.Item(i) Then
                sw.Append(ListeObjet.Item(i).GetXMLAll(Niveau + 1))
            End If
        Next

        MyXML.SetBaliseFerme(sw, Niveau, "Bords")
        Sw2.Write(sw)

        Sw2.Close()
        fs.Close()

    End Sub

    ''' <summary>
    ''' Full XML of this border with its Nom attribute, indented by niveau tabs. Defaults are left
    ''' out: Opacite when 100, DWidth1 when 1, and for type simple everything but IsBord and Color1,
    ''' Type included. SetXMLAll on a New(False) object then gives the field defaults for what was
    ''' omitted.
    ''' </summary>
    Public Function GetXMLAll(ByVal niveau As Integer) As String
        Dim St As New StringBuilder
        Dim encadrement As String = ""
        For i As Integer = 1 To niveau
            encadrement &= vbTab
        Next
        St.Append(encadrement & "<Bord Nom=" & Chr(34) & Me.Nom & Chr(34) & ">" & vbNewLine)

        MyXML.SetBalise(St, niveau + 1, "IsBord", Me.IsBord.ToString)
        MyXML.SetBaliseColor(St, niveau + 1, "Color1", Me.Color1)

        If Me.Opacite <> 100 Then MyXML.SetBalise(St, niveau + 1, "Opacite", Me.Opacite.ToString)
        If Me.DWidth1 <> 1 Then MyXML.SetBalise(St, niveau + 1, "DWidth1", Me.DWidth1.ToString)

        If Me.Type <> IBord.TypeBordure.simple Then
            MyXML.SetBaliseColor(St, niveau + 1, "Color2", Me.Color2)
            MyXML.SetBalise(St, niveau + 1, "Tension", Me.Tension.ToString)
            MyXML.SetBalise(St, niveau + 1, "DWidth2", Me.DWidth2.ToString)
            MyXML.SetBalise(St, niveau + 1, "Espace1", Me.Espace1.ToString)
            MyXML.SetBalise(St, niveau + 1, "Espace2", Me.Espace2.ToString)
            MyXML.SetBalise(St, niveau + 1, "EspaceDot", Me.EspaceDot.ToString)
            MyXML.SetBalise(St, niveau + 1, "LongueurDot", Me.LongueurDot.ToString)
            MyXML.SetBalise(St, niveau + 1, "Pointille", Me.Pointille.ToString)
            MyXML.SetBalise(St, niveau + 1, "Type", Me.mType.ToString)
        End If
        MyXML.SetBaliseFerme(St, niveau, "Bord")

        Return St.ToString

    End Function

#End Region


#Region "SET XML ALL"

    ''' <summary>
    ''' Fills this border from the Bord element under It: Nom from the attribute when it is
    ''' non-empty, then each child element that is present. Absent elements keep the current values,
    ''' and a malformed value throws from Parse. Numbers are parsed with the current culture, the
    ''' same one ToString used to write them.
    ''' </summary>
    Public Sub SetXMLAll(ByVal It As XPathNodeIterator)

        Dim Res As String = It.Current.GetAttribute("Nom", "")
        If Res <> "" Then
            Me.Nom = Res
        End If

        Dim i As XPathNodeIterator = It.Current.Select("IsBord")
        If i.MoveNext Then
            Me.IsBord = Boolean.Parse(i.Current.Value)
        End If
        i = It.Current.Select("Color1")
        If i.MoveNext Then
            Me.Color1 = MyXML.GetColorFromXML(i)
        End If

        i = It.Current.Select("Color2")
        If i.MoveNext Then
            Me.Color2 = MyXML.GetColorFromXML(i)
        End If

        i = It.Current.Select("Opacite")
        If i.MoveNext Then
            Me.Opacite = Integer.Parse(i.Current.Value)
        End If

        i = It.Current.Select("Tension")
        If i.MoveNext Then
            Me.Tension = Integer.Parse(i.Current.Value)
        End If

        i = It.Current.Select("DWidth1")
        If i.MoveNext Then
            Me.DWidth1 = Single.Parse(i.Current.Value)
        End If

        i = It.Current.Select("DWidth2")
        If i.MoveNext Then
            Me.DWidth2 = Single.Parse(i.Current.Value)
        End If

        i = It.Current.Select("Espace1")
        If i.MoveNext Then
            Me.Espace1 = Single.Parse(i.Current.Value)
        End If

        i = It.Current.Select("Espace2")
        If i.MoveNext Then
            Me.Espace2 = Single.Parse(i.Current.Value)
        End If

        i = It.Current.Select("EspaceDot")
        If i.MoveNext Then
            Me.EspaceDot = Single.Parse(i.Current.Value)
        End If

        i = It.Current.Select("LongueurDot")
        If i.MoveNext Then
            Me.LongueurDot = Single.Parse(i.Current.Value)
        End If

        i = It.Current.Select("Pointille")
        If i.MoveNext Then
            Me.Pointille = CType(System.Enum.Parse(GetType(DashCap), i.Current.Value, True), DashCap)
        End If

        i = It.Current.Select("Type")
        If i.MoveNext Then
            Me.mType = CType(System.Enum.Parse(GetType(IBord.TypeBordure), i.Current.Value, True), IBord.TypeBordure)
        End If

    End Sub


#End Region

#End Region

#End Region

#Region "SET XML NAMED"
    ''' <summary>
    ''' Returns the name of the first stored border equal to B by value, or "" when none matches;
    ''' Egale ignores names.
    ''' </summary>
    Public Shared Function GetName(ByVal B As MyBordReseau) As String

        For i As Integer = 0 To ListeObjet.Count - 1
            If B.Egale(ListeObjet(i)) Then
                Return ListeObjet(i).Nom
            End If
        Next
        Return ""
    End Function


    ''' <summary>
    ''' True when Nom designates a stored border with exactly these values; a name that is set but
    ''' unknown gives False. If Nom is empty it adopts the name of the first equal stored border,
    ''' which changes Nom.
    ''' </summary>
    Public Function IsNamed() As Boolean
        If Me.Nom <> "" Then
            If NomExist(Me.Nom) Then
                Dim B As MyBordReseau = Open(Me.Nom)
                If B.Egale(Me) Then
                    Return True
                Else
                    'Erreur il faudrait renommer la forme
                    Return False
                End If
            End If
        Else
            Me.Nom = GetName(Me)
            If Me.Nom <> "" Then
                Return True
                ' me.Nom est changé
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Value equality over colours, widths, spacings, dash settings, opacity, tension, IsBord and
    ''' type. The name is not compared, and any other IClipBoardable type is unequal.
    ''' </summary>
    Public Function Egale(ByVal Ob As IClipBoardable) As Boolean Implements IClipBoardable.Egale
        If TypeOf (Ob) Is MyBordReseau Then
            Dim B As MyBordReseau = CType(Ob, MyBordReseau)
            If MyColor.Equals(Me.Color1, B.Color1) = False Then
                Return False
            End If
            If MyColor.Equals(Me.Color2, B.Color2) = False Then
                Return False
            End If
            If Me.DWidth1 <> B.DWidth1 Then
                Return False
            End If
            If Me.DWidth2 <> B.DWidth2 Then
                Return False
            End If
            If Me.Espace1 <> B.Espace1 Then
                Return False
            End If
            If Me.Espace2 <> B.Espace2 Then
                Return False
            End If
            If Me.EspaceDot <> B.EspaceDot Then
                Return False
            End If
            If Me.LongueurDot <> B.LongueurDot Then
                Return False
            End If
            If Me.Pointille <> B.Pointille Then
                Return False
            End If
            If Me.Opacite <> B.Opacite Then
                Return False
            End If
            If Me.Tension <> B.Tension Then
                Return False
            End If
            If Me.IsBord <> B.IsBord Then
                Return False
            End If
            If Me.mType <> B.mType Then
                Return False
            End If

            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Reads back what GetXML writes. A Nom attribute is a reference resolved through Open, copying
    ''' the stored values; an unknown name leaves this border unchanged. Without the attribute the
    ''' child elements are read as in SetXMLAll.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)

        Dim Res As String = It.Current.GetAttribute("Nom", "")
        If Res <> "" Then
            Dim B As MyBordReseau = Open(Res)
            If B IsNot Nothing Then
                Me.GetProprietesFromBord(B)
                Me.Nom = Res
            End If

        Else

            Dim i As XPathNodeIterator = It.Current.Select("IsBord")
            If i.MoveNext Then
                Me.IsBord = Boolean.Parse(i.Current.Value)
            End If
            i = It.Current.Select("Color1")
            If i.MoveNext Then
                Me.Color1 = MyXML.GetColorFromXML(i)
            End If

            i = It.Current.Select("Color2")
            If i.MoveNext Then
                Me.Color2 = MyXML.GetColorFromXML(i)
            End If

            i = It.Current.Select("Opacite")
            If i.MoveNext Then
                Me.Opacite = Integer.Parse(i.Current.Value)
            End If

            i = It.Current.Select("Tension")
            If i.MoveNext Then
                Me.Tension = Integer.Parse(i.Current.Value)
            End If

            i = It.Current.Select("DWidth1")
            If i.MoveNext Then
                Me.DWidth1 = Single.Parse(i.Current.Value)
            End If

            i = It.Current.Select("DWidth2")
            If i.MoveNext Then
                Me.DWidth2 = Single.Parse(i.Current.Value)
            End If

            i = It.Current.Select("Espace1")
            If i.MoveNext Then
                Me.Espace1 = Single.Parse(i.Current.Value)
            End If

            i = It.Current.Select("Espace2")
            If i.MoveNext Then
                Me.Espace2 = Single.Parse(i.Current.Value)
            End If

            i = It.Current.Select("EspaceDot")
            If i.MoveNext Then
                Me.EspaceDot = Single.Parse(i.Current.Value)
            End If

            i = It.Current.Select("LongueurDot")
            If i.MoveNext Then
                Me.LongueurDot = Single.Parse(i.Current.Value)
            End If

            i = It.Current.Select("Pointille")
            If i.MoveNext Then
                Me.Pointille = CType(System.Enum.Parse(GetType(DashCap), i.Current.Value, True), DashCap)
            End If

            i = It.Current.Select("Type")
            If i.MoveNext Then
                Me.mType = CType(System.Enum.Parse(GetType(IBord.TypeBordure), i.Current.Value, True), IBord.TypeBordure)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Sets the name, then applies each Root/Bord element in turn; with Root "" the path is
    ''' "/Bord", the document element. A Nom attribute inside may replace the name set here.
    ''' </summary>
    Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)

        Me.Nom = Nom


        Dim nav As XPathNavigator = xPathDoc.CreateNavigator

        Dim i As XPathNodeIterator = nav.Select(Root & "/Bord")
        While i.MoveNext
            Me.SetXML(i)
        End While
    End Sub

    ''' <summary>
    ''' Reference form used when the border matches a stored one: a single self-closing Bord element
    ''' carrying only the name.
    ''' </summary>
    Private Function GetXMLNamed(ByVal niveau As Integer) As String
        Dim Str As String = ""
        Dim encadrement As String = ""
        For i As Integer = 1 To niveau
            encadrement &= vbTab
        Next
        Str &= encadrement & "<Bord Nom=" & Chr(34) & Me.Nom & Chr(34) & "/>" & vbNewLine

        Return Str
    End Function

    ''' <summary>
    ''' Returns the border as XML, optionally preceded by an XML declaration for a standalone file.
    ''' Without the header, a border matching a stored one is written as a reference only, and the
    ''' IsNamed call may set Nom. With the header the full elements are always written, with no Nom
    ''' attribute.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim St As New StringBuilder
        Dim encadrement As String = ""
        For i As Integer = 1 To niveau
            encadrement &= vbTab
        Next
        If IsHeader = True Then
            St.Append("<?xml version='1.0' encoding='UTF-8'?>")
            St.Append(vbNewLine)
            St.Append(vbNewLine)
        End If
        If IsHeader = False And Me.IsNamed = True Then
            'Il faudra ensuite regarder le nom
            Return GetXMLNamed(niveau)
        End If

        MyXML.SetBaliseOuvre(St, niveau, "Bord")

        MyXML.SetBalise(St, niveau + 1, "IsBord", Me.IsBord.ToString)
        MyXML.SetBaliseColor(St, niveau + 1, "Color1", Me.Color1)

        If Me.Opacite <> 100 Then MyXML.SetBalise(St, niveau + 1, "Opacite", Me.Opacite.ToString)
        If Me.DWidth1 <> 1 Then MyXML.SetBalise(St, niveau + 1, "DWidth1", Me.DWidth1.ToString)

        If Me.Type <> IBord.TypeBordure.simple Then
            MyXML.SetBaliseColor(St, niveau + 1, "Color2", Me.Color2)
            MyXML.SetBalise(St, niveau + 1, "Tension", Me.Tension.ToString)
            MyXML.SetBalise(St, niveau + 1, "DWidth2", Me.DWidth2.ToString)
            MyXML.SetBalise(St, niveau + 1, "Espace1", Me.Espace1.ToString)
            MyXML.SetBalise(St, niveau + 1, "Espace2", Me.Espace2.ToString)
            MyXML.SetBalise(St, niveau + 1, "EspaceDot", Me.EspaceDot.ToString)
            MyXML.SetBalise(St, niveau + 1, "LongueurDot", Me.LongueurDot.ToString)
            MyXML.SetBalise(St, niveau + 1, "Pointille", Me.Pointille.ToString)
            MyXML.SetBalise(St, niveau + 1, "Type", Me.mType.ToString)
        End If
        MyXML.SetBaliseFerme(St, niveau, "Bord")

        Return St.ToString

    End Function

    ''' <summary>
    ''' Writes this border as a standalone XML file for the given name and replaces any file already
    ''' there. It then sets Nom and calls GetListe(True), the same call Delete makes after removing
    ''' a file.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)

        Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Bord." & Nom, "")
        Path = Path & ".xml"
        Dim fs As FileStream = New FileStream(Path, FileMode.Create)

        Dim Sw As StreamWriter = New StreamWriter(fs)

        Sw.Write(Me.GetXML(True, 0))
        Sw.Close()

        fs.Close()
        Me.Nom = Nom
        GetListe(True)

    End Sub

    ''' <summary>
    ''' Returns Nothing for a missing file or when applying the values fails. A document that does
    ''' not parse still raises from the XPathDocument constructor, after the file is closed.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyBordReseau
        ' Starts blank, so absent elements keep the field defaults and not the Defaut border.
        Dim B As New MyBordReseau(False)
        If File.Exists(Path) Then


            Dim fs As FileStream = New FileStream(Path, FileMode.Open)


            Dim Settings As New XmlReaderSettings()
            ' DTDs are skipped and no resolver is set, so the reader fetches no external content.
            Settings.DtdProcessing = DtdProcessing.Ignore
            Settings.XmlResolver = Nothing
            Dim xPathDoc As XPathDocument
            Try
                xPathDoc = New XPathDocument(XmlReader.Create(fs, Settings))
            Catch ex As Exception
                fs.Close()
                Throw
            End Try

            Try
                ' Root "" selects the Bord document element.
                B.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
                'Impossible de lire
                fs.Close()
                Return Nothing
            End Try
            fs.Close()
            Return B
        Else
            'Impossible de lire. On renvoie Nothing
            Return Nothing
        End If

    End Function

#End Region

#Region "METHODES POUR L'ENSEMBLE DES BORDURES"
    '    Ici on écrit toutes les méthodes de base pour gérer
    '    les bordures depuis n'importe quel module : ouvrir, lister, supprimer ou ajouter, etc ...
    '    C'est notamment ici, que l'on peut donc garder une liste
    Private Shared ListeObjet As List(Of MyBordReseau)
    Private Shared ListeAssembly As MyBooleanArray


    ''' <summary>
    ''' Byte-block loader. Any exception from GetFromBytes, such as an index past the end of B,
    ''' becomes Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyBordReseau


        ' The object created here is replaced by the result of GetFromBytes.
        Dim Bo As MyBordReseau = New MyBordReseau
        Try
            Bo = GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return Bo
    End Function


    ''' <summary>
    ''' With IsAssembly True the border is loaded from the embedded resource named after Nom,
    ''' otherwise from the user file for Nom. A missing or unreadable user file yields a fresh
    ''' New("Defaut") border, not Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String, ByVal IsAssembly As Boolean) As MyBordReseau
        If IsAssembly = True Then

            Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()

            Dim myB As MyBordReseau
            ' The Using block disposes the resource stream once the border has been read.
            Using myIO As Stream = myAssembly.GetManifestResourceStream("SELRAZO.Utilities.Bord." & Nom & ".xml")
                myB = Open(myIO, Nom)
            End Using
            myB.Nom = Nom
            Return myB

        Else

            Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Bord." & Nom, "")
            Path = Path & ".xml"
            Dim myB As MyBordReseau = OpenPath(Path, Nom)
            If Not myB Is Nothing Then
                myB.Nom = Nom
                Return myB
            End If
            Return New MyBordReseau("Defaut")
        End If

    End Function

    ''' <summary>
    ''' Looks first in ListeObjet, case-insensitively, and returns the cached instance itself, so a
    ''' caller that changes it changes the shared entry; the constructors avoid this by copying
    ''' through GetProprietesFromBord. Otherwise the name list decides whether the border is built
    ''' in before it is loaded.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyBordReseau


        'Ici, on recherche d'abord dans la liste chargée en mémoire (qui en soi devrait contenir tout.
        'ListeObjet doit avoir été chargé auparavant
        If ListeObjet IsNot Nothing Then
            For i As Integer = 0 To ListeObjet.Count - 1
                If ListeObjet.Item(i).Nom.ToUpper = Nom.ToUpper Then
                    Return ListeObjet.Item(i)
                End If
            Next
        End If

        Dim IsTrue As Boolean = IsAssemblyListe(Nom)
        Return Open(Nom, IsTrue)

    End Function

    ''' <summary>
    ''' An XML syntax error propagates from XPathDocument, while a failure applying the values
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As IO.Stream, ByVal Nom As String) As MyBordReseau
        Dim MyXPathDoc As XPathDocument = New XPathDocument(IOStream)

        Dim B As MyBordReseau = New MyBordReseau(False)
        Try
            B.SetXML(MyXPathDoc, "", Nom)
        Catch ex As Exception
            Return Nothing
        End Try
        Return B
    End Function


    ''' <summary>
    ''' Case-insensitive search of the name list, an ArrayList of strings from GetListe(False).
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        Dim List As ArrayList = GetListe(False)

        For i As Integer = 0 To List.Count - 1
            If Nom.ToUpper = CType(List(i), String).ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only user files are deleted, after which GetListe(True) is called; built-in borders and
    ''' unknown names return False.
    ''' </summary>
    Public Shared Function Delete(ByVal Nom As String) As Boolean
        'On est obligé de vérifier que le fichier n'est pas un fichier interne à Cynorel.
        'Normalement il ne peut pas être supprimé
        If IsAssembly(Nom) = True Then
            Return False
        ElseIf IsUserFile(Nom) = True Then
            Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Bord." & Nom, "")
            Path = Path & ".xml"
            System.IO.File.Delete(Path)
            GetListe(True)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True when the COULEURS library is configured, its folder exists, and it holds a
    ''' Bord.&lt;Nom&gt;.xml file (compared case-insensitively) that opens as a border.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = True Then
            If Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) = True Then
                Dim di As DirectoryInfo = New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim fi As FileInfo() = di.GetFiles("*.xml")
                Dim f As FileInfo
                If fi.Length > 0 Then
                    For Each f In fi
                        ' For "Bord.Rouge.xml" the name without its extension is "Bord.Rouge", and
                        ' dropping the five-character prefix below leaves "Rouge".
                        Dim NomBord As String = f.Name.Substring(0, f.Name.LastIndexOf("."))
                        If NomBord.ToUpper.StartsWith("BORD.") Then
                            NomBord = NomBord.Substring(5)
                            If NomBord.ToUpper = Nom.ToUpper Then
                                Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Bord." & Nom, "")
                                Path = Path & ".xml"
                                Dim myB As MyBordReseau = OpenPath(Path, Nom)
                                If Not myB Is Nothing Then
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If

            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Strips the four-character extension from each resource name and compares case-insensitively.
    ''' Only resources named SELRAZO.Utilities.Bord.&lt;Nom&gt;.xml count; the list file under
    ''' Bords. does not match.
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean

        Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim Noms() As String = myAssembly.GetManifestResourceNames
        Dim St As String
        For Each St In Noms
            Dim NomTest As String = St.Remove(St.Length - 4, 4)
            If NomTest.ToUpper = "SELRAZO.UTILITIES.BORD." & Nom.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Relies on the name list and ListeAssembly sharing indexes: the flag at the matching name's
    ''' index says whether that border is built in. Unknown names count as not built in.
    ''' </summary>
    Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean

        Dim List As ArrayList = GetListe(False)

        For i As Integer = 0 To List.Count - 1
            If Nom.ToUpper = CType(List(i), String).ToUpper Then
                Return ListeAssembly.Item(i)
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the manifest resource name of a built-in border, using the casing stored in the
    ''' list, or "" for user or unknown names.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String

        Dim List As ArrayList = GetListe(False)

        For i As Integer = 0 To List.Count - 1
            If ListeAssembly.Item(i) = True Then
                If Nom.ToUpper = CType(List(i), String).ToUpper Then
                    Return "SELRAZO.Utilities.Bord." & CType(List(i), String) & ".xml"
                End If
            End If
        Next
        Return ""
    End Function

#End Region

#Region "OBJET EN TANT QU'OUTIL GRAPHIQUE"


    ''' <summary>
    ''' Copies T into B starting at Index; B must have room for Index + T.Length bytes.
    ''' </summary>
    Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
        For i As Integer = Index To Index + T.Length - 1
            B(i) = T(i - Index)
        Next
    End Sub

    ''' <summary>
    ''' Decodes a border from fixed offsets after Index. The byte at 30 goes through
    ''' MyConvert.GetBool; when its first flag is True the second gives IsBord and the rest is read:
    ''' RGB bytes at 80 to 85, six Int16 lengths at 86 to 97 in machine byte order, the dash cap at
    ''' 98 and the type at 99. B needs at least Index + 100 bytes. When the first flag is False the
    ''' Defaut border loaded by New() is returned.
    ''' </summary>
    Public Shared Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyBordReseau
        Dim myBorde As MyBordReseau = New MyBordReseau
        Dim Bo() As Boolean = MyConvert.GetBool(B(Index + 30))
        If Bo(0) Then
            myBorde.IsBord = Bo(1)
            myBorde.Color1 = Color.FromArgb(CType(B(Index + 80), Integer), CType(B(Index + 81), Integer), CType(B(Index + 82), Integer))
            myBorde.Color2 = Color.FromArgb(CType(B(Index + 83), Integer), CType(B(Index + 84), Integer), CType(B(Index + 85), Integer))
            myBorde.DWidth1 = BitConverter.ToInt16(B, Index + 86)
            myBorde.DWidth2 = BitConverter.ToInt16(B, Index + 88)
            myBorde.Espace1 = BitConverter.ToInt16(B, Index + 90)
            myBorde.Espace2 = BitConverter.ToInt16(B, Index + 92)
            myBorde.EspaceDot = BitConverter.ToInt16(B, Index + 94)
            myBorde.LongueurDot = BitConverter.ToInt16(B, Index + 96)
            ' Opacite and Tension are not in the layout, so they keep the Defaut values.
            myBorde.Pointille = CType(B(Index + 98), DashCap)
            myBorde.mType = CType(B(Index + 99), IBord.TypeBordure)
        End If

        Return myBorde
    End Function

#End Region

#Region "PROPRIETES"

    ''' <summary>
    ''' Copies every value and the name. New(False) skips reading the Defaut border, whose values
    ''' would be overwritten anyway.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone, IClipBoardable.Clone
        Dim B As MyBordReseau = New MyBordReseau(False)
        B.Nom = Me.Nom
        B.mType = Me.mType
        B.DWidth1 = Me.DWidth1
        B.DWidth2 = Me.DWidth2
        B.Espace1 = Me.Espace1
        B.Espace2 = Me.Espace2
        B.EspaceDot = Me.EspaceDot
        B.LongueurDot = Me.LongueurDot
        B.Pointille = Me.Pointille
        B.Color1 = Me.Color1
        B.Color2 = Me.Color2
        B.Tension = Me.Tension
        B.Opacite = Me.Opacite
        B.IsBord = Me.IsBord

        Return B
    End Function


    Public Function CloneSansPositions(ByVal Ob As Object) As Object Implements IClipBoardable.CloneSansPositions
        Return Nothing
    End Function

    ''' <summary>
    ''' New() first loads the Defaut border, then MySerialiseur.SetValues writes the serialized
    ''' values over it.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        Dim Me2 As Object = Me
        MySerialiseur.SetValues(Me2, info)
    End Sub

    ''' <summary>
    ''' Serialization is delegated to MySerialiseur.GetValues, paired with the constructor above.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

    Public Property Color1() As Color Implements IBord.Color1
        Get
            Return Me.mColor1
        End Get
        Set(ByVal value As Color)
            Me.mColor1 = value
        End Set
    End Property

    Public Property Color2() As Color Implements IBord.Color2
        Get
            Return Me.mColor2
        End Get
        Set(ByVal value As Color)
            Me.mColor2 = value
        End Set
    End Property

    Public Property DWidth1() As Single Implements IBord.DWidth1
        Get
            Return Me.mDWidth1
        End Get
        Set(ByVal value As Single)
            Me.mDWidth1 = value
        End Set
    End Property

    Public Property DWidth2() As Single Implements IBord.DWidth2
        Get
            Return Me.mDWidth2
        End Get
        Set(ByVal value As Single)
            Me.mDWidth2 = value
        End Set
    End Property

    Public Property Espace1() As Single Implements IBord.Espace1
        Get
            Return Me.mEspace1
        End Get
        Set(ByVal value As Single)
            Me.mEspace1 = value
        End Set
    End Property

    Public Property Espace2() As Single Implements IBord.Espace2
        Get
            Return Me.mEspace2
        End Get
        Set(ByVal value As Single)
            Me.mEspace2 = value
        End Set
    End Property

    Public Property EspaceDot() As Single Implements IBord.EspaceDot
        Get
            Return Me.mEspaceDot
        End Get
        Set(ByVal value As Single)
            Me.mEspaceDot = value
        End Set
    End Property

    ''' <summary>
    ''' Every drawing method reads this flag before creating any pen.
    ''' </summary>
    Public Property IsBord() As Boolean Implements IBord.IsBord
        Get
            Return Me.mIsBord
        End Get
        Set(ByVal value As Boolean)
            Me.mIsBord = value
        End Set
    End Property

    Public Property LongueurDot() As Single Implements IBord.LongueurDot
        Get
            Return Me.mLongueurDot
        End Get
        Set(ByVal value As Single)
            Me.mLongueurDot = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to MyColor.OpacityColor as a Short when pens are made, so the value must fit that
    ''' type.
    ''' </summary>
    Public Property Opacite() As Integer Implements IBord.Opacite
        Get
            Return Me.mOpacite
        End Get
        Set(ByVal value As Integer)
            Me.mOpacite = value
        End Set
    End Property

    Public Property Pointille() As DashCap Implements IBord.Pointille
        Get
            Return Me.mPointille
        End Get
        Set(ByVal value As DashCap)
            Me.mPointille = value
        End Set
    End Property

    Public Property Tension() As Integer Implements IBord.Tension
        Get
            Return Me.mTension
        End Get
        Set(ByVal value As Integer)
            Me.mTension = value
        End Set
    End Property


    ''' <summary>
    ''' Wraps the same field as mType, which most of this class reads directly; GetXML and GetXMLAll
    ''' compare through this property.
    ''' </summary>
    Public Property Type() As IBord.TypeBordure Implements IBord.Type
        Get
            Return Me.mType
        End Get
        Set(ByVal value As IBord.TypeBordure)
            Me.mType = value
        End Set
    End Property

#End Region

End Class
End Namespace
