#Region "Imports"
Imports System.Drawing.Drawing2D
#End Region

Public Interface IBord

    ''' <summary>
    ''' Members carry explicit numbers out of declaration order, so each number, not the
    ''' position, identifies a style. An unset TypeBordure is 0, RouteSimple.
    ''' </summary>
    Enum TypeBordure
        RouteSimple = 0
        ' The name the borders of 008 give the plain line.
        Defaut = RouteSimple
        RouteSimplePointille = 4
        VoieFerre = 2
        ZigZag = 6
        RouteDouble = 3
        RouteDoublePointille = 5
        RouteDoubleAlterne = 8
        RouteDoubleSimpleEtPointille = 9
        RouteDoubleSimpleEtPointilleAlterne = 10
        Autoroute = 1
        AutoroutePointille = 7
        AutorouteSimpleEtPointille = 11
        Frontiere = 12
    End Enum

    Property DWidth1() As Single ' Épaisseur du trait 1
    Property Espace1() As Single ' Epaisseur de l'espace intérieur
    Property DWidth2() As Single ' Épaisseur du trait 2
    Property Espace2() As Single ' Espace Trait 2 et trait 1
    Property Color1() As Color ' Couleur du trait 1
    Property Color2() As Color ' Couleur du trait 2
    Property Opacite() As Integer ' Opacité du trait
    Property Tension() As Integer ' Type d'arrondi
    Property EspaceDot() As Single ' Longueur de l'espacement du tiret
    Property LongueurDot() As Single ' Longueur du tiret
    Property Pointille() As DashCap ' Forme des extrémités des tirets : Flat, Round, Triangle
    Property IsBord() As Boolean ' Déterminer si la bordure est visible
    Property Type() As TypeBordure ' Type de bordure

    Sub Inflate(ByVal Rapport As Single) ' Rapport de changement d'échelle
    Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean)
End Interface
