' Adds a save step to the map script: it takes a linked background, writes a COUCHEMSH proc saving
' the map under one file name in every format ticked in a nine-entry table, then appends the
' syntax of linked map items. Layer properties are read through the background's
' DicoFond.activeFond rather than its own properties. Validity needs a background whose active
' fond has a non-empty FichierMSH, an output name and at least one ticked format. GetSyntaxe emits
' once per flag, with the background's syntax first.
Imports Selrazo.Projet.Formes.Discretisation
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Projet.Formes
Namespace Outils
    ''' <summary>
    ''' Export node in the Discretisable group, so it can itself be wired in as a background; as an
    ''' outbound link it accepts only Discretisable tools.
    ''' </summary>
    <Serializable()> _
    Public Class MyOutilExport : Inherits MyOutilFactory : Implements Interfaces.IDiscretisable

        ''' <summary>
        ''' Key of the background in Parent; empty or stale means no background.
        ''' </summary>
        Private IOFond As String = ""
        ''' <summary>
        ''' mFicOut is the output name taken from the dialog; mLibOut is reset to empty by
        ''' SetProprietes and placed before a dot in the saved file name.
        ''' </summary>
        Private mFicOut As String
        Private mLibOut As String
        Private mArrayCarteItems As New ArrayList
        ''' <summary>
        ''' Maps each format code to a Boolean, and all nine start ticked. Hashtable enumeration
        ''' does not follow insertion order, so the formats can appear in any order in the script.
        ''' </summary>
        Private Ext As New Hashtable

        Public Sub New()
            Outil = TypeOutil.Export
            Label = "Export"
            FichierIcon = "SaveBitmap.mis"
            Groupe = GroupeOutil.Discretisable
            Ext.Add("MIC", True)
            Ext.Add("BMP", True)
            Ext.Add("JPG", True)
            Ext.Add("GIF", True)
            Ext.Add("TIF", True)
            Ext.Add("PNG", True)
            Ext.Add("EMF", True)
            Ext.Add("WMF", True)
            Ext.Add("MIR", True)
        End Sub

        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(ByVal Value As String)
                MyBase.Cle = Value
            End Set
        End Property

        Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
            Get
                Return mArrayCarteItems
            End Get
            Set(ByVal Value As ArrayList)
                mArrayCarteItems = Value
            End Set
        End Property

        ''' <summary>
        ''' Same lookups as the discretisation tool: an item lacking the interface throws
        ''' InvalidCastException, so callers check CleExiste first.
        ''' </summary>
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return Parent.Item(IOFond)
        End Function

        Private Function GetIOCarteItem(ByVal Cle As String) As Interfaces.ICarteItem
            Return Parent.Item(Cle)
        End Function


        ''' <summary>
        ''' Seeds the checkboxes from Ext; only on OK are the output name, the label (set to that
        ''' name) and every format flag read back. Cancel changes nothing.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            Dim f As New FormatsExport
            f.MIGCARTE.Checked = Ext.Item("MIC")
            f.BMP.Checked = Ext.Item("BMP")
            f.JPG.Checked = Ext.Item("JPG")
            f.GIF.Checked = Ext.Item("GIF")
            f.TIF.Checked = Ext.Item("TIF")
            f.PNG.Checked = Ext.Item("PNG")
            f.EMF.Checked = Ext.Item("EMF")
            f.WMF.Checked = Ext.Item("WMF")
            f.MIR.Checked = Ext.Item("MIR")
            If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mFicOut = f.TOut.Nom.Text
                mLibOut = ""
                Me.Label = mFicOut
                Ext.Item("MIC") = f.MIGCARTE.Checked
                Ext.Item("BMP") = f.BMP.Checked
                Ext.Item("JPG") = f.JPG.Checked
                Ext.Item("GIF") = f.GIF.Checked
                Ext.Item("TIF") = f.TIF.Checked
                Ext.Item("PNG") = f.PNG.Checked
                Ext.Item("EMF") = f.EMF.Checked
                Ext.Item("WMF") = f.WMF.Checked
                Ext.Item("MIR") = f.MIR.Checked
            End If
        End Sub

        ''' <summary>
        ''' Joins the ticked codes, each followed by a space: with only BMP and PNG ticked the
        ''' result is "BMP PNG " or "PNG BMP ", and with none it is empty.
        ''' </summary>
        Private Function GetListeExtensions() As String
            Dim S As String = ""
            Dim V As DictionaryEntry
            For Each V In Ext
                If V.Value = True Then
                    S += V.Key + " "
                End If
            Next
            Return S
        End Function

        ''' <summary>
        ''' Unlike the discretisation tool, the save proc comes right after the background's syntax
        ''' and before the map items. With mLibOut empty and mFicOut "carte" the file part is
        ''' written as ".carte".
        ''' </summary>
        Function GenereSyntaxe() As String
            If IsValide() Then
                Dim S As String = ""
                S &= GetIOFond.GetSyntaxe
                S &= "Proc COUCHEMSH ;" & vbCrLf
                S &= "  Sauver Fichier = " & Chr(34) & mLibOut & "." & mFicOut & Chr(34) & " " & GetListeExtensions() & " ;" & vbCrLf
                S &= "Finproc ;" & vbCrLf & vbCrLf
                Dim I As Integer
                Dim o As Interfaces.ICarteItem
                For I = 0 To mArrayCarteItems.Count - 1
                    o = GetIOCarteItem(CType(mArrayCarteItems.Item(I), Interfaces.IOutil).Cle)
                    S &= o.GetSyntaxe
                Next
                Return S
            End If
            Return ""
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Checks the background's active fond, not the background's own properties. Before the
        ''' dialog has run mFicOut is Nothing, which VB string comparison treats as equal to "", so
        ''' the tool is invalid.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If parent.cleExiste(IOFond) AndAlso Me.GetIOFond.DicoFond.activeFond IsNot Nothing AndAlso Me.GetIOFond.DicoFond.activeFond.FichierMSH <> "" _
            AndAlso mFicOut <> "" AndAlso Ext.ContainsValue(True) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Raises the first failing condition of IsValide with its own message, checked in the same
        ''' order.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.cleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ElseIf Me.GetIOFond.DicoFond.activeFond Is Nothing Then
                Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet.", Me)
            ElseIf Me.GetIOFond.DicoFond.activeFond.FichierMSH = "" Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies correctement.", Me)
            ElseIf mFicOut = "" Then
                Throw New MyTransformerException("Aucun fichier de sortie n'est spécifié pour l'export.", Me)
            ElseIf Not Ext.ContainsValue(True) Then
                Throw New MyTransformerException("Aucun format de fichier de sortie n'est spécifié pour l'export.", Me)
            End If
        End Sub

#Region "Serialisation"

        ''' <summary>
        ''' Field-by-field restore with failures ignored, so a field that cannot be read keeps its
        ''' initializer; Ext then holds the nine ticked defaults.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim l As ArrayList = MySerialiseur.GetMembres([GetType]())
            For Each ch As Reflection.FieldInfo In l
                Try
                    ch.SetValue(Me, info.GetValue(ch.Name, ch.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Field names are the keys, matching the restore loop of the protected constructor.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim l As ArrayList = MySerialiseur.GetMembres([GetType]())
            For Each ch As Reflection.FieldInfo In l
                info.AddValue(ch.Name, ch.GetValue(Me))
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Affecte False only asks. One background at a time while its key still resolves in
        ''' Parent; a map item is accepted only if not already in the list.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
                Return False
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If Not mArrayCarteItems.Contains(IO) Then
                    If Affecte Then mArrayCarteItems.Add(IO)
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Only Discretisable targets are accepted, and nothing is recorded or passed to the base.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Discretisable Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' The background key is cleared only when it belongs to the removed tool; map items are
        ''' removed by object.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienIn(IO)
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienIn(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same as RemoveLienIn, but through the base's outbound removal.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienOut(IO)
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienOut(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
        End Sub

        Public Overrides Property DicoFond() As Dico.MyDicoFonds
            Get
                Return MyBase.DicoFond
            End Get
            Set(ByVal Value As Dico.MyDicoFonds)
                MyBase.DicoFond = Value
            End Set
        End Property

        ''' <summary>
        ''' FichierMSH, TP and Variables need only a background with an active fond, while
        ''' Identifiant and NomCouche go through IsValide and so also need an output name and a
        ''' ticked format.
        ''' </summary>
        Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
            Get
                If Parent.CleExiste(IOFond) AndAlso Me.GetIOFond.DicoFond.activeFond IsNot Nothing Then
                    Return GetIOFond.DicoFond.activeFond.FichierMSH
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
            If IsValide() AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function

        Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
            Get
                If IsValide() Then
                    Return GetIOFond.DicoFond.activeFond.Identifiant
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
            Get
                If IsValide() Then
                    Return GetIOFond.DicoFond.activeFond.NomCouche
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' With no active fond the getter ends without Return and yields the enum's default value.
        ''' </summary>
        Public Property TP() As Selrazo.Carte.Fonctions.TypeDeParent Implements Interfaces.IDiscretisable.TP
            Get
                If Parent.CleExiste(IOFond) AndAlso Me.GetIOFond.DicoFond.activeFond IsNot Nothing Then
                    Return GetIOFond.DicoFond.activeFond.TP
                End If
            End Get
            Set(ByVal Value As Selrazo.Carte.Fonctions.TypeDeParent)

            End Set
        End Property

        Public Property Variables() As Selrazo.Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
            Get
                If Parent.CleExiste(IOFond) AndAlso Me.GetIOFond.DicoFond.activeFond IsNot Nothing Then
                    Return GetIOFond.DicoFond.activeFond.Variables
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Selrazo.Parseur.MyVariables)

            End Set
        End Property
        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilExport
            n.IOFond = IOFond
            n.mFicOut = mFicOut
            n.mLibOut = mLibOut
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            ' Hashtable.Clone is shallow, but its values are Booleans, so ticking a format in the
            ' clone leaves the original unchanged; map item objects stay shared.
            n.Ext = CType(Ext.Clone, Hashtable)
            Return CopieVers(n)
        End Function

    End Class
End Namespace
