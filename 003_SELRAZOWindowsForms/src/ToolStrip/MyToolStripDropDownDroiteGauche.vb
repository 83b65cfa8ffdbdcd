' Maintains a strip of window buttons, one split button per TypeFenetre, each listing the open
' forms of that type as menu items. MyToolStripFenetre.AddButton creates or reuses the group
' button and passes the form to AddItem, which adds a menu item once per form instance. Clicks and
' form title changes raise FenetreActive from the item to its group and then to the strip. The
' strip recolors the group that raised the event as active and every other group as inactive.
' Every IMyForm passed in must also be a Form, since the code casts it directly.
Imports System.Windows.Forms
Imports System.Drawing
Imports Selrazo.Config

Namespace ToolStrip
    Public Class MyToolStripDropDownItemFenetre
        Inherits ToolStripMenuItem
        ''' <summary>
        ''' The form this menu item stands for. Its title drives the item text.
        ''' </summary>
        Private mFenetre As IMyForm

        Event FenetreActive(ByVal f As IMyForm)

        Public Property Fenetre() As IMyForm
            Get
                Return mFenetre
            End Get
            Set(ByVal value As IMyForm)
                ' Text and a 16x16 symbol icon are taken once. The TextChanged handler then keeps
                ' the text in step with the form's title.
                mFenetre = value
                Text = mFenetre.Texte
                Image = Symboles.MySymbole.GetBitmap(mFenetre.ImageString, True, New RectangleF(0, 0, 16, 16))
                AddHandler DirectCast(mFenetre, Form).TextChanged, AddressOf onTextFenetreChanged
            End Set
        End Property

        Private Sub onTextFenetreChanged(ByVal sender As Object, ByVal e As EventArgs)
            Text = DirectCast(sender, Form).Text
            ' A title change is reported as an activation, so the group button also refreshes its
            ' caption.
            RaiseEvent FenetreActive(mFenetre)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MyBase.OnClick(e)
            DirectCast(mFenetre, Form).BringToFront()
            ' Mono's BringToFront makes an MDI child the active one without telling its parent: activated too.
            DirectCast(mFenetre, Form).Activate()
            RaiseEvent FenetreActive(mFenetre)
        End Sub

    End Class

    ''' <summary>
    ''' Group button for all open forms of one TypeFenetre. Its Fenetre is the first form of that
    ''' group and identifies the group's type.
    ''' </summary>
    Public Class MyToolStripDropDownButtonFenetre
        Inherits ToolStripSplitButton
        Private mFenetre As IMyForm
        Event FenetreActive(ByVal e As MyToolStripDropDownButtonFenetre)
        Public Property Fenetre() As IMyForm
            Get
                Return mFenetre
            End Get
            Set(ByVal value As IMyForm)
                mFenetre = value
            End Set
        End Property

        ''' <summary>
        ''' Duplicates are detected by reference, so the same form added twice keeps one item. Color
        ''' and caption refresh either way: adding a third form titled "Plan" shows "Plan - (3
        ''' items)".
        ''' </summary>
        Sub AddItem(ByVal f As IMyForm)
            Dim B As Boolean = False
            ' The loop casts every drop-down entry to MyToolStripDropDownItemFenetre, so the list
            ' must hold only such items.
            For Each d As MyToolStripDropDownItemFenetre In DropDownItems
                If d.Fenetre Is f Then B = True
            Next
            If Not B Then
                Dim d As New MyToolStripDropDownItemFenetre
                d.Fenetre = f
                DropDownItems.Add(d)
                AddHandler d.FenetreActive, AddressOf onFenetreActive
                Invalidate()
            End If
            BackColor = SystemColors.GradientActiveCaption
            Text = f.Texte & " - (" & DropDownItems.Count.ToString & " items)"
        End Sub

        ''' <summary>
        ''' Stops right after the removal, since continuing a For Each over a collection just
        ''' changed would throw.
        ''' </summary>
        Sub RemoveItem(ByVal f As Form)
            For Each d As MyToolStripDropDownItemFenetre In DropDownItems
                If d.Fenetre Is f Then
                    RemoveHandler d.FenetreActive, AddressOf onFenetreActive
                    DropDownItems.Remove(d)
                    Exit Sub
                End If
            Next
        End Sub
        Private Sub onFenetreActive(ByVal f As IMyForm)
            BackColor = SystemColors.GradientActiveCaption
            Text = f.Texte & " - (" & DropDownItems.Count.ToString & " items)"
            RaiseEvent FenetreActive(Me)
        End Sub
        ''' <summary>
        ''' With exactly one form, a click activates it directly instead of opening the list. With
        ''' two or more, the base split-button handling applies.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            If DropDownItems.Count = 1 Then
                Dim it As MyToolStripDropDownItemFenetre = DirectCast(DropDownItems.Item(0), MyToolStripDropDownItemFenetre)
                DirectCast(it.Fenetre, Form).BringToFront()
                DirectCast(it.Fenetre, Form).Activate()
                onFenetreActive(it.Fenetre)
            Else
                MyBase.OnClick(e)
            End If
        End Sub
    End Class

    Public Class MyToolStripFenetre
        Inherits System.Windows.Forms.ToolStrip

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Every existing group is first colored inactive. The matched or new group then becomes
        ''' active through AddItem, which sets its back color.
        ''' </summary>
        Function AddButton(ByVal f As IMyForm) As Object
            SetAutoSizeMode(AutoSizeMode.GrowOnly)
            Margin = New Padding(50, 0, 10, 0)
            Dim TROUVE As Boolean = False
            For Each t As ToolStripItem In Items
                If TypeOf t Is MyToolStripDropDownButtonFenetre Then
                    With DirectCast(t, MyToolStripDropDownButtonFenetre)
                        .BackColor = SystemColors.GradientInactiveCaption
                        If .Fenetre.TypeFenetre = f.TypeFenetre Then TROUVE = True
                    End With
                End If
            Next
            Dim d As New MyToolStripDropDownButtonFenetre

            If Not TROUVE Then
                ' Name is set to the type string so the Else branch can find this group later with
                ' Items.Item by that name.
                d = New MyToolStripDropDownButtonFenetre With {.Name = f.TypeFenetre.ToString, .Text = f.TypeFenetre.ToString, .Fenetre = f}
                d.Image = Symboles.MySymbole.GetBitmap(f.ImageString, True, New RectangleF(0, 0, 16, 16))
                d.DropDownDirection = ToolStripDropDownDirection.AboveLeft
                d.Margin = New Padding(5, 0, 5, 0)
                AutoSize = True
                Items.Add(d)
                AddHandler d.FenetreActive, AddressOf onFenetreActive
            Else
                d = DirectCast(Items.Item(f.TypeFenetre.ToString), MyToolStripDropDownButtonFenetre)
            End If
            d.AddItem(f)
        End Function
        ''' <summary>
        ''' Dims every group whose type differs from the one that raised the event. The raising
        ''' group already set its own active color.
        ''' </summary>
        Private Sub onFenetreActive(ByVal e As MyToolStripDropDownButtonFenetre)
            For Each t As ToolStripItem In Items
                If TypeOf t Is MyToolStripDropDownButtonFenetre Then
                    With DirectCast(t, MyToolStripDropDownButtonFenetre)
                        If .Fenetre.TypeFenetre <> e.Fenetre.TypeFenetre Then
                            .BackColor = SystemColors.GradientInactiveCaption
                        End If
                    End With
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only the first group of the form's type is handled. Once its list is empty the button is
        ''' removed and unsubscribed. Exit Sub stops the For Each over Items, which was just
        ''' changed.
        ''' </summary>
        Sub RemoveButton(ByVal f As IMyForm)
            For Each t As ToolStripItem In Items
                If TypeOf t Is MyToolStripDropDownButtonFenetre Then
                    With DirectCast(t, MyToolStripDropDownButtonFenetre)
                        If .Fenetre.TypeFenetre = f.TypeFenetre Then
                            .RemoveItem(DirectCast(f, Form))

                            If .DropDownItems.Count = 0 Then
                                RemoveHandler .FenetreActive, AddressOf onFenetreActive
                                Items.Remove(t)
                            End If
                            Exit Sub
                        End If
                    End With
                End If
            Next
        End Sub
    End Class

End Namespace
