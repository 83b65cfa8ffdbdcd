' Property grid editor for MyTable values. With no value, it shows a file dialog filtered on
' *.selrazo and returns a new MyTable whose Fichier is the chosen path. With a MyTable, it opens
' the Donnees dialog on that same object through the grid's editor service. It returns values of
' any other type unchanged and paints a fixed "TableAttributs" bitmap as the value's glyph.
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports DialoguesXP = System.Windows.Forms
Imports Selrazo.Data.Formes
Imports Selrazo.Config
Imports System.Security.Permissions

Namespace TypeConverters
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyTableUITypeEditor

    Inherits System.Drawing.Design.UITypeEditor

    ''' <summary>
    ''' Modal makes the grid show an ellipsis button that calls EditValue.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal

    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        If value Is Nothing Then

            Dim myOpen As New OpenFile
            myOpen.Filter = "Table Cynorel (*.selrazo)|*.selrazo"

            If myOpen.ShowDialog = DialoguesXP.DialogResult.OK Then
                Dim Table As New MyTable
                Table.Fichier = myOpen.FileName
                Return (Table)
            End If

            ' If the file dialog is cancelled, the function returns Nothing and the property stays
            ' empty.
            Exit Function

        End If

        ' This is an exact type test, so subclasses of MyTable are also returned untouched.
        If value.GetType IsNot GetType(MyTable) Then Return value

        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)

        Dim MyForm As Donnees
        If Not service Is Nothing Then

            MyForm = New Donnees(CType(value, MyTable), "Propriétés de la table")
            ' Donnees works on the passed MyTable, and the same reference is returned, so the
            ' edits made in the dialog are the result.
            service.ShowDialog(MyForm)

            Return (value)
        End If

        ' Without an editor service, no dialog is shown.
        Return (value)

    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)

        Dim ImageHeight As Integer = CInt(e.Bounds.Width / 2)
        Dim ImageWidth As Integer = CInt(e.Bounds.Height / 2)

        Dim NewBitmap As Bitmap

        NewBitmap = Selrazo.Config.Symboles.MySymbole.GetBitmap("TableAttributs", True, New RectangleF(0, 0, 16, 16))
        e.Graphics.DrawImage(NewBitmap, 0, 0)

    End Sub

    ''' <summary>
    ''' Returning True makes the grid call PaintValue for the glyph.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True

    End Function


End Class

End Namespace
