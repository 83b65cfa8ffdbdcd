' Provides property-grid support for MySchemaCouleur through two classes. A drop-down editor picks
' a colour schema and paints its backgrounds as side-by-side stripes. A converter shows a schema
' by its name and turns a typed name back into the schema stored in the MySchemaCouleurs.Instance
' registry. The two classes do not call each other: the grid uses the converter for the text and
' the editor for the button and swatch.
#Region "Imports"

Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Windows.Forms

Imports Selrazo.Utilities.Dessin.TypeConverters
Imports Cyotek.Windows.Forms
Imports Selrazo.Utilities.CodeTypes.Dessin
Imports Selrazo.Utilities.MyControl
Imports Selrazo.Utilities.Schemas

#End Region

Namespace Dessin.TypeConverters

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Public Class MySchemaUITypeEditor : Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            ' A null value is replaced by a fresh MySchemaCouleur, so opening the editor on an
            ' empty property fills it in without showing the drop-down.
            If (value Is Nothing) Then
                Return New MySchemaCouleur
            End If

            ' The exact-type test passes any subclass of MySchemaCouleur back unchanged.
            If Not value.GetType() Is GetType(MySchemaCouleur) Then
                Return value
            End If

            'Charge l'éditeur pour l' UITypeEditor
            Dim edSvc As IWindowsFormsEditorService = CType _
                    (provider.GetService _
                    (GetType(IWindowsFormsEditorService)), _
                     IWindowsFormsEditorService)

            If Not edSvc Is Nothing Then

                ' The control is built from the current schema's name and the BackEtBord kind,
                ' with opacity editing turned off. DropDownControl blocks until the drop-down
                ' closes, and the control's mS is then returned as the new value.
                Dim dca As New MySchemaCouleurControl(CType(value, MySchemaCouleur).Nom, MySchemaCouleurControl.SchemaCouleurType.BackEtBord)
                dca.IsOpacite = False
                edSvc.DropDownControl(dca)
                Return dca.mS

            End If

            Return value

        End Function

        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

            Dim w As Integer = e.Bounds.Width / 2
            Dim h As Integer = e.Bounds.Height / 2

            'Si de type MySchemaCouleur
            If TypeOf e.Value Is MySchemaCouleur Then

                Dim sc As MySchemaCouleur = CType(e.Value, MySchemaCouleur)
                ' The bounds are split into Count equal stripes inside a one-pixel margin. With no
                ' items the loop does not run, so the division is never reached.
                Dim nbValues As Integer = sc.Count

                For i As Integer = 0 To sc.Count - 1

                    ' Each item of the schema must be a MyBackground; its Interieur fills the
                    ' stripe's path.
                    Dim c As MyBackground = CType(sc.Item(i), MyBackground)

                    ' Stripe i starts at X + 1 + i * (Width - 2) / Count. For a 32-pixel box and 3
                    ' items, each stripe is 10 pixels wide, at offsets 1, 11 and 21. The quotient
                    ' is a Double, rounded when stored in the Integer.
                    Dim Xc As Integer = (e.Bounds.X + 1 + (i * (e.Bounds.Width - 2) / nbValues))
                    Dim Wc As Integer = (e.Bounds.Width - 2) / nbValues

                    Dim rectPath As New GraphicsPath()
                    Dim rect As New Rectangle(Xc, e.Bounds.Y + 1, Wc, e.Bounds.Height - 2)
                    rectPath.AddRectangle(rect)

                    c.Interieur.Draw(e.Graphics, rectPath)
                    rectPath.Dispose()

                Next

            End If

        End Sub

        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class


    Public Class MySchemaConverter : Inherits TypeConverter

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

                CanConvertTo = True

            Else
                CanConvertTo = MyBase.CanConvertTo(context, destinationType)
            End If

        End Function

        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean

            If sourceType Is GetType(String) Then

                CanConvertFrom = True

            Else
                CanConvertFrom = MyBase.CanConvertFrom(context, sourceType)
            End If

        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

            ' As with border schemas, only Nom is shown, not the schema's colours.
            If destinationType Is GetType(String) AndAlso TypeOf value Is MySchemaCouleur Then

                Dim Schema As MySchemaCouleur = value

                'Se limiter au nom du Schema et non à ses valeurs
                'donc à ses composants
                Return Schema.Nom.ToString()

            End If

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

        Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

            If TypeOf value Is String Then

                Dim Schema As String = CStr(value)

                ' Only names already in the colour schema registry are accepted; any other string
                ' raises the ArgumentException below.
                If (MySchemaCouleurs.Instance.ContainsKey(Schema)) Then

                    Dim mSchemaCouleur As MySchemaCouleur = CType(MySchemaCouleurs.Instance(Schema), MySchemaCouleur)
                    Return mSchemaCouleur

                End If

                Throw New ArgumentException("Le schéma de couleurs '" & Schema & "' n'est pas valide !")

            Else

                Return MyBase.ConvertFrom(context, culture, value)

            End If

        End Function

    End Class



End Namespace
