Namespace Tsp
    ''' <summary>
    ''' One tour of the cities: item i holds the two neighbours of city i in the ring (-1 while it is
    ''' not linked). Fitness is the length of the ring, lower is better.
    ''' </summary>
    Public Class Tour
        Inherits List(Of Link)
        Private mFitness As Double = 0

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
            For i As Integer = 0 To capacity - 1
                Dim l As New Link
                l.Connection1 = -1
                l.Connection2 = -1
                Add(l)
            Next
        End Sub

        Public ReadOnly Property Fitness() As Double
            Get
                Return mFitness
            End Get
        End Property

        ''' <summary>
        ''' Each leg is met from both of its ends, so each end counts half of it.
        ''' </summary>
        Public Sub DetermineFitness(ByVal cities As Cities)
            mFitness = 0
            For i As Integer = 0 To Count - 1
                mFitness += (cities(i).Distances(Me(i).Connection1) + cities(i).Distances(Me(i).Connection2)) / 2
            Next
        End Sub

        ''' <summary>
        ''' The cities in ring order, starting at city 0.
        ''' </summary>
        Friend Function Ordre() As List(Of Integer)
            Dim l As New List(Of Integer)
            Dim Precedent As Integer = -1
            Dim Courant As Integer = 0
            For i As Integer = 0 To Count - 1
                l.Add(Courant)
                Dim Suivant As Integer = Me(Courant).Connection1
                If Suivant = Precedent Then Suivant = Me(Courant).Connection2
                Precedent = Courant
                Courant = Suivant
            Next
            Return l
        End Function

        Friend Shared Function DepuisOrdre(ByVal o As List(Of Integer), ByVal cities As Cities) As Tour
            Dim t As New Tour(o.Count)
            For i As Integer = 0 To o.Count - 1
                Dim Suivant As Integer = o((i + 1) Mod o.Count)
                t(o(i)).Connection2 = Suivant
                t(Suivant).Connection1 = o(i)
            Next
            t.DetermineFitness(cities)
            Return t
        End Function

        ''' <summary>
        ''' Order crossover: the child keeps a stretch of parent1's ring and takes the other cities
        ''' in parent2's order. With a chance of mutation percent, a stretch of the child is then
        ''' turned round.
        ''' </summary>
        Friend Shared Function Croise(ByVal parent1 As Tour, ByVal parent2 As Tour, ByVal cities As Cities, ByVal rand As Random, ByVal mutation As Integer) As Tour
            Dim o1 As List(Of Integer) = parent1.Ordre
            Dim o2 As List(Of Integer) = parent2.Ordre
            Dim n As Integer = o1.Count
            Dim Debut As Integer = rand.Next(n)
            Dim Longueur As Integer = rand.Next(n)
            Dim Pris(n - 1) As Boolean
            Dim Enfant As New List(Of Integer)
            For i As Integer = 0 To Longueur - 1
                Dim v As Integer = o1((Debut + i) Mod n)
                Enfant.Add(v)
                Pris(v) = True
            Next
            For Each v As Integer In o2
                If Not Pris(v) Then Enfant.Add(v)
            Next
            If rand.Next(100) < mutation Then
                Dim a As Integer = rand.Next(n)
                Dim b As Integer = rand.Next(n)
                Enfant.Reverse(Math.Min(a, b), Math.Abs(a - b) + 1)
            End If
            Return DepuisOrdre(Enfant, cities)
        End Function
    End Class

    ''' <summary>
    ''' Genetic tour search: a random population is bred by tournaments of groupSize tours; the two
    ''' best of a group give two children that replace its two worst. It stops after
    ''' maxGenerations generations or when Halt is set.
    ''' </summary>
    Public Class Tsp
        Public maxGenerations As Integer = 100000
        Public numberOfCloseCities As Integer = 5
        Public Halt As Boolean = False
        Private Const populationSize As Integer = 200
        Private Const groupSize As Integer = 5
        Private Const mutation As Integer = 50
        Private Const chanceToUseCloseCity As Integer = 90

        Public Event foundNewBestTour(ByVal sender As Object, ByVal e As TspEventArgs)
        Public Event Iteration(ByVal sender As Object, ByVal e As TspEventArgs)

        Public Sub Begin(ByVal cityList As Cities)
            Dim rand As New Random
            Dim population As New Population
            population.CreateRandomPopulation(populationSize, cityList, rand, chanceToUseCloseCity)
            RaiseEvent foundNewBestTour(Me, New TspEventArgs(cityList, population.BestTour, 0, False))

            Dim generation As Integer = 0
            Dim Groupe As New List(Of Integer)
            While generation < maxGenerations AndAlso Not Halt
                generation += 1
                Groupe.Clear()
                While Groupe.Count < groupSize
                    Dim i As Integer = rand.Next(population.Count)
                    If Not Groupe.Contains(i) Then Groupe.Add(i)
                End While
                Groupe.Sort(Function(a As Integer, b As Integer) population(a).Fitness.CompareTo(population(b).Fitness))

                Dim Enfant1 As Tour = Tour.Croise(population(Groupe(0)), population(Groupe(1)), cityList, rand, mutation)
                Dim Enfant2 As Tour = Tour.Croise(population(Groupe(1)), population(Groupe(0)), cityList, rand, mutation)
                population(Groupe(groupSize - 1)) = Enfant1
                population(Groupe(groupSize - 2)) = Enfant2
                For Each t As Tour In New Tour() {Enfant1, Enfant2}
                    If t.Fitness < population.BestTour.Fitness Then
                        population.BestTour = t
                        RaiseEvent foundNewBestTour(Me, New TspEventArgs(cityList, t, generation, False))
                    End If
                Next
                RaiseEvent Iteration(Me, New TspEventArgs(cityList, population.BestTour, generation, False))
            End While
            RaiseEvent foundNewBestTour(Me, New TspEventArgs(cityList, population.BestTour, generation, True))
        End Sub
    End Class
End Namespace
