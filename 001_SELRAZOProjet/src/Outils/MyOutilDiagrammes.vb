' Three nearly identical diagram tools (bars, disks and sectors) sit in a graph of tools held by a
' parent collection. Each takes one discretisable input and an optional diagram-legend input, and
' turns a chosen set of variables into script lines. Links are stored only as keys into that
' parent and are looked up on each use, so a link counts only while its key still exists there.
' The usual order is: link an input through SetLienIN, pick variables with SetProprietes, check
' IsValide or CatchException, then call GenereSyntaxe. GenereSyntaxe and GetSyntaxe share the
' IsCodeAlreadySent flag, and only GenereSyntaxe sets it, so once it has run both return empty
' strings while the flag stays set.
Imports SELRAZO.Utilities
Imports SELRAZO.Carte
Imports SELRAZO.Projet.Interfaces
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Projet.Formes
Imports SELRAZO.Projet.Dico
Imports SELRAZO.Utilities.Dessin

Imports System.Runtime.Serialization

Namespace Outils

''' <summary>
''' Bar-diagram tool. It writes one "SetBatons" line per selected variable, and the variables come
''' from the active fond of its linked discretisable tool.
''' </summary>
<Serializable()> Public Class MyOutilDiagrammesBatons
	Inherits MyOutilFactory
	Implements ISelectionnable
	Implements IDiagramme

	''' <summary>
	''' Variables picked in the dialog. They stay Nothing until the dialog is confirmed, and
	''' IsValide and CatchException treat Nothing as "not configured".
	''' </summary>
	Private Vars As MyVariables
	''' <summary>
	''' Vertical-gradient backgrounds set up by the constructor. In this class they are only cloned
	''' and serialized.
	''' </summary>
	Private mBack As New MyPathBackground
	Private mBack2 As New MyPathBackground
	''' <summary>
	''' Key of the linked discretisable tool in the parent collection. It is set by SetLienIN and
	''' emptied by the RemoveLien methods.
	''' </summary>
	Private IOFond As String
	''' <summary>
	''' Key of the optional legend tool in the parent collection, handled the same way as IOFond.
	''' </summary>
	Private IOLegendeDiag As String

	''' <summary>
	''' Fixes the tool type, label, selectable group and icon file, then sets the two gradient
	''' backgrounds. Clone relies on this constructor to restore the tool type and icon file.
	''' </summary>
	Public Sub New()
		Me.Outil = TypeOutil.Batons
		Me.Label = "Batons"
		Me.Groupe = GroupeOutil.Selectionnable
		Me.FichierIcon = "Histogramme.mis"

		mBack.Back.Col1 = Color.Violet
		mBack.Back.IsDegrade = True
		mBack.Back.BackDegrade = Config.IBack.TypeDegrade.Vertical

		mBack2.Back.Col1 = Color.Gold
		mBack2.Back.IsDegrade = True
		mBack2.Back.BackDegrade = Config.IBack.TypeDegrade.Vertical
	End Sub

#Region "Accesseurs"
	''' <summary>
	''' Looks the stored key up in the parent and casts the result without checking it. Every caller
	''' tests CleExiste(IOFond) first.
	''' </summary>
	Private Function GetIOFond() As IDiscretisable
		Return CType(Me.Parent(IOFond), IDiscretisable)
	End Function

	''' <summary>
	''' Same lookup-and-cast pattern for the legend tool. It is reached only after
	''' CleExiste(IOLegendeDiag) has been checked.
	''' </summary>
	Private Function GetIOLegendeDiag() As ILegendeDiagramme
		Return CType(Me.Parent(IOLegendeDiag), ILegendeDiagramme)
	End Function
#End Region

#Region "Actions"
	''' <summary>
	''' Opens the variable-selection dialog. This happens only when a discretisable tool is linked
	''' and its active fond has a variables collection; otherwise nothing happens.
	''' </summary>
	Public Overrides Sub SetProprietes()
		If Me.Parent.CleExiste(IOFond) = True Then
			If Me.GetIOFond().DicoFond.ActiveFond IsNot Nothing AndAlso Me.GetIOFond().DicoFond.ActiveFond.Variables IsNot Nothing Then
				Dim vMVar As New MyVariables
				' The dialog gets a fresh MyVariables filled through AddImport, not the active
				' fond's own collection object.
				vMVar.AddImport(Me.GetIOFond.DicoFond.ActiveFond.Variables)

				Dim vFRM As New Diagramme(vMVar)
				' Only OK replaces Vars, so cancelling keeps the previous selection, which may be
				' Nothing.
				If vFRM.ShowDialog = DialogResult.OK Then
					Me.Vars = CType(vFRM.Vars.GetVarsSupPotentielles, MyVariables)
				End If
			End If
		End If
	End Sub
#End Region

	''' <summary>
	''' Builds this tool's script text once. It returns an empty string when the tool is not valid
	''' or its code was already produced.
	''' </summary>
	Public Function GenereSyntaxe() As String Implements IDiagramme.GenereSyntaxe
		If Me.IsValide = True AndAlso Me.IsCodeAlreadySent = False Then
			' The flag is set before the text is built, which also makes any later GetSyntaxe call
			' on this tool return an empty string.
			Me.IsCodeAlreadySent = True
			Dim vResult As String = ""
			Dim vCpt As Integer
			Dim vVar As MyVariable
			' The loop counts through the DictionaryBase view of Vars and reads each item by
			' integer index. For two selected variables the result is two lines, each of the form
			' "  SetBatons " + that variable's GetSyntaxeCOUCHEMSH + " ;" + CRLF. With zero
			' variables no SetBatons line is produced.
			For vCpt = 0 To CType(Me.Vars, DictionaryBase).Count - 1
				vVar = CType(Me.Vars, MyVariables)(vCpt)
				vResult &= "  SetBatons " & vVar.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
			Next

			' The legend's syntax is appended after all the variable lines, and only if the legend
			' key still exists in the parent.
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				vResult &= Me.GetIOLegendeDiag.GetSyntaxe
			End If

			Return vResult
		End If
		Return ""
	End Function

	''' <summary>
	''' Has the same result as IsValide.
	''' </summary>
	Public Overrides Function HasSyntaxe() As Boolean
		If Me.IsValide = True Then Return True
		Return False
	End Function

	''' <summary>
	''' The conditions short-circuit in order: the fond key must exist before GetIOFond is called,
	''' then the active fond must be set, then Vars must be non-Nothing.
	''' </summary>
	Public Overrides Function IsValide() As Boolean
		If Me.Parent.CleExiste(IOFond) = True AndAlso Me.GetIOFond().DicoFond.ActiveFond IsNot Nothing AndAlso CType(Me.Vars, MyVariables) IsNot Nothing Then Return True
		Return False
	End Function

	''' <summary>
	''' Tests the same three conditions as IsValide in the same order, and throws for the first one
	''' that fails, with a message taken from the language manager.
	''' </summary>
	Public Overrides Sub CatchException()
		If Me.Parent.CleExiste(IOFond) = False Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(30), "C_OutilDiagrammesBatons.32", Me)
		If Me.GetIOFond().DicoFond.ActiveFond Is Nothing Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(5), "C_OutilDiagrammesBatons.35", Me)
		If CType(Me.Vars, MyVariables) Is Nothing Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(6), "C_OutilDiagrammesBatons.37", Me)
	End Sub

	''' <summary>
	''' Accepts at most one discretisable input and one legend input. With Affecte False the call
	''' only answers whether the link would be accepted and changes nothing. A second discretisable
	''' tool is refused while the first one's key still exists in the parent, and a tool of any
	''' other group is always refused.
	''' </summary>
	Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = False Then
				If Affecte = True Then
					IOFond = IO.Cle
					' The key is recorded before the base class records the link itself.
					MyBase.SetLienIN(IO, True)
				End If
				Return True
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = False Then
				If Affecte = True Then
					IOLegendeDiag = IO.Cle
					MyBase.SetLienIN(IO, True)
				End If
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' Diagram tools take no outgoing links, so every request is refused.
	''' </summary>
	Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
		Return False
	End Function

	''' <summary>
	''' Clears the slot that matches the tool's group. The stored key is not compared with IO.Cle,
	''' so any tool of that group clears the link while the stored key still exists in the parent.
	''' </summary>
	Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = True Then
				MyBase.RemoveLienIn(IO)
				IOFond = ""
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				MyBase.RemoveLienIn(IO)
				IOLegendeDiag = ""
			End If
		End If
	End Sub

	''' <summary>
	''' Mirrors RemoveLienIn but calls the base RemoveLienOut, and empties the same two keys by
	''' group.
	''' </summary>
	Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = True Then
				MyBase.RemoveLienOut(IO)
				IOFond = ""
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				MyBase.RemoveLienOut(IO)
				IOLegendeDiag = ""
			End If
		End If
	End Sub

#Region "Fonctions par défaut"

	''' <summary>
	''' Passes on the discretisable tool's syntax under the same guard as GenereSyntaxe, but does
	''' not set IsCodeAlreadySent itself.
	''' </summary>
	Public Overrides Function GetSyntaxe() As String Implements IObjetSimple.GetSyntaxe
		If Me.IsValide = True AndAlso Me.IsCodeAlreadySent = False Then Return Me.GetIOFond.GetSyntaxe
		Return ""
	End Function

	''' <summary>
	''' Deserialization constructor. After the base state is restored, each field returned by
	''' GetMembres is read back by name and type.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.New(info, context)

		Dim mmbr As Reflection.FieldInfo

		Dim Vchamps As ArrayList = Carte.Serialisation.MySerialiseur.GetMembres(Me.[GetType]())
		For Each mmbr In Vchamps
			' A field that cannot be read from the stream is skipped silently. It keeps its
			' initializer value, so mBack and mBack2 become new default backgrounds instead of the
			' colours set in the parameterless constructor.
			Try
				mmbr.SetValue(Me, info.GetValue(mmbr.Name, mmbr.FieldType))
			Catch ex As Exception
			End Try
		Next
	End Sub

	''' <summary>
	''' Writes each field returned by GetMembres under its own name. The deserialization constructor
	''' reads them back with those same names.
	''' </summary>
	Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.GetObjectData(info, context)

		Dim mmbr As Reflection.FieldInfo

		Dim Vchamps As ArrayList = Carte.Serialisation.MySerialiseur.GetMembres(Me.[GetType]())
		For Each mmbr In Vchamps
			info.AddValue(mmbr.Name, mmbr.GetValue(Me))
		Next
	End Sub

	''' <summary>
	''' Builds a new tool through the parameterless constructor, then copies this tool's fields onto
	''' it. Vars, the backgrounds and DicoFond are cloned, while the parent is shared.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim ca As New MyOutilDiagrammesBatons
		If Me.Vars IsNot Nothing Then ca.Vars = CType(Me.Vars.Clone, MyVariables)
		ca.IOFond = Me.IOFond
		ca.IOLegendeDiag = Me.IOLegendeDiag

		ca.mBack = CType(Me.mBack.Clone, MyPathBackground)
		ca.mBack2 = CType(Me.mBack2.Clone, MyPathBackground)

		' The copy points at the same parent, so its stored keys resolve to the same linked tools.
		ca.Oc = Me.Parent
		ca.Cle = Me.Cle
		' ArrayList.Clone gives new lists holding the same tool references.
		ca.Fils = CType(Me.Fils.Clone, ArrayList)
		ca.Peres = CType(Me.Peres.Clone, ArrayList)
		ca.Label = Me.Label
		ca.DicoFond = CType(Me.DicoFond.Clone, MyDicoFonds)
		ca.Position = Me.Position
		ca.TailleIcon = Me.TailleIcon
		ca.Opacite = Me.Opacite
		ca.Police = Me.Police
		ca.Groupe = Me.Groupe
		' The copy inherits the already-sent state, so a clone of a tool that already produced its
		' code stays silent too.
		ca.IsCodeAlreadySent = Me.IsCodeAlreadySent

		Return ca
	End Function
#End Region

End Class

''' <summary>
''' Disk-diagram tool. It follows the same linking, validation and generation rules as the bar tool,
''' writes "SetDisques" lines, and has a single radial-gradient background.
''' </summary>
<Serializable()> Public Class MyOutilDiagrammesDisques
	Inherits MyOutilFactory
	Implements ISelectionnable
	Implements IDiagramme

	''' <summary>
	''' The only background of this tool. It is set to a radial gradient in the constructor and
	''' cloned in Clone.
	''' </summary>
	Private Vars As MyVariables
	Private mBack As New MyPathBackground
	Private IOFond As String
	Private IOLegendeDiag As String

	Public Sub New()
		Me.Outil = TypeOutil.Disques
		Me.Label = "Disques"
		Me.Groupe = GroupeOutil.Selectionnable
		Me.FichierIcon = "Disques.mis"

		mBack.Back.Col1 = Color.Violet
		mBack.Back.IsDegrade = True
		mBack.Back.BackDegrade = Config.IBack.TypeDegrade.Radial
	End Sub

#Region "Accesseurs"
	Private Function GetIOFond() As IDiscretisable
		Return CType(Me.Parent(IOFond), IDiscretisable)
	End Function

	Private Function GetIOLegendeDiag() As ILegendeDiagramme
		Return CType(Me.Parent(IOLegendeDiag), ILegendeDiagramme)
	End Function
#End Region

#Region "Actions"
	''' <summary>
	''' Same flow as the bar tool: the dialog runs only when a fond with variables is linked, and
	''' Vars changes only on OK.
	''' </summary>
	Public Overrides Sub SetProprietes()
		If Me.Parent.CleExiste(IOFond) = True Then
			If Me.GetIOFond().DicoFond.ActiveFond IsNot Nothing AndAlso Me.GetIOFond().DicoFond.ActiveFond.Variables IsNot Nothing Then
				Dim vMVar As New MyVariables
				vMVar.AddImport(Me.GetIOFond.DicoFond.ActiveFond.Variables)

				Dim vFRM As New Diagramme(vMVar)
				If vFRM.ShowDialog = DialogResult.OK Then
					Me.Vars = CType(vFRM.Vars.GetVarsSupPotentielles, MyVariables)
				End If
			End If
		End If
	End Sub
#End Region

	''' <summary>
	''' Emits one "  SetDisques … ;" line per selected variable, then the legend syntax if the
	''' legend key still exists. It marks the code as sent first, so a second call returns an empty
	''' string.
	''' </summary>
	Public Function GenereSyntaxe() As String Implements IDiagramme.GenereSyntaxe
		If Me.IsValide = True AndAlso Me.IsCodeAlreadySent = False Then
			Me.IsCodeAlreadySent = True
			Dim vResult As String = ""
			Dim vCpt As Integer
			Dim vVar As MyVariable
			For vCpt = 0 To CType(Me.Vars, DictionaryBase).Count - 1
				vVar = CType(Me.Vars, MyVariables)(vCpt)
				vResult &= "  SetDisques " & vVar.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
			Next

			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				vResult &= Me.GetIOLegendeDiag.GetSyntaxe
			End If

			Return vResult
		End If
		Return ""
	End Function

	Public Overrides Function HasSyntaxe() As Boolean
		If Me.IsValide = True Then Return True
		Return False
	End Function
	''' <summary>
	''' Returns True only when the fond key exists, its active fond is set and Vars is non-Nothing,
	''' tested in that order.
	''' </summary>
	Public Overrides Function IsValide() As Boolean
		If Me.Parent.CleExiste(IOFond) = True AndAlso Me.GetIOFond().DicoFond.ActiveFond IsNot Nothing AndAlso CType(Me.Vars, MyVariables) IsNot Nothing Then Return True
		Return False
	End Function

	''' <summary>
	''' Throws for the first of the IsValide conditions that fails, using the same message indexes
	''' as the bar tool.
	''' </summary>
	Public Overrides Sub CatchException()
		If Me.Parent.CleExiste(IOFond) = False Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(30), "C_OutilDiagrammesBatons.32", Me)
		If Me.GetIOFond().DicoFond.ActiveFond Is Nothing Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(5), "C_OutilDiagrammesBatons.35", Me)
		If CType(Me.Vars, MyVariables) Is Nothing Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(6), "C_OutilDiagrammesBatons.37", Me)
	End Sub

	''' <summary>
	''' Accepts at most one discretisable input and one legend input. Affecte False only probes
	''' whether the link would be accepted.
	''' </summary>
	Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = False Then
				If Affecte = True Then
					IOFond = IO.Cle
					MyBase.SetLienIN(IO, True)
				End If
				Return True
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = False Then
				If Affecte = True Then
					IOLegendeDiag = IO.Cle
					MyBase.SetLienIN(IO, True)
				End If
				Return True
			End If
		End If
		Return False
	End Function

	Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
		Return False
	End Function

	''' <summary>
	''' Clears the stored key of the removed tool's group, without comparing it to IO.Cle.
	''' </summary>
	Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = True Then
				MyBase.RemoveLienIn(IO)
				IOFond = ""
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				MyBase.RemoveLienIn(IO)
				IOLegendeDiag = ""
			End If
		End If
	End Sub

	Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = True Then
				MyBase.RemoveLienOut(IO)
				IOFond = ""
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				MyBase.RemoveLienOut(IO)
				IOLegendeDiag = ""
			End If
		End If
	End Sub

#Region "Fonctions par défaut"

	''' <summary>
	''' Returns the fond's syntax only while the tool is valid and GenereSyntaxe has not yet run.
	''' </summary>
	Public Overrides Function GetSyntaxe() As String Implements IObjetSimple.GetSyntaxe
		If Me.IsValide = True AndAlso Me.IsCodeAlreadySent = False Then Return Me.GetIOFond.GetSyntaxe
		Return ""
	End Function

	''' <summary>
	''' Restores the fields listed by GetMembres. A field missing from the stream keeps its
	''' initializer value.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.New(info, context)

		Dim mmbr As Reflection.FieldInfo

		Dim Vchamps As ArrayList = Carte.Serialisation.MySerialiseur.GetMembres(Me.[GetType]())
		For Each mmbr In Vchamps
			Try
				mmbr.SetValue(Me, info.GetValue(mmbr.Name, mmbr.FieldType))
			Catch ex As Exception
			End Try
		Next
	End Sub

	Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.GetObjectData(info, context)

		Dim mmbr As Reflection.FieldInfo

		Dim Vchamps As ArrayList = Carte.Serialisation.MySerialiseur.GetMembres(Me.[GetType]())
		For Each mmbr In Vchamps
			info.AddValue(mmbr.Name, mmbr.GetValue(Me))
		Next
	End Sub

	''' <summary>
	''' Copies the state onto a fresh instance and clones the single background. The parent is
	''' shared, and Fils and Peres are shallow copies.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim ca As New MyOutilDiagrammesDisques
		If Me.Vars IsNot Nothing Then ca.Vars = CType(Me.Vars.Clone, MyVariables)
		ca.IOFond = Me.IOFond
		ca.IOLegendeDiag = Me.IOLegendeDiag

		ca.mBack = CType(Me.mBack.Clone, MyPathBackground)

		ca.Oc = Me.Parent
		ca.Cle = Me.Cle
		ca.Fils = CType(Me.Fils.Clone, ArrayList)
		ca.Peres = CType(Me.Peres.Clone, ArrayList)
		ca.Label = Me.Label
		ca.DicoFond = CType(Me.DicoFond.Clone, MyDicoFonds)
		ca.Position = Me.Position
		ca.TailleIcon = Me.TailleIcon
		ca.Opacite = Me.Opacite
		ca.Police = Me.Police
		ca.Groupe = Me.Groupe
		ca.IsCodeAlreadySent = Me.IsCodeAlreadySent

		Return ca
	End Function
#End Region

End Class

''' <summary>
''' Sector-diagram tool. It writes "SetSecteurs" lines and uses the same link keys, the same
''' validity checks and the same once-only generation as the other two tools.
''' </summary>
<Serializable()> Public Class MyOutilDiagrammesSecteurs
	Inherits MyOutilFactory
	Implements ISelectionnable
	Implements IDiagramme

	Private Vars As MyVariables
	Private mBack As New MyPathBackground
	''' <summary>
	''' Second radial-gradient background. The constructor sets its Col2, and this class only clones
	''' and serializes it.
	''' </summary>
	Private mBack2 As New MyPathBackground
	Private IOFond As String
	Private IOLegendeDiag As String

	Public Sub New()
		Me.Outil = TypeOutil.Secteurs
		Me.Label = "Secteurs"
		Me.Groupe = GroupeOutil.Selectionnable
		Me.FichierIcon = "Camembert.mis"

		mBack.Back.Col1 = Color.Violet
		mBack.Back.IsDegrade = True
		mBack.Back.BackDegrade = Config.IBack.TypeDegrade.Radial

		mBack2.Back.Col2 = Color.GreenYellow
		mBack2.Back.IsDegrade = True
		mBack2.Back.BackDegrade = Config.IBack.TypeDegrade.Radial
	End Sub

#Region "Accesseurs"
	Private Function GetIOFond() As IDiscretisable
		Return CType(Me.Parent(IOFond), IDiscretisable)
	End Function

	Private Function GetIOLegendeDiag() As ILegendeDiagramme
		Return CType(Me.Parent(IOLegendeDiag), ILegendeDiagramme)
	End Function
#End Region

#Region "Actions"
	''' <summary>
	''' The dialog opens only when a fond with variables is linked, and Vars is replaced only when
	''' the user presses OK.
	''' </summary>
	Public Overrides Sub SetProprietes()
		If Me.Parent.CleExiste(IOFond) = True Then
			If Me.GetIOFond().DicoFond.ActiveFond IsNot Nothing AndAlso Me.GetIOFond().DicoFond.ActiveFond.Variables IsNot Nothing Then
				Dim vMVar As New MyVariables
				vMVar.AddImport(Me.GetIOFond.DicoFond.ActiveFond.Variables)

				Dim vFRM As New Diagramme(vMVar)
				If vFRM.ShowDialog = DialogResult.OK Then
					Me.Vars = CType(vFRM.Vars.GetVarsSupPotentielles, MyVariables)
				End If
			End If
		End If
	End Sub
#End Region

	''' <summary>
	''' For three selected variables the result is three "  SetSecteurs … ;" lines, each ending in
	''' CRLF, followed by the legend syntax when a legend is linked.
	''' </summary>
	Public Function GenereSyntaxe() As String Implements IDiagramme.GenereSyntaxe
		If Me.IsValide = True AndAlso Me.IsCodeAlreadySent = False Then
			Me.IsCodeAlreadySent = True
			Dim vResult As String = ""
			Dim vCpt As Integer
			Dim vVar As MyVariable
			For vCpt = 0 To CType(Me.Vars, DictionaryBase).Count - 1
				vVar = CType(Me.Vars, MyVariables)(vCpt)
				vResult &= "  SetSecteurs " & vVar.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
			Next

			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				vResult &= Me.GetIOLegendeDiag.GetSyntaxe
			End If

			Return vResult
		End If
		Return ""
	End Function

	Public Overrides Function HasSyntaxe() As Boolean
		If Me.IsValide = True Then Return True
		Return False
	End Function
	''' <summary>
	''' The same three conditions as IsValide in the other tools: fond key present, active fond set
	''' and Vars non-Nothing.
	''' </summary>
	Public Overrides Function IsValide() As Boolean
		If Me.Parent.CleExiste(IOFond) = True AndAlso Me.GetIOFond().DicoFond.ActiveFond IsNot Nothing AndAlso CType(Me.Vars, MyVariables) IsNot Nothing Then Return True
		Return False
	End Function

	Public Overrides Sub CatchException()
		If Me.Parent.CleExiste(IOFond) = False Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(30), "C_OutilDiagrammesBatons.32", Me)
		If Me.GetIOFond().DicoFond.ActiveFond Is Nothing Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(5), "C_OutilDiagrammesBatons.35", Me)
		If CType(Me.Vars, MyVariables) Is Nothing Then Throw New MyTransformerException(MyGestionnaireLangues.Exception(6), "C_OutilDiagrammesBatons.37", Me)
	End Sub

	''' <summary>
	''' One discretisable slot and one legend slot, each filled only while empty. Affecte False
	''' leaves the state unchanged.
	''' </summary>
	Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = False Then
				If Affecte = True Then
					IOFond = IO.Cle
					MyBase.SetLienIN(IO, True)
				End If
				Return True
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = False Then
				If Affecte = True Then
					IOLegendeDiag = IO.Cle
					MyBase.SetLienIN(IO, True)
				End If
				Return True
			End If
		End If
		Return False
	End Function

	Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
		Return False
	End Function

	Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = True Then
				MyBase.RemoveLienIn(IO)
				IOFond = ""
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				MyBase.RemoveLienIn(IO)
				IOLegendeDiag = ""
			End If
		End If
	End Sub

	''' <summary>
	''' Clears the stored key of the removed tool's group after the base class drops the outgoing
	''' link.
	''' </summary>
	Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
		If IO.Groupe = GroupeOutil.Discretisable Then
			If Me.Parent.CleExiste(IOFond) = True Then
				MyBase.RemoveLienOut(IO)
				IOFond = ""
			End If
		End If
		If IO.Groupe = GroupeOutil.LegendeDiagramme Then
			If Me.Parent.CleExiste(IOLegendeDiag) = True Then
				MyBase.RemoveLienOut(IO)
				IOLegendeDiag = ""
			End If
		End If
	End Sub

#Region "Fonctions par défaut"
	''' <summary>
	''' Under the same guard as GenereSyntaxe, forwards the syntax of the linked discretisable tool.
	''' </summary>
	Public Overrides Function GetSyntaxe() As String Implements IObjetSimple.GetSyntaxe
		If Me.IsValide = True AndAlso Me.IsCodeAlreadySent = False Then Return Me.GetIOFond.GetSyntaxe
		Return ""
	End Function

	''' <summary>
	''' Reads back each field returned by GetMembres. A field that cannot be read is left at its
	''' initializer value.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.New(info, context)

		Dim mmbr As Reflection.FieldInfo

		Dim Vchamps As ArrayList = Carte.Serialisation.MySerialiseur.GetMembres(Me.[GetType]())
		For Each mmbr In Vchamps
			Try
				mmbr.SetValue(Me, info.GetValue(mmbr.Name, mmbr.FieldType))
			Catch ex As Exception
			End Try
		Next
	End Sub

	Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.GetObjectData(info, context)

		Dim mmbr As Reflection.FieldInfo

		Dim Vchamps As ArrayList = Carte.Serialisation.MySerialiseur.GetMembres(Me.[GetType]())
		For Each mmbr In Vchamps
			info.AddValue(mmbr.Name, mmbr.GetValue(Me))
		Next
	End Sub

	''' <summary>
	''' Clones Vars when it is set, along with both backgrounds and DicoFond, and copies the keys,
	''' the shared parent and the already-sent flag onto a fresh instance.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim ca As New MyOutilDiagrammesSecteurs
		If Me.Vars IsNot Nothing Then ca.Vars = CType(Me.Vars.Clone, MyVariables)
		ca.IOFond = Me.IOFond
		ca.IOLegendeDiag = Me.IOLegendeDiag

		ca.mBack = CType(Me.mBack.Clone, MyPathBackground)
		ca.mBack2 = CType(Me.mBack2.Clone, MyPathBackground)

		ca.Oc = Me.Parent
		ca.Cle = Me.Cle
		ca.Fils = CType(Me.Fils.Clone, ArrayList)
		ca.Peres = CType(Me.Peres.Clone, ArrayList)
		ca.Label = Me.Label
		ca.DicoFond = CType(Me.DicoFond.Clone, MyDicoFonds)
		ca.Position = Me.Position
		ca.TailleIcon = Me.TailleIcon
		ca.Opacite = Me.Opacite
		ca.Police = Me.Police
		ca.Groupe = Me.Groupe
		ca.IsCodeAlreadySent = Me.IsCodeAlreadySent

		Return ca
	End Function
#End Region

End Class
End Namespace
