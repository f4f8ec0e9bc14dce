Imports PririLia
Imports System.Drawing
Imports eaFormsFDConvertor.reference.ReferenceControlPresets
Imports eaFormsFDConvertor.util.ColourConversions

Namespace OldFormDefinitions
    ''' <summary>
    ''' Layout and behaviour of one on-screen control read from a stored form. Colours are kept
    ''' twice: as hex strings (BackColor, ForeColor) and as Color values (BC, FC). Only the copy
    ''' constructor derives the Color values from the strings.
    ''' </summary>
    Public Class ControlDefinition
        <System.ComponentModel.Category("Description")> _
        Friend ControlType As String = "NotSet"   'determines the type of control to be created on the form. It is equal to the eaFormsDisplay[ControlType]
        Friend DGDefinition As DGDefinition
        Friend isActive As Boolean = False 'False = MainText is just a label

        <System.ComponentModel.Category("Description")> _
        Public Property Name As String = "NOTSET"    'equals the EA record name and is used as fieldname. Displayed on the screen
        Public Property GUID As String = "X"    'GUID in EA for the item with this MainText
        ''' <summary>
        ''' The ReadOnly attribute only changes how a property grid shows ControlID and FormID; code
        ''' can still assign them.
        ''' </summary>
        <System.ComponentModel.Category("ID"), System.ComponentModel.ReadOnly(True)> _
        Public Property ControlID As Integer = 0
        Public Property FormGUID As String = "X"    'GUID of the form 
        <System.ComponentModel.ReadOnly(True), System.ComponentModel.Category("ID")> _
        Public Property FormID As Integer = 0
        Public Property DiagramGUID As String = "X"    'GUID of the diagram
        Public Property Value As String = "VALUE"    'Value of the field. Could be used as non-displayed. 
        Public Property DefaultValue As String = "Default Value"    'Holds the default value of the field as specified by the definition
        Public Property NextPlace As String = "Next place"  'If next button is clicked on a list of records it defines a next form to be rendered for a specific record of this control
        Public Property Text As String = "NOTSET"      'MainText
        Friend ToolTip As String = ""      'Used to contain the notes in EA. IT is displayed at the container control tooltip. Each container is standard on each form.
        Public Property x As Integer = 100    'Horizontal Leftposition of the control on the form
        Public Property y As Integer = 100    'Vertical Top position of the control on the form
        Public Property width As Integer = 50    'width of the control
        Public Property height As Integer = 50    'height of the control
        Public Property Enabled As Boolean = True    'Enabled control or not
        Public Property TabOrder As Integer = 0    'Defines the taborder amongst other elements
        Public Property Anchor As String = "TL"    'determines the controls behaviour upon resize of its container/parent control
        Public Property Autosize As Boolean = False    'When Autosize is True and the Control is a Dropdown list then the width and height of the control is calculated based on the number of visible rows in the list and the length of the longest value in the list
        Public Property AllowDrop As Boolean = False    'Allow datadropping in the rectangle
        Public Property isReadOnly As Boolean = False     'read only
        Public Property Mandatory As Boolean = False    'Means a message window is shown in case a null or 0 value is encountered when a form transaction is committed
        Public Property SaveOnChange As Boolean = False    'Defines if directly after leaving the control a save action must take place
        Public Property BorderStyle As String = "None"    'Defines if the control must display a 1 pixel bounding line Can be None or FixedSingle only
        Public Property TextAlign As String = ""    'Left, Right or Center only when the container is a textbox 
        Public Property BackColor As String = eaForms_DefaultControlBackColor    'Backcolor of the control
        Public Property BackImage As Image = Nothing    'Picture which will be displayed as background image in the container
        Public Property ForeColor As String = eaForms_DefaultControlForeColor    'The color of the MainText
        Public Property Font As System.Drawing.Font = eaForms_DefaultFont  'The font of the MainText
        ''' <summary>
        ''' Stays Color.Empty unless the copy constructor sets it, as does FC.
        ''' </summary>
        Public Property BC As Color
        Public Property FC As Color
        Public Property ComboListSource As String = ""    'Source for the content of the dropdown list eg. Tagvalue:etc or {Element:<<...>>:Feature}
        Public Property ComboListStyle As String = ""    'Defines if the dropdown is other ValueTag:Enumeration:Datatype:LookupTable
        Public Property ComboListSorted As Boolean = True    'Defines is the combobody is sorted or not
        Public Property RelatedElementName As String = ""    'If not null and not "~" the related element name, like the related LookupTable element. Used in combination with ComboListSource
        Public Property RelatedElementType As String = ""     'If not null and not "~" The type of the element which must be in RelatedElementName
        Public Property RelatedElementStereotype As String = ""     'If not null and not "~" The stereotype of the element which must be in RelatedElementName
        Public Property RelatedConnectorType As String = ""    'If not null and not "~" The type of the connection between the resulting element of the combo function, the relevant screen control and the form
        Public Property RelatedConnectorStereotype As String = ""    'If not null and not "~" The stereotype of the connection between the resulting element of the combo function, the relevant screen control and the form
        Public Property IncludeDefaultScript As Boolean = False


        Sub New()
        End Sub
        ''' <summary>
        ''' Copies display and list settings from pCD. ControlID, FormID, GUID, FormGUID,
        ''' DiagramGUID and SaveOnChange are not copied, so the copy keeps their defaults (0, "X"
        ''' and False).
        ''' </summary>
        Sub New(ByVal pCD As ControlDefinition)
            ' A Nothing pCD or any other failure is reported, not thrown. Members after the
            ' failing line keep their defaults.
            Try
                Me.ControlType = pCD.ControlType
                Me.isActive = pCD.isActive
                Me.Name = pCD.Name
                Me.Text = pCD.Text
                Me.Value = pCD.Value
                Me.DefaultValue = pCD.DefaultValue
                Me.NextPlace = pCD.NextPlace
                Me.Mandatory = pCD.Mandatory
                Me.ToolTip = pCD.ToolTip
                Me.x = pCD.x
                Me.y = pCD.y
                Me.width = pCD.width
                Me.height = pCD.height
                Me.Enabled = pCD.Enabled
                Me.TabOrder = pCD.TabOrder
                Me.Anchor = pCD.Anchor
                Me.Autosize = pCD.Autosize
                Me.AllowDrop = pCD.AllowDrop
                Me.isReadOnly = pCD.isReadOnly
                Me.BorderStyle = pCD.BorderStyle
                Me.TextAlign = pCD.TextAlign
                Me.BackColor = pCD.BackColor
                Me.ForeColor = pCD.ForeColor
                ' Font, BackImage and DGDefinition are shared references, so changing or disposing
                ' them through one instance affects the other.
                Me.Font = pCD.Font
                ' Alpha is forced to 255, so the colour is opaque whatever alpha the hex string
                ' gave.
                Me.BC = System.Drawing.Color.FromArgb(255, convertHexARGBtoSDColor(pCD.BackColor))
                Me.FC = System.Drawing.Color.FromArgb(255, convertHexARGBtoSDColor(pCD.ForeColor))
                Me.ComboListSource = pCD.ComboListSource
                Me.ComboListStyle = pCD.ComboListStyle
                Me.ComboListSorted = pCD.ComboListSorted
                Me.RelatedElementName = pCD.RelatedElementName
                Me.RelatedElementType = pCD.RelatedElementType
                Me.RelatedElementStereotype = pCD.RelatedElementStereotype
                Me.RelatedConnectorType = pCD.RelatedConnectorType
                Me.RelatedConnectorStereotype = pCD.RelatedConnectorStereotype
                Me.BackImage = pCD.BackImage
                Me.IncludeDefaultScript = pCD.IncludeDefaultScript
                Me.DGDefinition = pCD.DGDefinition
            Catch ex As Exception
                velvivanLogger.reportException("Control definition copy constructor exception ", ex.ToString)
            End Try

        End Sub
        'This constructor is in use to create a ControlDefinition instance from Code
        Sub New(ByVal pType As String, ByVal pName As String, ByVal pFormGUID As String, ByVal pDiagramGUID As String, ByVal pElementGUID As String, ByVal px As Integer, ByVal py As Integer, ByVal pw As Integer, ByVal ph As Integer)
            ' Used to build a control from code. Text and Value both start as the name, isActive
            ' stays False, and ControlID and FormID stay 0.
            Me.ControlType = pType
            Me.Name = pName
            Me.Text = pName 'Initialize with the element name as a place holder
            Me.FormGUID = pFormGUID
            Me.DiagramGUID = pDiagramGUID
            Me.GUID = pElementGUID
            Me.x = px
            Me.y = py
            Me.width = pw
            Me.height = ph
            Me.DefaultValue = "Set default value"
            Me.Value = pName
        End Sub
    End Class
End Namespace
