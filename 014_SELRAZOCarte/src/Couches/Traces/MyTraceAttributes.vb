' Keeps the per-point attribute series of a GPS trace, keyed by name in a MySeries collection, and
' keeps them index-aligned so that row i across ALTITUDE, HEURE and FREQUENCE describes one point.
' The three base series come either from the list constructor or from lazy creation in the first
' AddRow or InsertRow. The typed indexed properties then read or write one value by series key and
' row. The point-based AddRow and InsertRow take altitude from MyTraceGPS and reuse the last row's
' time and frequency. View lets the user edit the series in a dialog and copies the edits back
' only when the checks pass.
Imports Selrazo.Utilities
Imports Selrazo.Parseur.MyVariable

Namespace Couches.Traces
    Public Class MyTraceAttributes
        Implements ICloneable

        ''' <summary>
        ''' Series keyed by name; it is public, so callers can add or replace series directly as
        ''' well as through the default indexer.
        ''' </summary>
        Public mSeries As New MySeries
        ''' <summary>
        ''' Set once the three base series exist, so the lazy creation in AddRow and InsertRow runs
        ''' only once.
        ''' </summary>
        Private mIsInit As Boolean = False

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Altitudes As ArrayList, ByVal Heures As ArrayList, ByVal Frequences As ArrayList)
            ' One timestamp is taken before the loop, so every missing hour gets the same current
            ' time; the caller's Heures list is changed in place.
            Dim mT1 As Date = Now
            For i As Integer = 0 To Heures.Count - 1
                If Heures(i) Is Nothing Then
                    Heures(i) = mT1
                End If
            Next
            Dim mSerieA As New MySerie("ALTITUDE", TypeDeVariable.Numeric, "0.0 m", "", Altitudes)
            ' Count uses TEMPS, the elapsed times that the trace builds from HEURE.
            Dim mSerieH As New MySerie("HEURE", TypeDeVariable.Datetime, "HH:mm", "", Heures)
            Dim mSerieF As New MySerie("FREQUENCE", TypeDeVariable.Int32, "0", "", Frequences)
            mSeries.Add(mSerieA)
            mSeries.Add(mSerieH)
            mSeries.Add(mSerieF)
            mIsInit = True
        End Sub

        ''' <summary>
        ''' Default indexer: attrs("PENTE") gets or replaces a whole series by name.
        ''' </summary>
        Default Public Property Serie(ByVal Key As String) As MySerie
            Get
                Return mSeries(Key)
            End Get
            Set(value As MySerie)
                mSeries(Key) = value
            End Set
        End Property

        ''' <summary>
        ''' The TEMPS, DISTANCE, PENTE and VITESSE properties read series that neither the
        ''' constructor nor AddRow creates, so those keys must already be in mSeries before use.
        ''' </summary>
        Public Property Temps(ByVal index As Integer) As Date
            Get
                Return mSeries("TEMPS")(index).mValeur
            End Get
            Set(ByVal value As Date)
                mSeries("TEMPS")(index).mValeur = value
            End Set
        End Property

        Public Property Heure(ByVal index As Integer) As Date
            Get
                Return mSeries("HEURE")(index).mValeur
            End Get
            Set(ByVal value As Date)
                mSeries("HEURE")(index).mValeur = value
            End Set
        End Property

        Public Property Altitude(ByVal index As Integer) As Double
            Get
                Return mSeries("ALTITUDE")(index).mValeur
            End Get
            Set(ByVal value As Double)
                mSeries("ALTITUDE")(index).mValeur = value
            End Set
        End Property

        Public Property Frequence(ByVal index As Integer) As Integer
            Get
                Return mSeries("FREQUENCE")(index).mValeur
            End Get
            Set(ByVal value As Integer)
                mSeries("FREQUENCE")(index).mValeur = value
            End Set
        End Property

        Public Property Distance(ByVal index As Integer) As Double
            Get
                Return mSeries("DISTANCE")(index).mValeur
            End Get
            Set(ByVal value As Double)
                mSeries("DISTANCE")(index).mValeur = value
            End Set
        End Property

        Public Property Pente(ByVal index As Integer) As Double
            Get
                Return mSeries("PENTE")(index).mValeur
            End Get
            Set(ByVal value As Double)
                mSeries("PENTE")(index).mValeur = value
            End Set
        End Property

        Public Property Vitesse(ByVal index As Integer) As Double
            Get
                Return mSeries("VITESSE")(index).mValeur
            End Get
            Set(ByVal value As Double)
                mSeries("VITESSE")(index).mValeur = value
            End Set
        End Property

        ''' <summary>
        ''' Enumerates mSeries as DictionaryEntry pairs and returns only the values, in enumeration
        ''' order; the list is new, but it holds the same MySerie objects kept here.
        ''' </summary>
        Public Function GetListe() As List(Of MySerie)
            Dim result As New List(Of MySerie)
            For Each element As DictionaryEntry In mSeries
                result.Add(element.Value)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Appends one value to each base series, creating them empty on first use. Each number
        ''' goes through ToString and is rebuilt as a MyValue of the series' own type mT; the
        ''' point-based overload passes Time as an OLE Automation date number.
        ''' </summary>
        Public Sub AddRow(ByVal Altitude As Double, ByVal Time As Double, ByVal Freq As Integer)
            If mIsInit = False Then
                Dim mSerieA As New MySerie("ALTITUDE", TypeDeVariable.Numeric, "0.0 m", "", New ArrayList)
                Dim mSerieT As New MySerie("HEURE", TypeDeVariable.Datetime, "HH:mm", "", New ArrayList)
                Dim mSerieF As New MySerie("FREQUENCE", TypeDeVariable.Int32, "0", "", New ArrayList)
                mSeries.Add(mSerieA)
                mSeries.Add(mSerieT)
                mSeries.Add(mSerieF)
                mIsInit = True
            End If
            ' Only the three base series grow here; any other series in mSeries keeps its length,
            ' while RemoveRow shrinks every series.
            mSeries("ALTITUDE").Add(New MyValue(Altitude.ToString(), mSeries("ALTITUDE").mT))
            mSeries("HEURE").Add(New MyValue(Time.ToString(), mSeries("HEURE").mT))
            mSeries("FREQUENCE").Add(New MyValue(Freq.ToString(), mSeries("FREQUENCE").mT))
        End Sub

        ''' <summary>
        ''' Builds a row for a map point: altitude is looked up from the point's X and Y, and time
        ''' and frequency start as now and 0.
        ''' </summary>
        Public Sub AddRow(ByVal ll As Parseur.GeoProjections.MyTriPoint)
            Dim myAltitude As Double = MyTraceGPS.getAltitude(ll.X, ll.Y)
            Dim myTemps As Double = Now.ToOADate
            Dim myFrequence As Integer = 0
            ' Only ALTITUDE is checked for rows before HEURE and FREQUENCE are read at their own
            ' last index.
            If mSeries.Contains("ALTITUDE") AndAlso mSeries("ALTITUDE").Count() > 0 Then
                ' With existing rows, the new point repeats the last row's values: if the last row
                ' holds HEURE 45000.5 and FREQUENCE 142, the new row gets 45000.5 and 142 with its
                ' own altitude.
                myTemps = mSeries("HEURE")(mSeries("HEURE").Count - 1).Valeur
                myFrequence = mSeries("FREQUENCE")(mSeries("FREQUENCE").Count - 1).Valeur
            End If
            AddRow(myAltitude, myTemps, myFrequence)
        End Sub

        Public Sub InsertRow(ByVal Index As Integer, ByVal ll As Parseur.GeoProjections.MyTriPoint)
            Dim myAltitude As Double = MyTraceGPS.getAltitude(ll.X, ll.Y)
            Dim myTemps As Double = Now.ToOADate
            Dim myFrequence As Integer = 0
            ' As in AddRow, the copied time and frequency come from the last row, not from the
            ' rows around Index.
            If mSeries.Contains("ALTITUDE") AndAlso mSeries("ALTITUDE").Count() > 0 Then
                myTemps = mSeries("HEURE")(mSeries("HEURE").Count - 1).Valeur
                myFrequence = mSeries("FREQUENCE")(mSeries("FREQUENCE").Count - 1).Valeur
            End If
            InsertRow(Index, myAltitude, myTemps, myFrequence)
        End Sub

        ''' <summary>
        ''' Inserts at the same Index in all three base series so they stay aligned, creating the
        ''' series first if needed, as AddRow does.
        ''' </summary>
        Public Sub InsertRow(ByVal Index As Integer, ByVal Altitude As Double, ByVal Time As Double, ByVal Freq As Integer)
            If mIsInit = False Then
                Dim mSerieA As New MySerie("ALTITUDE", TypeDeVariable.Numeric, "0.0 m", "", New ArrayList)
                Dim mSerieH As New MySerie("HEURE", TypeDeVariable.Datetime, "HH:mm", "", New ArrayList)
                Dim mSerieF As New MySerie("FREQUENCE", TypeDeVariable.Int32, "0", "", New ArrayList)
                mSeries.Add(mSerieA)
                mSeries.Add(mSerieH)
                mSeries.Add(mSerieF)
                mIsInit = True
            End If
            mSeries("ALTITUDE").Insert(Index, New MyValue(Altitude.ToString(), mSeries("ALTITUDE").mT))
            mSeries("HEURE").Insert(Index, New MyValue(Time.ToString(), mSeries("HEURE").mT))
            mSeries("FREQUENCE").Insert(Index, New MyValue(Freq.ToString(), mSeries("FREQUENCE").mT))
        End Sub

        ''' <summary>
        ''' Removes the entry at Index from every series in mSeries, working directly on each
        ''' series' mValues list.
        ''' </summary>
        Public Sub RemoveRow(ByVal Index As Integer)
            Dim oSerie As MySerie
            For Each de As DictionaryEntry In mSeries
                oSerie = de.Value
                oSerie.mValues.RemoveAt(Index)
            Next
        End Sub

        ''' <summary>
        ''' The row count is the length of TEMPS, not of the base series.
        ''' </summary>
        Public Function Count() As Int32
            Return mSeries("TEMPS").Count()
        End Function


        ''' <summary>
        ''' Permet de visualiser et modifier les séries de cette trace GPS
        ''' </summary>
        Public Function View() As Boolean
            ' Names are captured before the dialog so the check after it can tell whether any
            ' existing series was renamed or removed; the form is barred from changing rows or
            ' columns.
            Dim mItemsList As List(Of String) = mSeries.GetListeSeries()
            Dim mForm As New Selrazo.Utilities.Formes.Proprietes.DataSerie(mSeries)
            mForm.mCanChangeRows = False
            mForm.mCanChangeCols = False
            Dim mResult As Boolean = False
            If mForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                mResult = True
                Dim mNewItemsList As List(Of String) = mForm.mSeries.GetListeSeries()
                ' The result falls to False at the first original name missing from the edited
                ' set. With no name missing it stays True even when the TEMPS counts differ, and
                ' in that case nothing is copied back.
                For i As Integer = 0 To mItemsList.Count - 1
                    If mNewItemsList.Contains(mItemsList(i)) = False Then
                        mResult = False
                        MsgBox("Vous ne pouvez pas changer le nom ou supprimer des attributs existants.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Attributs")
                        Exit For
                    End If
                Next
                If mResult AndAlso mSeries("TEMPS").Count = mForm.mSeries("TEMPS").Count Then
                    ' A clone of the dialog's series replaces mSeries, so later changes to the
                    ' form's collection do not reach this object.
                    mSeries = mForm.mSeries.clone()
                End If
            End If
            Return mResult
        End Function

        ''' <summary>
        ''' The series are copied and mIsInit is carried over to the copy.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim result As New MyTraceAttributes
            result.mSeries = mSeries.clone()
            result.mIsInit = mIsInit
            Return result
        End Function

    End Class
End Namespace
