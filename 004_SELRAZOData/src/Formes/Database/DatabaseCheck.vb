' Provides a dialog that creates or edits a check constraint on a database table. On load it looks
' up the constraint by ID in the database's check-constraint collection. If that lookup gives
' Nothing, it builds a new constraint with a free key name and ID. The OK button validates the
' name and text and writes them into the constraint. It then adds the constraint to the collection
' if it is not yet registered and saves the system file. An assistant dialog can fill the
' constraint text from the table's variables.
Imports Selrazo.Data.Database
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Namespace Formes.Database
Public Class DatabaseCheck
  Inherits MyToolBoxStyle

  Public CK As MyCheckConstraint
  Public mDB As MyDatabase
  Public mDBTable As MyDatabaseTable
  ''' <summary>
  ''' Stays -1 with the two-argument constructor, so the load handler's lookup decides whether a new
  ''' constraint is built.
  ''' </summary>
  Public mID As Integer = -1
  ''' <summary>
  ''' True until loading ends, so check events raised while the list is filled are ignored.
  ''' </summary>
  Dim Lock As Boolean = True
  Dim mVar As New MyVariable

  Public Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable)

    ' Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    Me.mDB = DB
    Me.mDBTable = DBTable
  End Sub
  Public Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable, ByVal ID As Integer)

    ' Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    Me.mDB = DB
    Me.mDBTable = DBTable
    mID = ID
  End Sub

  Private Sub DatabasePrimary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    CK = mDB.CheckConstraints(mID)

    If CK Is Nothing Then
      Dim keyname As String = mDB.CheckConstraints.GetFreeKeyName(mDBTable.TableName)
      NomCle.Text = keyname
      CK = New MyCheckConstraint(mDBTable.DataBase, mDB.CheckConstraints.GetFreeID, keyname, mDBTable.ID, "")
    Else
      NomCle.Text = CK.KeyName
    End If
    If mDBTable.Table IsNot Nothing Then
      Me.MyListe.Open(mDBTable.Table.mVariables)
      ' Only an already registered constraint shows its text; a new one starts empty.
      If mDB.CheckConstraints.KeyExiste(CK.ID_OBJECT) = True Then
        Me.Valeurdefaut.Text = CK.CheckConstraint
      End If
    End If
    Lock = False
  End Sub
  Private Sub MyListe_CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl) Handles MyListe.CheckChanged
    If Lock = True Then Exit Sub
    If Sender.Checked = True Then
      mVar = Sender.mVar
    Else
      mVar = Nothing
    End If
  End Sub
  Private Function CheckKey() As Boolean
    If NomCle.Text = "" Then
      MsgBox("Vous devez indiquer un nom de clé.", MsgBoxStyle.Information, "Contrainte d'intégrité")
      Return False
    End If
    If Valeurdefaut.Text = "" Then
      MsgBox("Vous devez indiquer une contrainte.", MsgBoxStyle.Information, "Contrainte d'intégrité")
      Return False
    End If
    ' Uniqueness is tested only when the name differs from the current one, against both foreign
    ' keys and check constraints.
    If CK IsNot Nothing AndAlso CK.KeyName <> NomCle.Text AndAlso (mDBTable.DataBase.ForeignKeys.KeyNameExiste(NomCle.Text) = True OrElse mDBTable.DataBase.CheckConstraints.KeyNameExiste(NomCle.Text) = True) Then
      MsgBox("La clé " & NomCle.Text & " existe déjà dans la base", MsgBoxStyle.Information, "Contrainte d'intégrité")
      Return False
    End If
    Return True
  End Function
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    If CheckKey() = False Then Exit Sub
    CK.KeyName = NomCle.Text
    CK.CheckConstraint = Valeurdefaut.Text

    ' An existing constraint was changed in place above; only a new one needs adding.
    If mDBTable.DataBase.CheckConstraints.KeyExiste(CK.ID_OBJECT) = False Then
      mDBTable.DataBase.CheckConstraints.Add(CK.ID_OBJECT, CK)
    End If

    ' Saving after the add makes the file include a new constraint.
    mDBTable.DataBase.CheckConstraints.SaveSystemFile()

    Me.DialogResult = System.Windows.Forms.DialogResult.OK

  End Sub
  Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
  End Sub
  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    ' The assistant needs the table's variables, so without a table nothing happens.
    If mDBTable Is Nothing = True OrElse mDBTable.Table Is Nothing = True Then Exit Sub
    Dim mfrm As New AssistPHRASE(mDBTable.Table.mVariables)
    If mfrm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
      Me.Valeurdefaut.Text = mfrm.TextCmd.Text
    End If
  End Sub
End Class
End Namespace
