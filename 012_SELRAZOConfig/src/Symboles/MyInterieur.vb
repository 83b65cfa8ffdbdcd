Namespace Symboles
    Partial Public Class MyBackground
        Partial Public Class MyInterieur
            ''' <summary>
            ''' A new fill is visible, plain white at full opacity, with its gradient centre in the
            ''' middle.
            ''' </summary>
            Public Sub New()
                IsBack = True
                Col1 = Color.White
                Col2 = Color.Gray
                Opacite = 100
                BackDegrade = TypeDegrade.Aucun
                BackDegradeSigma = 0.5F
                BackDegradeVitesse = 0.5F
                Centre = New Point(50, 50)
            End Sub
        End Class
    End Class
End Namespace
