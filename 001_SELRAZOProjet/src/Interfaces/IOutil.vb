' Defines a tool as a node in a linked graph of tools, with a type, a group, a label, a position,
' bounds, drawing, validation and syntax output; tools can be cloned and disposed of. Links are
' created from each end through SetLienIN and SetLienOUT, which return a Boolean, and are removed
' with RemoveLienIn and RemoveLienOut. Loop start and end tools are recognised through
' isLoopDebutOutil and isLoopFinOutil, and getOutilBoucle returns a MyOutilBoucle.
Imports System.Drawing
Imports Selrazo.Projet.Outils
Namespace Interfaces
    Public Interface IOutil
        Inherits IDisposable, ICloneable
#Region "Proprietes"
        Property Parent() As MyOutils
        Property Groupe() As Declarations.GroupeOutil
        Property TailleIcon() As Integer
        Property Police() As Font
        Property IsCodeAlreadySent() As Boolean
        Property FichierIcon() As String
        Property Outil() As Declarations.TypeOutil
        Property Label() As String
        Property Position() As PointF
        Property Bounds() As Rectangle
        Property Cle() As String
        Property DicoFond() As Dico.MyDicoFonds
        Property Opacite() As Integer
        'Lien entre les outils
        Property Fils() As ArrayList
        ''' <summary>
        ''' Fils and Peres are untyped ArrayLists, so their items come back as Object and callers
        ''' must cast them.
        ''' </summary>
        Property Peres() As ArrayList
#End Region

#Region "Méthodes"
        Sub Draw(ByVal g As Graphics)
        Sub Redraw()
        Sub SetProprietes()
        Sub CatchException()
        Property Message() As String
        Function GetSyntaxe() As String
        Function HasSyntaxe() As Boolean
        Function IsValide() As Boolean

        Function isLoopDebutOutil() As Boolean
        Function isLoopFinOutil() As Boolean
        Function getOutilBoucle() As MyOutilBoucle

        Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean 'Outil entrant
        Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean 'Outil sortant
        '                      ici affecte indique l'affectation d'une variable qui sert dans le syntaxe 
        '                      de la boucle for plus que sur le lien.
        Sub SetTexteLiens()
        Sub RemoveLienIn(ByVal IO As IOutil)
        Sub RemoveLienOut(ByVal IO As IOutil)

        ''' <summary>
        ''' Hit testing uses integer coordinates, while Position is a PointF.
        ''' </summary>
        Function IsOnOutil(ByVal x As Integer, ByVal y As Integer) As Boolean
        Function HasChild() As Boolean
#End Region
    End Interface
End Namespace
