' Dialog that edits the attribute values of the selected map objects and writes them back to the
' layer's table file. The constructor loads the row of the first selected ID into a variable set,
' and ChargeLigne turns each variable into a row control in Panel1. On OK, Enregistrer checks the
' checked rows against every selected ID, asks for confirmation and builds one change list.
' UpdateTableFromDonneesSelection then rewrites the whole table through a temporary file and
' rebinds the map and data views. Table rows are numbered from 1 while SelectedIDs holds 0-based
' IDs, hence the recurring +1.
Namespace Formes.Variables
    Public Class MySelectedIDsChange
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Declaration"

        ''' <summary>
        ''' Values are read from the first selected ID only, so those are what the user sees and
        ''' edits even when several objects are selected.
        ''' </summary>
        Public Sub New(ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory)
            InitializeComponent()
            mIA = IA
            Me.Open(IA.TableSELRAZO, IA.SelectedIDs(0) + 1)
        End Sub

        ''' <summary>
        ''' Holds the result of cloning the table's VariablesAttributs; its values are overwritten
        ''' from the displayed row in ChargeLigne.
        ''' </summary>
        Dim mVars As Selrazo.Parseur.MyVariables
        ''' <summary>
        ''' Name of the table file that mVars came from; it stays empty until the first Open, which
        ''' is how Open detects a first load.
        ''' </summary>
        Dim Fichier As String = ""
        ''' <summary>
        ''' Set to False once loading has run.
        ''' </summary>
        Dim IsLock As Boolean = True
        Dim mIA As Selrazo.Carte.Couches.MyCoucheFactory

#End Region

#Region "Gestion des variables "

        ''' <summary>
        ''' Runs both as the Load handler and directly from Open, so the rows are built once during
        ''' construction and again when the form loads; without a table the panel is hidden instead.
        ''' </summary>
        Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If mIA.TableSELRAZO IsNot Nothing Then ChargeLigne() _
            Else Me.Panel1.Visible = False
            Me.IsLock = False
        End Sub

        ''' <summary>
        ''' Reloads the variable set only when needed: on a first load, when the table file changes
        ''' (compared case-insensitively), or when a fresh clone of the same file's variables no
        ''' longer Equals the one held.
        ''' </summary>
        Private Sub Open(ByVal Ta As Data.MyTable, ByVal Numligne As Integer)
            If mIA.TableSELRAZO Is Nothing Then
                mVars = Nothing
                Fichier = ""
                StructureVars_Load(Nothing, Nothing)
            Else
                ' In VB an empty string compares equal to Nothing, so the initial "" lands here.
                If Me.Fichier = Nothing Then
                    mVars = Ta.VariablesAttributs.Clone
                    Me.Fichier = mIA.TableSELRAZO.Fichier
                    StructureVars_Load(Nothing, Nothing)
                Else
                    If Me.Fichier.ToUpper = Ta.Fichier.ToUpper Then
                        Dim mTempVars As Selrazo.Parseur.MyVariables = Ta.VariablesAttributs.Clone
                        ' The rebuild is skipped when nothing differs, which leaves the current
                        ' row controls and their edits in place.
                        If Not mTempVars.Equals(mVars) Then
                            mVars = mTempVars
                            StructureVars_Load(Nothing, Nothing)
                        End If
                    Else
                        mVars = Ta.VariablesAttributs.Clone
                        Me.Fichier = mIA.TableSELRAZO.Fichier
                        StructureVars_Load(Nothing, Nothing)
                    End If
                End If
            End If
            Me.Panel1.Visible = True
        End Sub

        ''' <summary>
        ''' Rebuilds every row control from scratch, so any unsaved edit in Panel1 is discarded.
        ''' </summary>
        Private Sub ChargeLigne()
            Me.Panel1.Controls.Clear()
            If Not mVars Is Nothing Then
                ' AutoScroll is off and layout is suspended while the controls are added, so the
                ' panel lays out once at the end.
                Me.SuspendLayout()
                Panel1.AutoScroll = False
                Dim ligne() As String = mIA.TableSELRAZO.RecupLigneTexte(mIA.SelectedIDs(0) + 1)
                mIA.TableSELRAZO.CloseTable()
                mVars.SetValues(ligne)
                Dim compteur As Integer = 0
                Dim NewVV As Data.Formes.MyVariableValeurCheckCtrl
                ' Runs from the last variable to the first because each control docked to Top is
                ' placed above those added before it; with three variables, added as 2, 1, 0, they
                ' show as 0, 1, 2.
                For i As Integer = mVars.Count - 1 To 0 Step -1
                    Dim NewVar As Selrazo.Parseur.MyVariable = mVars.Item(i)
                    ' Only the variable whose index equals mIA.IDIndex gets True as the third
                    ' argument.
                    If mIA.IDIndex = i Then NewVV = New Data.Formes.MyVariableValeurCheckCtrl(NewVar, NewVar.Valeur, True) _
                        Else NewVV = New Data.Formes.MyVariableValeurCheckCtrl(NewVar, NewVar.Valeur, False)
                    NewVV.Dock = DockStyle.Top
                    Me.Panel1.Controls.Add(NewVV)
                Next
                Panel1.AutoScroll = True
                Me.ResumeLayout()
            End If
        End Sub

        ''' <summary>
        ''' Linear search over the row controls by variable name; returns the first match or
        ''' Nothing.
        ''' </summary>
        Private Function GetControlByNameVar(ByVal Nom As String) As Selrazo.Data.Formes.MyVariableValeurCheckCtrl
            For Each C As Control In Me.Panel1.Controls
                If TypeOf C Is Selrazo.Data.Formes.MyVariableValeurCheckCtrl Then
                    If CType(C, Selrazo.Data.Formes.MyVariableValeurCheckCtrl).mVar.Nom = Nom Then Return C
                End If
            Next
            Return Nothing
        End Function

        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

        ''' <summary>
        ''' The dialog closes with OK only when Enregistrer saved something; with no changes, a
        ''' refused value or a cancelled confirmation it stays open.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            If Enregistrer(True) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End Sub

        ''' <summary>
        ''' Returns True only after the table file has been rewritten; msg decides whether the user
        ''' is asked to confirm first.
        ''' </summary>
        Public Function Enregistrer(ByVal msg As Boolean) As Boolean
            ' HasChanges looks at every changed row, checked or not, but only checked rows are
            ' written below.
            If HasChanges() Then
                Dim sel As New List(Of Integer)
                Dim mListeModifs As New Selrazo.Data.Modifs

                Dim Ct As Control
                For Each Ct In Me.Panel1.Controls
                    If TypeOf Ct Is Selrazo.Data.Formes.MyVariableValeurCheckCtrl Then
                        Dim mVV As Selrazo.Data.Formes.MyVariableValeurCheckCtrl = CType(Ct, Selrazo.Data.Formes.MyVariableValeurCheckCtrl)
                        If mVV.btnCheck.Checked Then
                            mVV.Valide()
                            ' The list is cleared for every row, so this first pass only checks
                            ' that each checked value is accepted for every selected row; the
                            ' first refusal shows a warning and returns before anything is
                            ' written.
                            mListeModifs.Clear()
                            For i As Integer = 0 To mIA.SelectedIDs.Count - 1
                                If Not mListeModifs.AddChangeValeur(mIA.TableSELRAZO, mVV.mVar.Nom, mIA.SelectedIDs(i) + 1, mVV.mVar.mType, mVV.VValue.Text) Then Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Data.8") : Return False
                            Next
                        End If
                    End If
                Next
                If msg AndAlso
                    Selrazo.Config.Déclarations.LANGMESSAGES.GetOkCancel("Data.29") = System.Windows.Forms.DialogResult.Cancel Then Return False

                'on met les modification sur la ligne principale
                mListeModifs.Clear()
                ' The second pass keeps one change per checked row, all tied to the first selected
                ' row; UpdateTableFromDonneesSelection then applies each change by variable name
                ' to every selected row.
                For Each Ct In Me.Panel1.Controls
                    If TypeOf Ct Is Selrazo.Data.Formes.MyVariableValeurCheckCtrl Then
                        Dim mVV As Selrazo.Data.Formes.MyVariableValeurCheckCtrl = CType(Ct, Selrazo.Data.Formes.MyVariableValeurCheckCtrl)
                        If mVV.btnCheck.Checked Then
                            mVV.Valide()
                            mListeModifs.AddChangeValeur(mIA.TableSELRAZO, mVV.mVar.Nom, mIA.SelectedIDs(0) + 1, mVV.mVar.mType, mVV.VValue.Text)
                        End If
                    End If
                Next

                'on repasse sur la table pour appliquer les modifs sur toutes les lignes sélectionnéees
                UpdateTableFromDonneesSelection(mListeModifs)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' True as soon as one row control reports a change; False for an empty panel.
        ''' </summary>
        Private Function HasChanges() As Boolean
            For Each Ct As Control In Me.Panel1.Controls
                If TypeOf Ct Is Selrazo.Data.Formes.MyVariableValeurCheckCtrl Then
                    If CType(Ct, Selrazo.Data.Formes.MyVariableValeurCheckCtrl).HasChange Then Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Selected rows get the changed values and all other rows are copied unchanged into a
        ''' temporary file, which then replaces the table file.
        ''' </summary>
        Public Sub UpdateTableFromDonneesSelection(ByVal modifs As Data.Modifs)
            mIA.TableSELRAZO.CloseTable()
            ' The table's own variable set is reused as the value buffer for every modified row.
            Dim mVar As Selrazo.Parseur.MyVariables = mIA.TableSELRAZO.VariablesAttributs

            Dim FileOut As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_DonneesSelection", ".selrazo")
            Dim OutTable As New Selrazo.Data.MyTable
            OutTable.NouveauFichier = FileOut
            OutTable.InitTab(mVar)

            ' Row i is selected when ID i-1 is in SelectedIDs.
            For i As Integer = 1 To mIA.TableSELRAZO.N
                If mIA.SelectedIDs.Contains(i - 1) Then
                    'modify
                    Dim ligne() As String = mIA.TableSELRAZO.RecupLigneTexte(i)

                    For Each md As Selrazo.Data.Modif In modifs
                        ' Only the name, type and value of each change are used here, so the same
                        ' values go to every selected row.
                        Dim indice As Integer = OutTable.mVariables.IndiceVariable(md.mNom)
                        ' Date columns keep a number, "," or an empty value as given, turn a
                        ' parseable date into its OLE Automation serial (2000-01-01 becomes 36526,
                        ' formatted with the current culture), and blank anything else.
                        If Selrazo.Parseur.MyVariable.IsTypeDate(md.mTyp) Then
                            If IsNumeric(md.mValue) Then
                                ligne(indice) = md.mValue
                            ElseIf md.mValue = "," Or md.mValue = "" Then
                                ligne(indice) = md.mValue
                            ElseIf IsDate(md.mValue) Then
                                Dim da As Date = DateTime.Parse(md.mValue)
                                ligne(indice) = da.ToOADate.ToString
                            Else
                                ligne(indice) = ""
                            End If
                        Else
                            ligne(indice) = md.mValue
                        End If
                    Next

                    mVar.SetValues(ligne)
                    OutTable.RempliTab(mVar, True)
                Else
                    ' Unselected rows are copied from their raw record through RempliBrut.
                    OutTable.RempliBrut(mIA.TableSELRAZO.RecupLigne(i))
                End If
            Next
            OutTable.RempliFin()
            OutTable.CloseTable()

            ' The source table is closed before its file is overwritten by the rewritten copy.
            Me.mIA.TableSELRAZO.CloseTable()
            System.IO.File.Copy(OutTable.Fichier, Me.mIA.TableSELRAZO.Fichier, True)
            System.IO.File.Delete(OutTable.Fichier)
            ' The map and data views are rebound so they read the new file.
            mIA.CarteControl.DCBind()
            mIA.DataBind(True)
        End Sub

#End Region

    End Class

End Namespace
