' Partial class of the map collection that lays out its entries in the layer list, opens the zone
' drawing form to add or edit items, and reaches its database through a chain of properties.
' DatabaseTable depends on TableSELRAZO, Database on DatabaseTable, and Requetes on Database, so
' each link yields Nothing once an earlier one is missing. Most user actions go through the
' attached CartesControl mP, which supplies the parent form, the current selection, repainting and
' the expiry check.
Imports SELRAZO.Carte.Formes.Dessin.Cartes
Imports System.IO
Imports SELRAZO.Utilities
Namespace Base
Partial Public Class MyCartes
    Inherits System.Collections.CollectionBase
    Implements System.ICloneable, System.IDisposable, System.Runtime.Serialization.ISerializable, Divers.ICalque, Divers.IDiscretisable, Divers.IAttributable, Divers.ILegendable, Divers.IEtiquettable, Divers.IDrawable, Divers.IRapportable, Divers.IRequetable, SELRAZO.Utilities.Tableaux.ITableauAble, Divers.ICarte


    ''' <summary>
    ''' Row IDs gathered by AddFilesID and exposed through FilesID; like the fields below, both
    ''' attributes keep it out of serialization.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public mFileIDs As SELRAZO.Config.Index.MyRowIDArray
    ''' <summary>
    ''' Owning control; AddNewItem and the ModifyItem overloads dereference it without a check,
    ''' while Invalidate and IsExpire treat Nothing as "not attached".
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public mP As CartesControl

    <NonSerialized()> <NonSerialisable()> Public TaSELRAZO As SELRAZO.Data.MyTable

    ''' <summary>
    ''' Fixed 36-unit header plus one 16-unit row per option, e.g. 3 options give 36 + 48 = 84.
    ''' </summary>
    Public Function CalqueHeight() As Short Implements Divers.ICalque.CalqueHeight
        Return 36 + 16 * CalqueNbOption()
    End Function
    Public Function CalqueOptionHeight() As Short Implements Divers.ICalque.CalqueOptionHeight
        Return 16
    End Function

    ''' <summary>
    ''' Inverse of the row layout: x = 70 gives Int(34 / 16) = 2, and any x below 36 floors to a
    ''' negative index such as -1.
    ''' </summary>
    Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Divers.ICalque.CalqueIndexFromX
        Return Int((x - 36) / 16)
    End Function



    ''' <summary>
    ''' The form is shown modelessly, so this returns before the new item is drawn.
    ''' </summary>
    Public Sub AddNewItem() Implements Divers.IDrawable.AddNewItem
        Dim mFormDessinValue As DessinZonesIdentifiant
        mFormDessinValue = New DessinZonesIdentifiant(mP.AppliForm, mP)
        mFormDessinValue.Show()
    End Sub

    ''' <summary>
    ''' Unknown IDs are ignored silently, with no message.
    ''' </summary>
    Public Sub ModifyItem(ByVal ID As String) Implements Divers.IDrawable.ModifyItem
        If Me.IDExiste(ID) Then
            Dim mFormDessinValue As DessinZonesIdentifiant
            mFormDessinValue = New DessinZonesIdentifiant(mP.AppliForm, mP, ID)
            mFormDessinValue.Show()
        End If
    End Sub
    ''' <summary>
    ''' The first selected entry is looked up through Item and its ID handed to the overload above,
    ''' which still checks IDExiste.
    ''' </summary>
    Public Sub ModifyItem() Implements Divers.IDrawable.ModifyItem
        If mP.mSelectedIDs.Count <> 0 Then
            If mP.mSelectedIDs.Count = 1 Then
                Me.ModifyItem(Me.Item(mP.mSelectedIDs(0)).ID)
            Else
                ' More than one selection is refused, because the form edits a single polygon.
                MsgBox("Vous devez sélectionner un et un seul polygone pour modifier le dessin", MsgBoxStyle.Information, "Modification")
            End If
        Else
            MsgBox("Vous devez sélectionner un polygone pour modifier le dessin", MsgBoxStyle.Information, "Modification")
        End If
    End Sub

    Public ReadOnly Property Database() As SELRAZO.Data.Database.MyDatabase
        Get
            If Me.DatabaseTable IsNot Nothing Then
                Database = DatabaseTable.DataBase
            Else
                Database = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property IsDatabaseTable() As Boolean
        Get
            IsDatabaseTable = Me.TableSELRAZO IsNot Nothing AndAlso TableSELRAZO.IsDataBaseTable
        End Get
    End Property
    Public ReadOnly Property DatabaseTable() As SELRAZO.Data.Database.MyDatabaseTable
        Get
            If Me.IsDatabaseTable Then
                DatabaseTable = Me.TableSELRAZO.DataBaseTable
            Else
                DatabaseTable = Nothing
            End If
        End Get
    End Property


    <NonSerialized()> <NonSerialisable()> Private mDV As SELRAZO.Data.Formes.Database.DatabaseDonneeView
    ''' <summary>
    ''' Without a database the getter returns Nothing and the setter discards the value.
    ''' </summary>
    Public Property Requetes() As SELRAZO.Data.Database.MyDatabaseRequetes
        Get
            If Database IsNot Nothing Then
                Requetes = Database.Requetes
            Else
                Requetes = Nothing
            End If
        End Get
        Set(ByVal Value As SELRAZO.Data.Database.MyDatabaseRequetes)
            If Database IsNot Nothing Then
                Database.Requetes = Value
            End If
        End Set
    End Property
    Public Property DonneesView() As SELRAZO.Data.Formes.Database.DatabaseDonneeView
        Get
            DonneesView = mDV
        End Get
        Set(ByVal Value As SELRAZO.Data.Formes.Database.DatabaseDonneeView)
            mDV = Value
        End Set
    End Property

    Public Sub SetProprietesRequetes() Implements Divers.IRequetable.SetProprietesRequetes
        ' With a database table, the query dialog opens modally; otherwise, if a TaSELRAZO table
        ' is loaded, the user may create a database in the directory holding its file; with
        ' neither, nothing happens.
        If DatabaseTable IsNot Nothing Then
            Dim mFQ As SELRAZO.Data.Formes.Database.Requetes
            mFQ = New SELRAZO.Data.Formes.Database.Requetes(DatabaseTable, Requetes)
            mFQ.ShowDialog()
        ElseIf TaSELRAZO IsNot Nothing Then
            If MsgBox("Voulez-vous créer une base de données à partir du répertoire du fond de carte ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                Dim mFI As System.IO.FileInfo
                mFI = New System.IO.FileInfo(TaSELRAZO.Fichier)
                SELRAZO.Data.Declarations.DataBases.SetProprietes(mFI.DirectoryName)
            End If
        End If
    End Sub


    Public Property BmpListe() As Tableaux.IBmpListe Implements Tableaux.ITableauAble.BmpListe
        Get
            BmpListe = ListeBMP
        End Get
        Set(ByVal value As Tableaux.IBmpListe)
            ListeBMP = value
        End Set
    End Property

    Public Property FilesID() As Config.Index.MyRowIDArray Implements Tableaux.ITableauAble.FilesID
        Get
            Return mFileIDs
        End Get
        Set(ByVal value As Config.Index.MyRowIDArray)
            mFileIDs = value
        End Set
    End Property
    Public Sub AddFilesID(R As System.Drawing.Rectangle) Implements Tableaux.ITableauAble.AddFilesID
        ' Union adds the IDs covered by R to those already held instead of replacing them, so the
        ' set only grows across calls.
        mFileIDs = SELRAZO.Config.Index.MyRowIDArray.Union(mFileIDs, Divers.MyBMPCalques.GetFileIDs(mWidth, mHeight, R))
    End Sub

    Public Sub Invalidate()
        ' Repaints only when attached to a control.
        If mP IsNot Nothing Then
            mP.P.Invalidate()
        End If
    End Sub

    Public Function IsExpire(ByVal CheckComplet As Boolean) As Boolean Implements Divers.ICarte.IsExpire
        ' A collection with no control reports itself as expired, whatever CheckComplet is.
        If Me.mP Is Nothing Then
            Return True
        Else
            Return mP.IsExpire(CheckComplet)
        End If
    End Function

End Class
End Namespace
