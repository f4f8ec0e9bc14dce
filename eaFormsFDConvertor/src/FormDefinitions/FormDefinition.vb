Imports eaFormsFDConvertor.reference.ReferenceControlPresets

Namespace FormDefinitions
    ''' <summary>
    ''' One form of the store: its settings and its controls in the new property classes. The
    ''' defaults are those of a new form, so a form read with few attributes can still be saved.
    ''' </summary>
    Public Class FormDefinition
        Public Property Name As String = ""
        Public Property sessionID As Integer = 0
        Public Property Controls As New List(Of I_ControlProperties)
        Public Property EAFormType As velvivanObject.velvivanObjectType = velvivanObject.velvivanObjectType.Element
        Public Property isActive As Boolean = True
        Public Property isReadOnly As Boolean = False
        Public Property useMetaTypes As Boolean = False
        Public Property MDG As String = ""
        Public Property FormEAItemType As String = ""
        Public Property MDGStereotype As String = ""
        Public Property AncestorStereoType As String = ""
        ''' <summary>
        ''' Text as read from the file, "" for the first format.
        ''' </summary>
        Public Property FDVersion As String = ""
        Public Property Stereotypes As New ArrayList
        Public Property Author As String = ""
        Public Property Notes As String = ""
        Public Property Modified As String = ""
        Public Property Tooltip As String = ""
        Public Property x As Integer = 0
        Public Property y As Integer = 0
        Public Property width As Integer = 800
        Public Property Height As Integer = 600
        Public Property Font As Font = eaForms_DefaultFont
        Public Property BackColor As Color = util.ColourConversions.convertHexRGBtoSDColor(eaForms_DefaultFormBackColor)
        Public Property ForeColor As Color = util.ColourConversions.convertHexRGBtoSDColor(eaForms_DefaultFormForeColor)
        Public Property BackImage As Image = Nothing
        Public Property IncludeDefaultScript As Boolean = False
        Public Property PreLoadScript As String = ""
        ''' <summary>
        ''' Set once the form has been written to a file.
        ''' </summary>
        Public Property Saved As Boolean = False
    End Class
End Namespace
