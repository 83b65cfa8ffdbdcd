Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Selrazo.carte.Base
Imports Selrazo.Config

Namespace Outils
<Serializable()> _
Partial Public Class MyOutilMiseEnPage
    Inherits MyOutilFactory
    Implements Interfaces.ICarteItem

    ''' <summary>
    ''' A new mise en page tool of the CarteItem group.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.MiseEnPage
        Label = "Mise en page"
        FichierIcon = "MiseEnPage.mis"
        Groupe = Declarations.GroupeOutil.CarteItem
    End Sub

    ''' <summary>
    ''' The page dialog: image size (X, Y), map frame (XC, YC, WC, HC) and window adjustment; kept on
    ''' OK, once the dialog has checked them.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        Dim F As New Formes.MiseEnPage
        If mSize.Width > 0 Then
            F.X.Text = mSize.Width.ToString
            F.Y.Text = mSize.Height.ToString
            F.XC.Text = mRectCarte.X.ToString
            F.YC.Text = mRectCarte.Y.ToString
            F.WC.Text = mRectCarte.Width.ToString
            F.HC.Text = mRectCarte.Height.ToString
        End If
        F.Ajuster.Checked = IsAdjust
        If F.ShowDialog = DialogResult.OK Then
            mSize = New Size(CInt(F.X.Text.Replace(".", ",")), CInt(F.Y.Text.Replace(".", ",")))
            mRectCarte = New Rectangle(CInt(F.XC.Text.Replace(".", ",")), CInt(F.YC.Text.Replace(".", ",")), CInt(F.WC.Text.Replace(".", ",")), CInt(F.HC.Text.Replace(".", ",")))
            IsAdjust = F.Ajuster.Checked
            Label = "Mise en page" & vbCrLf & mSize.Width.ToString & " x " & mSize.Height.ToString
        End If
        F.Close()
    End Sub


    Private IOFond As String = ""
    Private mSize As Size
    Private mRectCarte As Rectangle
    Private IsAdjust As Boolean = False

    Private Function GetIOFond() As Interfaces.IDiscretisable
        Return CType(Me.Parent(IOFond), Interfaces.IDiscretisable)
    End Function

    ''' <summary>
    ''' Unlike GetSyntaxe, this neither checks nor sets IsCodeAlreadySent, so every call returns the
    ''' code again.
    ''' </summary>
    Public Function GenereSyntaxe() As String
        ' retourne la syntaxe de la mise en page

        If Me.IsValide Then
            Dim Code As String = ""
            Code = "Proc COUCHEMSH ;" & vbCrLf
            Code &= "  NoRedraw ;" & vbCrLf
            ' For example, mSize 800 x 600 and mRectCarte (10, 20, 500, 400) give "MiseEnPage
            ' ImageWidth = 800 ImageHeight = 600", then "CarteLeft = 10 CarteTop = 20", then
            ' "CarteWidth = 500 CarteHeight = 400", on three lines ended by " ;".
            Code &= "  MiseEnPage ImageWidth = " & mSize.Width.ToString & " ImageHeight = " & mSize.Height.ToString & " " & vbCrLf & _
                    " CarteLeft = " & mRectCarte.X.ToString & " CarteTop = " & mRectCarte.Y.ToString & " " & vbCrLf & _
                    " CarteWidth = " & mRectCarte.Width.ToString & " CarteHeight = " & mRectCarte.Height.ToString


            ' AJUSTERFENETRE must come before the " ;" that ends the statement.
            If IsAdjust Then
                Code &= " AJUSTERFENETRE"
            End If
            Code &= " ;" & vbCrLf & "Finproc ;" & vbCrLf & vbCrLf

            Return Code
        Else
            Return ""

        End If


    End Function

    Public Overrides Function HasSyntaxe() As Boolean
        ' retourne True si le code n'existe pas déjà
        ' et si les propriétés de l'objet sont correctement définies
        If IsValide() Then Return True
    End Function

    ''' <summary>
    ''' Only the sizes are checked, and all four must be strictly positive. No linked source is
    ''' needed here, although CatchException requires one.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean
        ' retourne true si les dimensions sont valides
        If (mRectCarte.Width > 0 And mRectCarte.Height > 0) AndAlso (mSize.Width > 0 And mSize.Height > 0) Then Return True
    End Function

    ''' <summary>
    ''' The checks run source first, then the map rectangle, then the frame size, and the first
    ''' failure is the one reported.
    ''' </summary>
    Public Overrides Sub CatchException()

        ' déclenche une exception si le carte n'existe pas
        ' ou si ses propriétés ne sont pas valides

        If Not Parent.CleExiste(IOFond) Then
            Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)
        End If

        If Not (mRectCarte.Width > 0 And mRectCarte.Height > 0) Then
            Throw New MyTransformerException("Les dimensions de la carte doivent être positives", Me)
        End If

        If Not (mSize.Width > 0 And mSize.Height > 0) Then
            Throw New MyTransformerException("Les dimensions du cadre doivent être positives", Me)
        End If
    End Sub

#Region " Implémente IXMLizable"

    ''' <summary>
    ''' Field initializers have already run, so a field that is missing or cannot be converted keeps
    ''' its initial value (IsAdjust False), and the error is dropped.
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
    ''' <summary>
    ''' The clone keeps the same IOFond, Cle, Parent and sent flag as the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Cloned As New MyOutilMiseEnPage

        Cloned.IOFond = IOFond
        Cloned.mSize = Me.mSize
        Cloned.mRectCarte = Me.mRectCarte
        Cloned.IsAdjust = Me.IsAdjust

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

    ''' <summary>
    ''' The layout never accepts incoming links.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' At most one IDiscretisable is accepted, matched by type. With Affecte False this only asks.
    ''' Other types fall through and return False.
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

    ''' <summary>
    ''' IOFond is cleared for any discretisable tool, without checking that it still resolves.
    ''' </summary>
    Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.RemoveLienIn(IO)
            IOFond = ""
        End If

    End Sub

    Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.RemoveLienOut(IO)
            IOFond = ""
        End If

    End Sub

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

    Public Overrides Function GetSyntaxe() As String Implements Interfaces.ICarteItem.GetSyntaxe
        ' retourne le code couche du cadre si il est valide 
        ' et il n'existait pas déja
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            ' The flag is set before generating, so the layout is emitted once until the flag is
            ' cleared.
            IsCodeAlreadySent = True
            Return Me.GenereSyntaxe
        End If
        Return ""
    End Function
#End Region

End Class
End Namespace
