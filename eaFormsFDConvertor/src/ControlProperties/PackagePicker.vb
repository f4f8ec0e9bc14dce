Imports System.ComponentModel
Imports System.Drawing.Design

Namespace ControlProperties
    ''' <summary>
    ''' Property-grid editor of a button's next package. The packages live in the modelling tool's
    ''' repository, which the converter does not open, so the value comes back as it was.
    ''' </summary>
    Public Class PackagePicker
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Return value
        End Function
    End Class
End Namespace
