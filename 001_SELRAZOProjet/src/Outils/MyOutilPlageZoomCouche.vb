' Holds a zoom range for a layer legend and turns it into one line of script text. The range
' starts at 0 to 10000000 and is edited through a dialog. It is valid only while ZoomSup exceeds
' ZoomInf, and only a valid tool produces text. GetSyntaxe emits that text once, then uses
' IsCodeAlreadySent to return empty on later calls. Links are limited to outgoing ones toward
' IDiscretisable tools, and serialisation and Clone add the two bounds to the base tool's state.
Imports System.Runtime.Serialization
Imports SELRAZO.Config.Serialisation
Imports System.Reflection
Namespace Outils
''' <summary>
''' Définit la plage de zoom dans laquelle s'applique la legende d'une Couche
''' </summary>
<Serializable()> _
Public Class MyOutilPlageZoomCouche
    Inherits MyOutilFactory
    Implements Interfaces.ILegende

    Friend ZoomInf As Integer = 0
    Friend ZoomSup As Integer = 10000000

    Public Sub New()
        MyBase.new()
        Outil = Declarations.TypeOutil.PlageZoomCouche
        Groupe = Declarations.GroupeOutil.LegendeCouche
        Label = "Plage de zoom"
        FichierIcon = "Loupe.mis"
    End Sub

    Public Overrides Sub SetProprietes()
        ' The dialog values are rounded to Integer and stored only on OK. A cancelled dialog
        ' leaves both bounds as they were.
        Dim f As New Formes.PlageZoomCouche(Me)
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ZoomInf = CInt(f.ZoomInf.Value)
            ZoomSup = CInt(f.ZoomSup.Value)
        End If
    End Sub

    Public Function GenereSyntaxe() As String
        If Me.IsValide Then
            Dim SM As String = ""

            ' Example: ZoomInf 0 and ZoomSup 5000 give "  SetPlageZoom  Inf = 0 Sup = 5000 ;"
            ' followed by a line break.
            SM = SM & "  SetPlageZoom  Inf = " & ZoomInf.ToString & " Sup = " & ZoomSup.ToString & " ;" & vbCrLf
            Return SM
        End If
        Return ""
    End Function

    Public Overrides Function HasSyntaxe() As Boolean
        If Me.IsValide Then
            Return True
        End If
    End Function

    Public Overrides Function IsValide() As Boolean
        ' Equal bounds fail, for example 100 and 100, as does any range with ZoomSup below
        ' ZoomInf.
        If ZoomSup > ZoomInf Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Sub CatchException()
    End Sub

#Region "OLD"
    ''' <summary>
    ''' No tool can link into this one. The Affecte flag is not used here or in SetLienOUT.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        Return False
    End Function

    Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        'Out seul avec une couche en entrée
        If TypeOf IO Is Interfaces.IDiscretisable Then
            Return True
        End If
        Return False
    End Function

    Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
        ' Removal is passed to the base only for IDiscretisable tools; any other tool is ignored.
        If TypeOf IO Is Interfaces.IDiscretisable Then
            MyBase.RemoveLienIn(IO)
        End If
    End Sub

    Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
        If TypeOf IO Is Interfaces.IDiscretisable Then
            MyBase.RemoveLienOut(IO)
        End If
    End Sub
#End Region


#Region "Sérialisation"
    '''' <summary>
    '''' Utiliser par la Serialisation: permet de redéfinir le Constructeur à la déserialisation
    '''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The base restores its own state before this type's members are read. An unreadable
        ' member is skipped and keeps its default.
        MyBase.New(info, context)
        Dim Membres As ArrayList
        Dim t As Type = Me.GetType()
        Membres = MySerialiseur.GetMembres(t)
        ' Finally, get the serialized object data and fill the objects fields with it.
        Dim memb As FieldInfo
        For Each memb In Membres
            Try
                memb.SetValue(Me, (info.GetValue(memb.Name, memb.FieldType)))
            Catch ex As Exception
            End Try
        Next
    End Sub
    '''' <summary>
    '''' Utiliser par la Serialisation
    '''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        Dim Membres As ArrayList
        Dim t As Type = Me.GetType()
        Membres = MySerialiseur.GetMembres(t)
        Dim memb As FieldInfo
        For Each memb In Membres
            info.AddValue(memb.Name, (memb.GetValue(Me)))
        Next
    End Sub
#End Region

    Public Overrides Function Clone() As Object
        Dim O As New MyOutilPlageZoomCouche
        O.ZoomInf = Me.ZoomInf
        O.ZoomSup = Me.ZoomSup
        O.Oc = Me.Parent
        O.Cle = Me.Cle
        O.Fils = CType(Me.Fils.Clone, ArrayList)
        O.Peres = CType(Me.Peres.Clone, ArrayList)
        O.Label = Me.Label
        O.DicoFond = CType(Me.DicoFond.Clone, Dico.MyDicoFonds)
        O.Position = Me.Position
        O.TailleIcon = Me.TailleIcon
        O.Opacite = Me.Opacite
        O.Police = Me.Police
        O.Groupe = Me.Groupe
        ' The sent flag is copied, so a clone of a tool whose code was already emitted returns
        ' empty from GetSyntaxe.
        O.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return O
    End Function

    Public Overrides Function GetSyntaxe() As String Implements Interfaces.ILegende.GetSyntaxe
        ' HasSyntaxe checks validity only, so it can be True while this returns empty because the
        ' flag is already set.
        If Me.IsValide AndAlso Not Me.IsCodeAlreadySent Then
            Me.IsCodeAlreadySent = True
            Return GenereSyntaxe()
        End If
        Return ""
    End Function
End Class
End Namespace
