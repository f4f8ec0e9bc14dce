' Describes a button on an eaForms form for editing in a property grid, and supplies the drop-down
' converters its properties use. ButtonProperties keeps the button's layout, text and navigation
' settings, and its overridden property list hides whichever properties do not apply to the
' current Action. Action carries RefreshProperties.Repaint, so changing it makes the grid ask for
' the property list again, and a different set of rows appears. Next-package data reaches XML
' through the public NextPackageName and NextPackageGUID fields, because the NextPackage property
' is marked XmlIgnore. The three converter classes only supply standard-value lists and say
' whether those lists are exclusive.
Imports PririLia
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design

Namespace ControlProperties

    <Serializable()> _
    Public Class ButtonProperties
        Inherits CD
        Implements ICustomTypeDescriptor

        ''' <summary>
        ''' Backing field for NextFormName, which the grid shows only for the "Next Form" and
        ''' "Conditional next form" actions.
        ''' </summary>
        Private _NextFormName As String = ""
        ''' <summary>
        ''' Public fields, so XmlSerializer writes them directly; NextPackage itself is XmlIgnore,
        ''' and these two fields are what persist the chosen package.
        ''' </summary>
        Public NextPackageName As String = ""
        Public NextPackageGUID As String = ""
        ''' <summary>
        ''' Backing fields for TargetParentStereotype and TargetChildStereotype, which are visible
        ''' only for the relative next-package actions.
        ''' </summary>
        Private _TargetNextPackageRelativeParentStereoType As String = ""
        Private _TargetNextPackageRelativeChildStereoType As String = ""

        ''' <summary>
        ''' Starts as "Save", so a new button falls into the first hide set of
        ''' ICustomTypeDescriptor_GetProperties until another action is chosen.
        ''' </summary>
        Private _Action As String = "Save"
        <Category("Data"), TypeConverter(GetType(NextFormConverter)), Description("Next form")> _
        Public Property NextFormName() As String
            Get
                Return _NextFormName
            End Get
            Set(ByVal value As String)
                _NextFormName = value
            End Set
        End Property

        <Category("Data"), Editor(GetType(PackagePicker), GetType(UITypeEditor)), XmlIgnore(), Browsable(True), Description("Next package")> _
        Public Property NextPackage() As String
            Get
                Return NextPackageName
            End Get
            Set(ByVal value As String)
                NextPackageGUID = "Not set"
                NextPackageName = "No valid package selected"
            End Set
        End Property

        <Category("Data"), TypeConverter(GetType(StereotypeListSelectorConverter)), Description("Target parent stereotype")> _
        Public Property TargetParentStereotype() As String
            Get
                Return _TargetNextPackageRelativeParentStereoType
            End Get
            Set(ByVal value As String)
                _TargetNextPackageRelativeParentStereoType = value
            End Set
        End Property

        <Category("Data"), TypeConverter(GetType(StereotypeListSelectorConverter)), Description("Target child stereotype")> _
        Public Property TargetChildStereotype() As String
            Get
                Return _TargetNextPackageRelativeChildStereoType
            End Get
            Set(ByVal value As String)
                _TargetNextPackageRelativeChildStereoType = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copy constructor; it assigns through the properties, so the setters' side effects run in
        ''' this order.
        ''' </summary>
        Public Sub New(ByVal pCD As ButtonProperties)
            MyBase.New()
            Try
                Me.name = pCD.name
                Me.x = pCD.x
                Me.y = pCD.y
                Me.width = pCD.width
                Me.height = pCD.height
                Me.BackColor = pCD.BackColor
                Me.ForeColor = pCD.ForeColor
                Me.Font = pCD.Font
                Me.ToolTip = pCD.ToolTip
                Me.Enabled = pCD.Enabled
                Me.tabOrder = pCD.tabOrder
                Me.Anchor = pCD.Anchor
                Me.Autosize = pCD.Autosize
                Me.Value = pCD.Value
                Me.DefaultValue = pCD.DefaultValue
                ' Action is copied before the navigation fields, so the copy ends with the same
                ' action and therefore shows the same visible property set.
                Me.Action = pCD.Action
                Me.NextFormName = pCD.NextFormName
                Me.TargetChildStereotype = pCD.TargetChildStereotype
                Me.TargetParentStereotype = pCD.TargetParentStereotype
                Me.Script = pCD.Script
                Me.DisplayText = pCD.DisplayText
                Me.TextAlign = pCD.TextAlign
                ' NextPackage's setter overwrites NextPackageGUID and NextPackageName, so the two
                ' direct field copies below must come after it to keep the source's values.
                Me.NextPackage = pCD.NextPackage
                Me.NextPackageGUID = pCD.NextPackageGUID
                Me.NextPackageName = pCD.NextPackageName
            Catch ex As Exception
                ' Any failure is logged and swallowed, so the caller gets an object copied only up
                ' to the failing line, with the remaining members at their defaults.
                velvivanLogger.reportException("Control definition copy constructor exception ", ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Creates a button at the given position and size; Value starts as the control name, and
        ''' Enabled is forced on.
        ''' </summary>
        Public Sub New(ByVal pName As String, ByVal px As Integer, ByVal py As Integer, ByVal pw As Integer, ByVal ph As Integer)
            MyBase.New()
            Me.TextAlign = "middlecenter"
            Me.name = pName
            Me.x = px
            Me.y = py
            Me.width = pw
            Me.height = ph
            Me.DefaultValue = "Set default value"
            Me.Value = pName
            Me.Enabled = True
        End Sub

        ''' <summary>
        ''' Fixed at Button and read-only in the grid, so the type cannot be edited.
        ''' </summary>
        <Category("Description"), Description("eaForms control type"), [ReadOnly](True)> _
        Public Overrides ReadOnly Property controltype() As ControlProperties.ControlTypes
            Get
                Return ControlProperties.ControlTypes.Button
            End Get
        End Property
        Private _Value As String = ""
        ''' <summary>
        ''' Repaint tells the grid to re-query properties after a change, which is what lets the
        ''' hide sets below take effect immediately.
        ''' </summary>
        <Description("Button action"), Category("Data"), TypeConverter(GetType(ButtonActionConverter)), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property Action() As String
            Get
                Return _Action
            End Get
            Set(ByVal value As String)
                _Action = value
            End Set
        End Property

        <Category("Data"), Description("Value")> _
        Public Property Value() As String
            Get
                Return _Value
            End Get
            Set(ByVal value As String)
                _Value = value
            End Set
        End Property

        Private _DefaultValue As String = ""
        <Description("Default value"), Category("Data")> _
        Public Property DefaultValue() As String
            Get
                Return _DefaultValue
            End Get
            Set(ByVal value As String)
                _DefaultValue = value
            End Set
        End Property

        Private _DisplayText As String = ""
        ''' <summary>
        ''' The editor is named by assembly-qualified string, so the multiline text editor loads by
        ''' type name when the grid opens it.
        ''' </summary>
        <Category("Description"), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", _
         "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"), Description("Display text")> _
        Public Property DisplayText() As String
            Get
                Return _DisplayText
            End Get
            Set(ByVal value As String)
                _DisplayText = value
                ' Both DisplayText and TextAlign call updateControl after storing the value, so
                ' the shown control follows edits.
                updateControl()
            End Set
        End Property

        ''' <summary>
        ''' Class-level Dim makes this a private field; the starting text is overwritten with
        ''' "middlecenter" by the sizing constructor.
        ''' </summary>
        Dim _ContentAlign As String = "MiddleCenter"
        <Category("Presentation"), TypeConverter(GetType(ContentAlignConverter)), Description("Text align")> _
        Public Property TextAlign() As String
            Get
                Return _ContentAlign
            End Get
            Set(ByVal value As String)
                _ContentAlign = value
                updateControl()
            End Set
        End Property

        ''' <summary>
        ''' Builds the visible property list from the current _Action. The five xml* names and
        ''' DefaultValue are hidden in every case. Each action then reveals only its own fields. For
        ''' example, "Next Form" leaves NextFormName visible, while "Conditional next form" leaves
        ''' both NextFormName and Script. The relative next-package actions reveal the two
        ''' stereotype properties. Any unlisted action, including free text, gets the same set as
        ''' "Save".
        ''' </summary>
        Friend Overrides Function ICustomTypeDescriptor_GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
            Dim retVal As New List(Of PropertyDescriptor)
            Dim hideSet() As String
            Select Case Me._Action
                ' These plain data actions need no navigation target or script, so every
                ' action-specific property is hidden.
                Case "Add Actors", "Add PreCondition", "Detail", "Add PostCondition", "Refresh", "Update", "Save", "Cancel", "Add Tagged Value", "Add Attribute", "Add Operation", "Add connector tag", "Add note to element", "Add linked element", "Add owned element", "Add owned linked element"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextFormName", "NextPackage", "Script", "TargetChildStereotype", "TargetParentStereotype", "Value"}
                Case "Run script", "Save and run script", "Run script and conditionally Save"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextFormName", "NextPackage", "TargetChildStereotype", "TargetParentStereotype", "Value"}
                Case "Next Package", "Save and Next Package"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextFormName", "Script", "TargetChildStereotype", "TargetParentStereotype", "Value"}
                ' Relative navigation targets a package by parent and child stereotype, so only
                ' those two action-specific properties stay visible.
                Case "Next Package (relative)", "Save and Next Package (relative)"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextFormName", "NextPackage", "Script", "Value"}
                Case "Next Form"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextPackage", "Script", "TargetChildStereotype", "TargetParentStereotype", "Value"}
                Case "Conditional next form"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextPackage", "TargetChildStereotype", "TargetParentStereotype", "Value"}
                Case "Up to parent"
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextFormName", "NextPackage", "Script", "TargetChildStereotype", "TargetParentStereotype", "Value"}
                Case Else
                    hideSet = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage", "DefaultValue", "NextFormName", "NextPackage", "Script", "TargetChildStereotype", "TargetParentStereotype", "Value"}
            End Select

            ' Queries by type rather than by instance, so this object's own descriptor is not
            ' consulted again; the list comes from reflected properties filtered by the grid's
            ' attributes.
            Dim originalProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me.GetType(), attributes)
            For Each pd As PropertyDescriptor In originalProperties
                Dim propName As String = pd.Name
                ' Matching is by exact property name, so renaming a property means updating every
                ' hide set above, or it will start showing for all actions.
                If Not hideSet.Contains(propName) Then
                    'Add only visible properties
                    retVal.Add(pd)
                End If
            Next
            Return New PropertyDescriptorCollection(retVal.ToArray())
        End Function

        <Category("Data"), Description("Script"), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", _
         "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
        Public Property Script() As String
            Get
                Return _Script
            End Get
            Set(ByVal value As String)
                _Script = value
            End Set
        End Property
        Private _Script As String = ""

    End Class

    ''' <summary>
    ''' Offers an exclusive standard list, so the grid shows a drop-down instead of a free-text box;
    ''' the list returned here is empty.
    ''' </summary>
    Public Class NextFormConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return New StandardValuesCollection(New String() {})
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Supplies the stereotype choices for TargetParentStereotype and TargetChildStereotype as an
    ''' exclusive drop-down.
    ''' </summary>
    Public Class StereotypeListSelectorConverter
        Inherits StringConverter

        Private Shared _CSV As String = ""

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the text in a shared field, so one call affects every instance of this converter.
        ''' </summary>
        Public Shared Sub setInfo(ByVal pCSV As String)
            _CSV = pCSV
        End Sub

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            ' Always returns the single entry "<All>", whatever the context.
            Return New StandardValuesCollection({"<All>"})
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' The non-exclusive flag lets the grid accept typed text for Action; the string typed must
    ''' match a Case label in ICustomTypeDescriptor_GetProperties exactly to change which properties
    ''' show.
    ''' </summary>
    Public Class ButtonActionConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return New StandardValuesCollection(New String() {})
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            ' False means typed values are accepted even though they are not in the empty standard
            ' list above.
            Return False
        End Function

    End Class

End Namespace
