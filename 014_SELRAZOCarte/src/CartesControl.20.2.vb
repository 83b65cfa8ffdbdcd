' Rebuilds the selection submenu of a map control so that it matches the kind of group currently
' chosen in the panel's group list. The single method first relabels a fixed block of entries. It
' then reads the group name, records it as the active selection type, and relabels or hides the
' trailing entries according to that type. It works in place on existing menu items rather than
' creating new ones, so the submenu must already hold the expected number of MyMenuItem entries
' before it is called.
Imports System
Imports System.Data

Imports SELRAZO.Parseur.Moteur

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Resources

Imports SELRAZO.Config
Imports SELRAZO.Utilities.DrawTools
Imports SELRAZO.Geometrie

Imports SELRAZO.Windows
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Carte.Fonctions


Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements Carte.Base.Divers.ICarteControl

#Region "Declarations"

#End Region

#Region "Menus"

    ''' <summary>
    ''' The layout reflects the group list's text at the moment of the call, so a change of group
    ''' needs another call to take effect. owner must have at least seven top-level items, and the
    ''' seventh must hold at least eighteen children (indices 0 to 17), each a MyMenuItem; otherwise
    ''' the indexing or the CType casts throw.
    ''' </summary>
    Public Sub SetMAJMenuSelectionDispatch(owner As System.Windows.Forms.Menu)
        ' Index 6 picks the seventh top-level item; every reference below is to its child
        ' collection.
        With owner.MenuItems(6).MenuItems
            ' Entries 0 to 7 are the same for every group type and are set before the type is
            ' read. SetNew is called with a resource name, a StyleItem or a Bitmap as its second
            ' argument.
            CType(.Item(0), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu76"), "ValiderRouge")
            CType(.Item(1), MyMenuItem).SetNew("Créer un tableau", "TableAttributs")
            CType(.Item(2), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu115"), "Sigma")
            CType(.Item(3), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu79"), "CarteSelection")
            CType(.Item(4), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu111"), MyMenuItem.StyleItem.TexteD)
            CType(.Item(5), MyMenuItem).SetNew("Données", "TableAttributs")
            CType(.Item(6), MyMenuItem).SetNew("Requêtes", "SQL")
            ' Entry 7 is always a separator, dividing the common entries from the type-specific
            ' ones at 8 to 17.
            CType(.Item(7), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)


            ' Enum.Parse matches the group list's text against TypeDeParent member names,
            ' case-sensitively. Text that names no member raises ArgumentException before any
            ' type-specific entry is touched. For example, the text Polygone yields
            ' TypeDeParent.Polygone, which is converted through CInt and back to the enum.
            Dim type As TypeDeParent = CInt([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text))
            ' The parsed type is kept in mSelectionActive, so other members of the partial class
            ' can tell which layout the menu currently shows.
            mSelectionActive = type
            ' A type not listed below leaves entries 8 to 17 exactly as a previous call left them.
            Select Case type
                ' The map layout keeps only four type-specific entries (8 to 11) and, unlike the
                ' other cases, does not clear their child items.
                Case TypeDeParent.Carte
                    CType(.Item(8), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu80"), "Loupe")
                    CType(.Item(9), MyMenuItem).SetNew("Dessiner", "Crayon")


                    CType(.Item(10), MyMenuItem).SetNew("Regrouper", MyMenuItem.StyleItem.TexteD)

                    CType(.Item(11), MyMenuItem).SetNew("Zones", "FondCarte")

                    ' Entries 12 to 17 are hidden here. This method itself never sets Visible to
                    ' True, so showing them again in another layout rests on SetNew or other code.
                    CType(.Item(12), MyMenuItem).Visible = False
                    CType(.Item(13), MyMenuItem).Visible = False
                    CType(.Item(14), MyMenuItem).Visible = False
                    CType(.Item(15), MyMenuItem).Visible = False
                    CType(.Item(16), MyMenuItem).Visible = False
                    CType(.Item(17), MyMenuItem).Visible = False

                ' The point, polygon, circle, network and flow layouts all start the same way: a
                ' text entry at 8, and the child items of 9 to 11 removed.
                Case TypeDeParent.Point

                    CType(.Item(8), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu117"), MyMenuItem.StyleItem.TexteD)
                    ' Clearing the children first drops any sub-entries left under 9 to 11 by an
                    ' earlier layout before those items are relabeled.
                    CType(.Item(9), MyMenuItem).MenuItems.Clear()
                    CType(.Item(10), MyMenuItem).MenuItems.Clear()
                    CType(.Item(11), MyMenuItem).MenuItems.Clear()

                    ' A new Bitmap is copied from IL16 at index 73 on each call, so every call
                    ' allocates a fresh image for this entry.
                    CType(.Item(9), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu90"), New Bitmap(IL16.Images.Item(73)))


                    ' In the point layout, separators sit at 10, 13 and 16, splitting the
                    ' remaining text entries into groups of two, two and one.
                    CType(.Item(10), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(11), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu91"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(12), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu92"), MyMenuItem.StyleItem.TexteD)

                    CType(.Item(13), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(14), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu93"), MyMenuItem.StyleItem.TexteD)

                    CType(.Item(15), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu94"), MyMenuItem.StyleItem.TexteD)

                    CType(.Item(16), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)

                    CType(.Item(17), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu95"), MyMenuItem.StyleItem.TexteD)

                ' The polygon layout puts separators at 10 and 14 and fills all ten entries from 8
                ' to 17.
                Case TypeDeParent.Polygone

                    CType(.Item(8), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu117"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(9), MyMenuItem).MenuItems.Clear()
                    CType(.Item(10), MyMenuItem).MenuItems.Clear()
                    CType(.Item(11), MyMenuItem).MenuItems.Clear()

                    CType(.Item(9), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu103"), New Bitmap(IL16.Images.Item(73)))
                    CType(.Item(10), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(11), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu104"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(12), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu105"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(13), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu106"), MyMenuItem.StyleItem.TexteD)

                    CType(.Item(14), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    ' Entries 15 and 16 both use the PolygoneScinder resource; only the polygon
                    ' layout gives a named resource to any of entries 12 to 17.
                    CType(.Item(15), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu107"), "PolygoneScinder")
                    CType(.Item(16), MyMenuItem).SetNew("Splitter le polygone", "PolygoneScinder")

                    CType(.Item(17), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu108"), MyMenuItem.StyleItem.TexteD)

                ' The circle layout repeats the polygon layout's entries 9 to 14 but uses text
                ' style at 15 and 16.
                Case TypeDeParent.Cercle

                    CType(.Item(8), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu117"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(9), MyMenuItem).MenuItems.Clear()
                    CType(.Item(10), MyMenuItem).MenuItems.Clear()
                    CType(.Item(11), MyMenuItem).MenuItems.Clear()

                    CType(.Item(9), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu103"), New Bitmap(IL16.Images.Item(73)))
                    CType(.Item(10), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(11), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu104"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(12), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu105"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(13), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu106"), MyMenuItem.StyleItem.TexteD)

                    CType(.Item(14), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(15), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu107"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(16), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu108"), MyMenuItem.StyleItem.TexteD)

                    ' Entry 17 is the only entry hidden in the circle layout.
                    CType(.Item(17), MyMenuItem).Visible = False

                ' The network layout has the same shape as the point layout: separators at 10, 13
                ' and 16, with text entries between them.
                Case TypeDeParent.Reseau
                    CType(.Item(8), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu117"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(9), MyMenuItem).MenuItems.Clear()
                    CType(.Item(10), MyMenuItem).MenuItems.Clear()
                    CType(.Item(11), MyMenuItem).MenuItems.Clear()

                    CType(.Item(9), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu96"), New Bitmap(IL16.Images.Item(73)))
                    CType(.Item(10), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(11), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu97"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(12), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu98"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(13), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(14), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu99"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(15), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu100"), MyMenuItem.StyleItem.TexteD)

                    CType(.Item(16), MyMenuItem).SetNew("--", MyMenuItem.StyleItem.Separator)
                    CType(.Item(17), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu101"), MyMenuItem.StyleItem.TexteD)

                ' The flow layout keeps only entries 8 and 9 and hides 10 to 17.
                Case TypeDeParent.Flux
                    CType(.Item(8), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu117"), MyMenuItem.StyleItem.TexteD)
                    CType(.Item(9), MyMenuItem).MenuItems.Clear()
                    CType(.Item(10), MyMenuItem).MenuItems.Clear()
                    CType(.Item(11), MyMenuItem).MenuItems.Clear()

                    CType(.Item(9), MyMenuItem).SetNew(Lang.GetString("CarteControl.Menu102"), New Bitmap(IL16.Images.Item(73)))
                    CType(.Item(10), MyMenuItem).Visible = False
                    CType(.Item(11), MyMenuItem).Visible = False
                    CType(.Item(12), MyMenuItem).Visible = False
                    CType(.Item(13), MyMenuItem).Visible = False
                    CType(.Item(14), MyMenuItem).Visible = False
                    CType(.Item(15), MyMenuItem).Visible = False
                    CType(.Item(16), MyMenuItem).Visible = False
                    CType(.Item(17), MyMenuItem).Visible = False
            End Select
        End With
    End Sub

#End Region

End Class
