' Holds the data for a travelling-salesman search over a set of cities. Cities holds the points
' and fills each City's Distances row either from straight-line geometry or from a
' DistanceMatrixResults lookup. Each City then picks its nearest neighbours into CloseCities.
' Population uses those neighbour lists to build random closed tours, scoring each and keeping the
' one with the lowest fitness. TspEventArgs carries the city list, best tour and generation to
' event handlers.
Imports System.Data

Namespace Tsp
    Public Class Cities
        Inherits List(Of City)

        ''' <summary>
        ''' Fills each city's Distances with the Euclidean distance to every city in list order,
        ''' itself included at 0, so Distances(i) pairs with Me(i). Neighbours are chosen only after
        ''' every row is complete.
        ''' </summary>
        Public Sub CalculateCityDistances(ByVal numberOfCloseCities As Integer)
            For Each thisCity As City In Me
                thisCity.Distances.Clear()
                For i As Integer = 0 To Count - 1
                    thisCity.Distances.Add(Math.Sqrt((Math.Pow(thisCity.Location.X - Me(i).Location.X, 2) + Math.Pow(thisCity.Location.Y - Me(i).Location.Y, 2))))
                Next
            Next

            For Each thisCity As City In Me
                thisCity.FindClosestCities(numberOfCloseCities)
            Next
        End Sub
        ''' <summary>
        ''' Builds the same per-position rows from a service result, matched on City.Index in either
        ''' direction. A pair with no entry gets Double.MaxValue, so it is never picked as a close
        ''' city.
        ''' </summary>
        Public Sub SetDistanceMatrix(ByVal R As DistanceMatrixResults, ByVal numberOfCloseCities As Integer)
            For Each thisCity As City In Me
                thisCity.Distances.Clear()
                For i As Integer = 0 To Count - 1
                    Dim lCit As City = Me.Item(i)
                    Dim dd As DistanceMatrixResult = R.GetDistanceMatrixResult(thisCity.Index, lCit.Index)
                    If dd IsNot Nothing Then
                        thisCity.Distances.Add(dd.Distance)
                    Else : thisCity.Distances.Add(Double.MaxValue)
                    End If
                Next
            Next

            For Each thisCity As City In Me
                thisCity.FindClosestCities(numberOfCloseCities)
            Next
        End Sub
        ''' <summary>
        ''' Replaces the list with the rows of the first table read from the XML file, taking
        ''' columns X and Y as integers in the current culture; each city's index is its position:
        ''' 0, 1, 2 and so on. The DataSet is disposed even if reading fails, and in that case the
        ''' list stays cleared.
        ''' </summary>
        Public Sub OpenCityList(ByVal fileName As String)
            Dim ds As New DataSet
            Try
                Clear()
                ds.ReadXml(fileName)

                For Each dr As DataRow In ds.Tables(0).Rows
                    Add(New City(Count, Convert.ToInt32(dr("X"), Globalization.CultureInfo.CurrentCulture), Convert.ToInt32(dr("Y"), Globalization.CultureInfo.CurrentCulture)))
                Next
            Finally
                ds.Dispose()
            End Try
        End Sub
    End Class
    Public Class City
        ''' <summary>
        ''' Stays -1 until a constructor sets it; FindClosestCities uses it to skip the city's own
        ''' position in Distances.
        ''' </summary>
        Private mIndex As Integer = -1
        Private mLocation As Parseur.GeoProjections.MyTriPoint
        Private mDistances As New List(Of Double)
        Private mCloseCities As New List(Of Integer)


        Public Sub New(ByVal index As Integer, ByVal x As Double, ByVal y As Double)
            mLocation = New Parseur.GeoProjections.MyTriPoint(x, y, 0)
            mIndex = index
        End Sub

        Public Sub New(ByVal index As Integer, ByVal pt As Parseur.GeoProjections.MyTriPoint)
            mLocation = pt
            mIndex = index
        End Sub

        Public Property Index() As Integer
            Get
                Return mIndex
            End Get
            Set(ByVal value As Integer)
                mIndex = value
            End Set
        End Property
        Public Property Location() As Parseur.GeoProjections.MyTriPoint
            Get
                Return mLocation
            End Get
            Set(ByVal value As Parseur.GeoProjections.MyTriPoint)
                mLocation = value
            End Set
        End Property
        Public Property Distances() As List(Of Double)
            Get
                Return mDistances
            End Get
            Set(ByVal value As List(Of Double))
                mDistances = value
            End Set
        End Property
        Public ReadOnly Property CloseCities() As List(Of Integer)
            Get
                Return mCloseCities
            End Get
        End Property

        ''' <summary>
        ''' Repeatedly takes the smallest remaining distance from a copy, skipping the city's own
        ''' index, then marks that entry used with Double.MaxValue. With Distances [0, 5, 2, 9],
        ''' index 0 and a request for 2, the result is [2, 1]. The count is capped at
        ''' Distances.Count - 1, and the loop stops early once only Double.MaxValue entries remain.
        ''' </summary>
        Public Sub FindClosestCities(ByVal numberOfCloseCities As Integer)
            Dim j As Integer = 0

            Dim tempDist(mDistances.Count - 1) As Double
            mDistances.CopyTo(tempDist)
            If numberOfCloseCities > mDistances.Count - 1 Then numberOfCloseCities = mDistances.Count - 1
            mCloseCities.Clear()
            For i As Integer = 0 To numberOfCloseCities - 1
                Dim dist As Double = Double.MaxValue
                For n As Integer = 0 To mDistances.Count - 1
                    If tempDist(n) < dist And n <> mIndex Then
                        dist = tempDist(n)
                        j = n
                    End If
                Next
                If dist = Double.MaxValue Then Exit For
                mCloseCities.Add(j)
                tempDist(j) = Double.MaxValue
            Next
        End Sub
    End Class
    Public Class DistanceMatrixResults
        Inherits List(Of DistanceMatrixResult)
        ''' <summary>
        ''' Returns the first entry linking i and j in either direction, or Nothing when there is
        ''' none, so the lookup treats the matrix as symmetric.
        ''' </summary>
        Public Function GetDistanceMatrixResult(ByVal i As Integer, ByVal j As Integer) As DistanceMatrixResult
            Return Find(Function(o As DistanceMatrixResult) (o.StartID = i And o.DestinationID = j) Or (o.StartID = j And o.DestinationID = i))
        End Function
    End Class
    Public Class DistanceMatrixResult
        Public StartID As Integer = 0
        Public DestinationID As Integer = 0
        Public Distance As Single = 0
        Public Temps As Single = 0

    End Class
    Public Class Link
        Private mConnection1 As Integer
        Private mConnection2 As Integer

        Public Property Connection1() As Integer
            Get
                Return mConnection1
            End Get
            Set(ByVal value As Integer)
                mConnection1 = value
            End Set
        End Property
        Public Property Connection2() As Integer
            Get
                Return mConnection2
            End Get
            Set(ByVal value As Integer)
                mConnection2 = value
            End Set
        End Property
    End Class
    Public Class Population
        Inherits List(Of Tour)
        ''' <summary>
        ''' Holds the lowest-fitness tour seen so far; CreateRandomPopulation replaces it only with
        ''' a tour of strictly lower fitness.
        ''' </summary>
        Private mBestTour As Tour = Nothing

        Public Property BestTour() As Tour
            Get
                Return mBestTour
            End Get
            Set(ByVal value As Tour)
                mBestTour = value
            End Set
        End Property

        ''' <summary>
        ''' Each tour starts at a random city and links cities one by one. A Connection2 other than
        ''' -1 marks a city already left, and the previous and first cities are refused, so picks
        ''' repeat until an unused city comes up. The pick comes from the previous city's non-empty
        ''' CloseCities with a chance of chanceToUseCloseCity percent. After Count - 1 links, the
        ''' last city joins back to the first, closing the cycle before fitness is computed.
        ''' </summary>
        Public Sub CreateRandomPopulation(ByVal populationSize As Integer, ByVal cityList As Cities, ByVal rand As Random, ByVal chanceToUseCloseCity As Integer)
            For i As Integer = 0 To populationSize - 1
                Dim t As Tour = New Tour(cityList.Count)

                Dim newCity As Integer
                Dim firstCity As Integer
                Dim previousCity As Integer
                firstCity = rand.Next(cityList.Count)
                previousCity = firstCity
                For j As Integer = 0 To cityList.Count - 1 - 1
                    Do While t(newCity).Connection2 <> -1 OrElse newCity = previousCity OrElse newCity = firstCity
                        If rand.Next(100) < chanceToUseCloseCity AndAlso cityList(previousCity).CloseCities.Count > 0 Then
                            newCity = cityList(previousCity).CloseCities(rand.Next(cityList(previousCity).CloseCities.Count))
                        Else
                            newCity = rand.Next(cityList.Count)
                        End If
                    Loop

                    t(previousCity).Connection2 = newCity
                    t(newCity).Connection1 = previousCity
                    previousCity = newCity
                Next

                t(previousCity).Connection2 = firstCity
                t(firstCity).Connection1 = previousCity

                t.DetermineFitness(cityList)

                Add(t)

                If mBestTour Is Nothing OrElse t.Fitness < mBestTour.Fitness Then mBestTour = t
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Carries search progress to event handlers: the city list and best tour are fixed at
    ''' construction, while Generation and Complete can still be changed.
    ''' </summary>
    Public Class TspEventArgs
        Inherits EventArgs

        Private mCityList As Cities
        Private mBestTour As Tour
        Private mGeneration As Integer
        Private mComplete As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal cityList As Cities, ByVal bestTour As Tour, ByVal generation As Integer, ByVal complete As Boolean)
            mCityList = cityList
            mBestTour = bestTour
            mGeneration = generation
            mComplete = complete
        End Sub

        Public ReadOnly Property CityList() As Cities
            Get
                Return mCityList
            End Get
        End Property
        Public ReadOnly Property BestTour() As Tour
            Get
                Return mBestTour
            End Get
        End Property
        Public Property Generation() As Integer
            Get
                Return mGeneration
            End Get
            Set(ByVal value As Integer)
                mGeneration = value
            End Set
        End Property
        Public Property Complete() As Boolean
            Get
                Return mComplete
            End Get
            Set(ByVal value As Boolean)
                mComplete = value
            End Set
        End Property
    End Class
End Namespace
