Namespace reference

    ''' <summary>
    ''' Common names can be used as control properties instead of using APIs
    ''' </summary>
    Friend Class ReferenceControlPresets

        ''' <summary>
        ''' Must match the embedded resource's manifest name exactly, including its namespace
        ''' prefix, or the icon is not found.
        ''' </summary>
        Friend Const IconFileResource As String = "eaFormGenerator.EX.ico"


        ''' <summary>
        ''' Instance fields built from the constants below. Constants are fixed at compile time, so
        ''' their later position in the file does not matter.
        ''' </summary>
        Friend colorBackColor As Color = util.ColourConversions.convertHexARGBtoSDColor(eaForms_DefaultControlBackColor)
        Friend colorForeColor As Color = util.ColourConversions.convertHexARGBtoSDColor(eaForms_DefaultControlForeColor)


        ' Colours
        Friend Const eaForms_DefaultFormBackColor As String = "FFFFFF"     'ReferenceControlPresets. White
        Friend Const eaForms_DefaultFormForeColor As String = "000000"    'ReferenceControlPresets. Black
        Friend Const eaForms_FormBorderColor As String = "808080" 'dark gray 'ReferenceControlPresets. FormBorderColor

        ' Define standard ReferenceControlPresets that are used if an element has not previously been saved using eaForms.


        Friend Const eaForms_DefaultControlBackColor As String = "F5F5F5" 'light gray 'ReferenceControlPresets. White smoke
        Friend Const eaForms_DefaultControlForeColor As String = "000000" ' Black
        Friend Const eaForms_DefaultControlBorderColor As String = "0000FF" 'ReferenceControlPresets. Blue
        Friend Const eaForms_BorderHighlightColor As String = "ADD8E6" 'ReferenceControlPresets. Light blue

        Friend Const eaForms_FontExample As String = "Example of font 123"

        ' Control Minimum Width and Height
        Friend Const LVMinWidth As Integer = 150 'Listview
        Friend Const LVMinHeight As Integer = 100 'Listview
        Friend Const REMinWidth As Integer = 100 'Relatedelement
        Friend Const REMinHeight As Integer = 60 'Relatedelement
        Friend Const DGMinWidth As Integer = 400 'Datagrid
        Friend Const DGMinHeight As Integer = 150 'Datagrid
        Public Const GeneralMinWidth As Integer = 100
        Public Const GeneralMinHeight As Integer = 20

#Region "Control Name Strings and Constants"

        'Control Text Align as string type
        Friend Const cTAlignCenter As String = "Centre"
        Friend Const cTAlignLeft As String = "Left"
        Friend Const cTAlignRight As String = "Right"
        Friend Const ctalignbottomcenter As String = "bottomcenter"
        Friend Const ctalignbottomleft As String = "bottomleft"
        Friend Const ctalignbottomright As String = "bottomright"
        Friend Const ctalignmiddlecenter As String = "middlecenter"
        Friend Const ctalignmiddleleft As String = "middleleft"
        Friend Const ctalignmiddleright As String = "middleright"
        Friend Const ctaligntopcenter As String = "topcenter"
        Friend Const ctaligntopleft As String = "topleft"
        Friend Const ctaligntopright As String = "topright"

        'Support for adding ID columns to certain controls
        Friend Const cIDWidth As Integer = 0

        ''' <summary>
        ''' One Shared Font instance used by every caller, so disposing it would affect all of them.
        ''' </summary>
        Friend Shared eaForms_DefaultFont As New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular) 'ReferenceControlPresets. [Font: Name=Arial, Size=8.25, Units=3, GdiCharSet=0, GdiVerticalFont=False]


#End Region

    End Class
End Namespace
