' Supplies the Windows Forms PropertyGrid editors for properties of type MyLabel, MyLabelOrdonnee,
' MyLabelTitre, MyLegend, MyLigne, MyOrdonnee, MyPie, MyPoint and MyRadar. Each editor follows the
' same path. EditValue reads the current item's Nom and takes the type's shared GetListe(False)
' list and ImageListeImages. It passes them to a ListeGraphControl shown through
' IWindowsFormsEditorService.DropDownControl, and after the drop-down closes it builds a fresh
' element from the control's Texte. The grid calls EditValue and PaintValue because GetEditStyle
' answers DropDown and GetPaintValueSupported answers True. PaintValue draws a small preview: a 16
' by 16 symbol from MySymbole for most types, and the value's own background rectangle for
' MyLegend.
Imports SELRAZO.Config.Symboles
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Drawing

Namespace TypeConverters
    ''' <summary>
    ''' Editor for MyLabel values. Like every editor class here, it carries a FullTrust demand,
    ''' which requires callers on the stack to hold full trust wherever code access security is
    ''' enforced.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyLabelConverterEditor
        Inherits UITypeEditor

        ''' <summary>
        ''' Answering DropDown makes the grid show an arrow button beside the property and call
        ''' EditValue when that button is pressed.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' The service is looked up from the provider that the grid passes in. Outside a
            ' Windows Forms editing host it can be Nothing, and then the method falls through and
            ' returns the value unchanged.
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                ' DirectCast throws InvalidCastException if the property holds another type, and a
                ' Nothing value fails on the Nom access below, so the property must already hold a
                ' MyLabel.
                Dim myItem As MyLabel = DirectCast(value, MyLabel)
                ' The list and the images come from shared members of MyLabel, not from the edited
                ' instance; only Nom is taken from the current value.
                Dim maliste As ArrayList = MyLabel.GetListe(False)
                Dim lesImages As ArrayList = MyLabel.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                ' DropDownControl blocks until the drop-down is closed, so the Texte read next is
                ' whatever the control holds at that moment.
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Dim leResultat As New MyLabel(monControl.Texte)
                ' Texte has already been read before this Dispose, so the new MyLabel is built
                ' while the control is still alive.
                monControl.Dispose()
                ' Only the text reaches the new instance in this method; nothing else from myItem
                ' is copied here. The grid assigns the returned object back to the property.
                Return leResultat
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            ' CInt rounds halves to even, so a width of 19 gives 9.5 and then 10, and a width of
            ' 21 gives 10.5 and then 10.
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            ' The symbol is requested at 16 by 16 and drawn scaled into e.Bounds.
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Etiquettes", True, New RectangleF(0, 0, 16, 16))
            ' This overload takes a Rectangle, so it scales the 16 by 16 bitmap to fill e.Bounds,
            ' the small swatch the grid reserves beside the value.
            e.Graphics.DrawImage(monbmp, e.Bounds)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyLabelOrdonnee values. It uses the same drop-down flow as the MyLabel editor and
    ''' returns the new instance straight from the control's Texte.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyLabelOrdonneeConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                ' As in every editor here, a value of another type makes DirectCast throw, and a
                ' Nothing value fails on Nom.
                Dim myItem As MyLabelOrdonnee = DirectCast(value, MyLabelOrdonnee)
                Dim maliste As ArrayList = MyLabelOrdonnee.GetListe(False)
                Dim lesImages As ArrayList = MyLabelOrdonnee.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyLabelOrdonnee(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("LabelsAxe", True, New RectangleF(0, 0, 16, 16))
            ' This overload takes only a point, so the bitmap is drawn at its own size at point
            ' 0,0 of e.Graphics instead of being scaled into e.Bounds.
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyLabelTitre values; its preview uses the Texte symbol from MySymbole.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyLabelTitreConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyLabelTitre = DirectCast(value, MyLabelTitre)
                Dim maliste As ArrayList = MyLabelTitre.GetListe(False)
                Dim lesImages As ArrayList = MyLabelTitre.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyLabelTitre(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Texte", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyLegend values. Its drop-down path matches the other editors, but its preview is
    ''' drawn from the legend's own background rather than from a fixed symbol.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyLegendeUITypeEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyLegend = DirectCast(value, MyLegend)
                Dim maliste As ArrayList = MyLegend.GetListe(False)
                Dim lesImages As ArrayList = MyLegend.ImageListeImages
                ' The explicit As ListeGraphControl declaration behaves the same as the As New
                ' form used in the other editors.
                Dim monControl As ListeGraphControl = New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyLegend(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function

        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            ' When e.Value is not a MyLegend, including when it is Nothing, nothing is drawn and
            ' the swatch stays empty.
            If TypeOf e.Value Is MyLegend Then
                ' The drawing below runs on the object returned by Clone rather than directly on
                ' e.Value.
                Dim myItem As MyLegend = DirectCast(DirectCast(e.Value, MyLegend).Clone, MyLegend)
                ' mBack and its Back must be set on the clone, or this line throws. DrawRectangle
                ' paints into the swatch e.Bounds, so the preview follows the legend's current
                ' background settings.
                myItem.mBack.Back.DrawRectangle(e.Graphics, e.Bounds)
            End If
        End Sub

        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyLigne values; its preview uses the Courbe symbol.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyLigneConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyLigne = DirectCast(value, MyLigne)
                Dim maliste As ArrayList = MyLigne.GetListe(False)
                Dim lesImages As ArrayList = MyLigne.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyLigne(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Courbe", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyOrdonnee values; its preview uses the Grille symbol.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyOrdonneeConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyOrdonnee = DirectCast(value, MyOrdonnee)
                ' GetListe is called with False in every editor. The shared list it returns is the
                ' list handed to the drop-down control.
                Dim maliste As ArrayList = MyOrdonnee.GetListe(False)
                Dim lesImages As ArrayList = MyOrdonnee.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyOrdonnee(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Grille", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyPie values; its preview uses the Camembert symbol.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyPieConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyPie = DirectCast(value, MyPie)
                Dim maliste As ArrayList = MyPie.GetListe(False)
                Dim lesImages As ArrayList = MyPie.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyPie(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Camembert", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyPoint values; its preview uses the Points symbol.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyPointConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyPoint = DirectCast(value, MyPoint)
                Dim maliste As ArrayList = MyPoint.GetListe(False)
                Dim lesImages As ArrayList = MyPoint.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyPoint(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Points", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Editor for MyRadar values; its preview uses the Radar symbol.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyRadarConverterEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Not editorService Is Nothing Then
                Dim myItem As MyRadar = DirectCast(value, MyRadar)
                Dim maliste As ArrayList = MyRadar.GetListe(False)
                Dim lesImages As ArrayList = MyRadar.ImageListeImages
                Dim monControl As New ListeGraphControl(myItem.Nom, maliste, lesImages, editorService)
                ' The grid assigns whatever EditValue returns back to the property, so the MyRadar
                ' built from Texte replaces the edited one.
                editorService.DropDownControl(monControl)
                'If it is not cancelled ; return the new texte.
                Return New MyRadar(monControl.Texte)
            End If
            ' If cancelled, return the old value.
            Return value
        End Function
        ' Paint the icon GraphItem.
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim x As Integer = CInt(e.Bounds.Width / 2)
            Dim y As Integer = CInt(e.Bounds.Height / 2)
            Dim monbmp As Bitmap = MySymbole.GetBitmap("Radar", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(monbmp, 0, 0)
        End Sub
        ' Tell the PG that we are drawing the icon preview, specifically.
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

End Namespace
