Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Selrazo.Carte.Base
Imports Selrazo.Config

Namespace Outils

<Serializable()> _
Partial Public Class MyOutilImage
    Inherits MyOutilFactory
    Implements Interfaces.ICarteItem

    ''' <summary>
    ''' A new image tool of the CarteItem group.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.Image
        Label = "Image"
        FichierIcon = "Image.mis"
        Groupe = Declarations.GroupeOutil.CarteItem
    End Sub

    ''' <summary>
    ''' The image dialog: the file (kept as library and name when its folder is a library), its
    ''' frame on the map, its opacity and transparent colour; kept on OK.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        Dim F As New Formes.Images
        If mFicOut <> "" Then F.Path.Text = If(mLibOut <> "", Config.Fonctions.RenvoiFichier(mLibOut & "." & mFicOut, "", False), mFicOut)
        F.LGR.Value = PosCarte.X
        F.TGR.Value = PosCarte.Y
        F.WGR.Value = Size.Width
        F.HGR.Value = Size.Height
        F.Opac.Value = OpaciteImage
        F.IsTransparent.Checked = IsTransparent
        F.PTrans.BackColor = ColorTransparent
        If F.ShowDialog = DialogResult.OK AndAlso F.Path.Text <> "" Then
            Dim Dossier As String = IO.Path.GetDirectoryName(F.Path.Text)
            If Déclarations.CONFIG.GENERAL.mLibs.PathExist(Dossier) Then
                mLibOut = Déclarations.CONFIG.GENERAL.mLibs.Nom(Dossier)
                mFicOut = IO.Path.GetFileName(F.Path.Text)
            Else
                mLibOut = ""
                mFicOut = F.Path.Text
            End If
            PosCarte = New Point(CInt(F.LGR.Value), CInt(F.TGR.Value))
            Size = New Size(CInt(F.WGR.Value), CInt(F.HGR.Value))
            OpaciteImage = CInt(F.Opac.Value)
            IsTransparent = F.IsTransparent.Checked
            ColorTransparent = F.PTrans.BackColor
            Label = IO.Path.GetFileName(F.Path.Text)
        End If
        F.Close()
    End Sub


    Private IOFond As String = ""
    Private IOPosition As String = ""
    Private mLibOut As String = ""
    Private mFicOut As String = ""
    Friend PosCarte As Point
    Friend Size As Size
    Private IsTransparent As Boolean
    Private ColorTransparent As Color
    Private OpaciteImage As Integer = 100

    ''' <summary>
    ''' retourne les dimensions et la position du rectangle
    ''' </summary>
    Public Shadows Property Bounds() As System.Drawing.Rectangle
        Get
            Return MyBase.Bounds
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            MyBase.Bounds = Value
        End Set
    End Property

    Private Function GetIOFond() As Interfaces.IDiscretisable
        Return CType(Me.Parent(IOFond), Interfaces.IDiscretisable)
    End Function

    Private Function GetIOPosition() As Interfaces.IPositionnable
        Return CType(Me.Parent(IOPosition), Interfaces.IPositionnable)
    End Function

    Private Function GetIOout(ByVal Cle As String) As Interfaces.ISelectionnable
        Return CType(Me.Parent(Cle), Interfaces.ISelectionnable)
    End Function

    Public Overrides Function HasSyntaxe() As Boolean
        ' retourne True si le code n'existe pas déjà
        ' et si les propriétés de l'objet sont correctement définies
        If IsValide() Then Return True
    End Function

    ''' <summary>
    ''' Valid needs a source key present in Parent, a non-empty file path, and mLibOut among the
    ''' configured libraries. Falling off the end returns False.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean
        ' retourne true si la carte sor existe et si les propriétés sont valides
        If Parent.CleExiste(IOFond) AndAlso Me.mFicOut <> "" AndAlso Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) Then Return True
    End Function

    ''' <summary>
    ''' The checks run in the same order as IsValide, so the first failing condition is the one
    ''' reported.
    ''' </summary>
    Public Overrides Sub CatchException()

        If Not Parent.CleExiste(IOFond) Then
            Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)
        End If
        If Me.mFicOut = "" Then
            Throw New MyTransformerException("Les propriétés de l'objet ne sont pas correctement définies.", Me)
        End If
        If Not config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) Then
            Throw New MyTransformerException("La librairie " & mLibOut & " n'existe pas.", Me)
        End If
    End Sub

    Private Function GenereSyntaxeIMAGE() As String
        ' retourne la syntaxe d'un cadre
        ' méthode privée

        Dim Code As String = ""

        If Me.IsValide Then

            ' A linked positionable overrides PosCarte, and the value stays in the field, so Clone
            ' and serialization see it afterwards.
            If Parent.CleExiste(IOPosition) Then PosCarte = Me.GetIOPosition.PositionObjet

            'génération de ma lib éventuelle
            Dim mFic As String
            Dim MyFullLib As String
            Dim IsLibTemp As Boolean = False
            If Not Déclarations.CONFIG.GENERAL.Libs.NomExist(Me.mLibOut) Then
                ' la lib n'existe pas, je vais la créer
                Dim Chem As String = Me.mFicOut.Substring(0, Me.mFicOut.LastIndexOf("\"))
                mFic = Me.mFicOut.Substring((Me.mFicOut.LastIndexOf("\") + 1))
                IsLibTemp = True
                MyFullLib = "_TEMP1"
                Code = "Proc LIB ;" & vbCrLf
                Code &= "  Chem " & Chem & " ;" & vbCrLf
                Code &= "  Nom _TEMP1 ;" & vbCrLf
                Code &= "Finproc ;" & vbCrLf & vbCrLf
            Else
                MyFullLib = Me.mLibOut
                mFic = Me.mFicOut
            End If

            'génération de la proc principale 
            Code &= "Proc COUCHEMSH ;" & vbCrLf
            Code &= "  NoRedraw ;" & vbCrLf
            Code &= "  Image Fichier = '" & MyFullLib & "." & config.MyCodeFonctions.SetEchappement(mFic) & "'"
            ' For example, PosCarte (10, 20), Size 300 x 200 and opacity 80 give " X = 10 Y = 20
            ' Width = 300 Height = 200 Opacite = 80 ;".
            Code &= " X = " & Me.PosCarte.X.ToString
            Code &= " Y = " & Me.PosCarte.Y.ToString
            Code &= " Width = " & Me.Size.Width.ToString
            Code &= " Height = " & Me.Size.Height.ToString
            If IsTransparent Then
                ' The colour is written as the Name of the colour that
                ' MyColor.GetNearestNamedColor returns, not as RGB components.
                Code &= " IsTransparent ColorTransparent = " & MyColor.GetNearestNamedColor(ColorTransparent).Name
            End If
            ' Opacite closes the statement with " ;", so optional clauses such as the transparency
            ' one must be added before it.
            Code &= " Opacite = " & OpaciteImage.ToString & " ;" & vbCrLf

            Code &= "Finproc ;" & vbCrLf & vbCrLf

            ' suppression de la lib temporaire
            If IsLibTemp Then
                Code &= "Proc LIB ;" & vbCrLf
                Code &= "  Nom _TEMP1 ;" & vbCrLf
                Code &= "  Efface ;" & vbCrLf
                Code &= "Finproc ;" & vbCrLf & vbCrLf
            End If

            ' retourne le code
            Return Code
        End If
        ' Returns "" when the tool is not valid.
        Return CType(Code, String)
    End Function
#Region "Methodes Surchargées"
    ''' <summary>
    ''' With Affecte False this only asks, and nothing is stored. At most one positionable input is
    ''' accepted; any other group returns False.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        If IO.Groupe = GroupeOutil.Positionnable Then
            'Le programme ne peut être relié qu'à un seul objet positionnable
            If Not Parent.CleExiste(IOPosition) Then
                'Relie l'objet si la demande de connection provient d'une cycle de sauvegarde
                If Affecte Then
                    IOPosition = IO.Cle
                End If
                'Retourne True pour notifier que les objets sont reliés
                Return True
            Else
                'Pas de lien possible si un objet positionnable est déjà relié
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The source arrives as an outgoing link and is matched by interface type, not by Groupe.
    ''' Anything else falls through and returns False.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        If TypeOf IO Is Interfaces.IDiscretisable Then
            ' le carte ne peut être relié qu'à un seul objet discrétisable
            If Not Parent.CleExiste(IOFond) Then
                ' si la demande de connection provient d'une cycle de sauvegarde
                ' je relie l'objet
                If Affecte Then
                    IOFond = IO.Cle
                End If
                ' je retourne notifie que les objets sont reliés
                Return True
            Else
                ' je n'accepte pas la connexion si un objet est déjà relié
                Return False
            End If
        End If
    End Function

    Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.RemoveLienIn(IO)
        End If
        ' IOPosition is cleared only while it still resolves in Parent.
        If IO.Groupe = GroupeOutil.Positionnable Then
            If Parent.CleExiste(IOPosition) Then
                MyBase.RemoveLienIn(IO)
                IOPosition = ""
            End If
        End If
    End Sub

    Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.RemoveLienOut(IO)
            IOFond = ""
        End If
        If IO.Groupe = GroupeOutil.Positionnable Then
            If Parent.CleExiste(IOPosition) Then
                MyBase.RemoveLienOut(IO)
                IOPosition = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The flag is set before generating, so each tool emits its code once. Later calls return ""
    ''' until IsCodeAlreadySent is cleared, and Clone copies the flag.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String Implements Interfaces.ICarteItem.GetSyntaxe
        ' retourne le code couche du cadre si il est valide 
        ' et il n'existait pas déja
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return Me.GenereSyntaxeIMAGE()
        End If
        Return ""
    End Function

#End Region

#Region " Implémente IXMLizable"
    ''' <summary>
    ''' Field initializers have already run, so a field that is missing or cannot be converted keeps
    ''' its initial value (OpaciteImage 100, empty keys), and the error is dropped.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' routine de dé-sérialisation

        MyBase.New(info, context)
        Dim Ret As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(Me.GetType())
        For Each champ As System.Reflection.FieldInfo In Ret
            Try
                champ.SetValue(Me, info.GetValue(champ.Name, champ.FieldType))
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Fields are stored under their names, so the deserializing constructor must read the same
    ''' GetMembres list.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' routine de sérialisation
        MyBase.GetObjectData(info, context)

        Dim Ret As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(Me.GetType())
        For Each champ As System.Reflection.FieldInfo In Ret
            info.AddValue(champ.Name, champ.GetValue(Me))
        Next
    End Sub

#End Region

#Region "Methodes Surchargées"
    Public Overrides Function Clone() As Object
        Dim Cloned As New MyOutilImage

        ' The clone keeps the same link keys, Cle, Parent and sent flag as the original.
        Cloned.PosCarte = Me.PosCarte
        Cloned.Size = Me.Size
        Cloned.IOFond = IOFond
        Cloned.IOPosition = IOPosition
        Cloned.mFicOut = mFicOut
        Cloned.mLibOut = mLibOut
        Cloned.IsTransparent = IsTransparent
        Cloned.ColorTransparent = ColorTransparent
        Cloned.OpaciteImage = OpaciteImage

#Region "Core"
        Cloned.Oc = Me.Parent
        Cloned.Cle = Me.Cle
        Cloned.Fils = CType(Fils.Clone(), System.Collections.ArrayList)
        Cloned.Peres = CType(Peres.Clone(), System.Collections.ArrayList)
        Cloned.Label = Me.Label
        Cloned.DicoFond = CType(Me.DicoFond.Clone(), Projet.Dico.MyDicoFonds)
        Cloned.Position = Me.Position
        Cloned.TailleIcon = Me.TailleIcon
        Cloned.Opacite = Me.Opacite
        Cloned.Police = Me.Police
        Cloned.Groupe = Me.Groupe
        Cloned.IsCodeAlreadySent = Me.IsCodeAlreadySent
#End Region

        Return Cloned
    End Function
#End Region

End Class
End Namespace
