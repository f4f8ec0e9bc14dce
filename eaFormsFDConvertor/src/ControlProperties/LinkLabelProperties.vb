' Holds the editable settings of a link label for a property grid. The settings are a fixed
' control type, text alignment, border style, display text, a link URL and an optional URL
' argument. The attributes on each property set the grid category, the description and the
' dropdown or editor the grid uses. Only the alignment, border and display-text setters call
' updateControl; the URL setters only store the value. ContentAlignConverter supplies the
' alignment choices shown in the dropdown.
#Region "Imports"

Imports PririLia.velvivanLogger
Imports System.ComponentModel

#End Region 'Imports

Namespace ControlProperties

''' <summary>
''' Class containing LinkLabel control type properties
''' </summary>
''' <remarks>input parameters in order
''' </remarks>
Public Class LinkLabelProperties : Inherits CD


#Region "Properties"

#Region "Description"

    ''' <summary>
    ''' Always reports LinkLabel, and the ReadOnly attribute greys it out in the grid, so a user
    ''' cannot change the type of an existing definition.
    ''' </summary>
    <CategoryAttribute("Description"), _
        DescriptionAttribute("eaForms control type"), _
        ReadOnlyAttribute(True)> _
    Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
        Get
            Return ControlProperties.ControlTypes.LinkLabel
        End Get
    End Property

#End Region 'region="Description"

#Region "Presentation"

    ''' <summary>
    ''' Defines the text alignment
    ''' </summary>
    <CategoryAttribute("Presentation"),
    DescriptionAttribute("Text align"),
    TypeConverter(GetType(ContentAlignConverter))>
     Public Property TextAlign As String
        Get
            Return _ContentAlign
        End Get
        Set(value As String)
            ' The value is kept as a plain string. The converter only offers dropdown choices and
            ' does not make them exclusive, so a typed value such as "Left" is stored unchanged.
            _ContentAlign = value
            updateControl()
        End Set
    End Property
    ''' <summary>
    ''' "MiddleLeft" equals ContentAlignment.MiddleLeft.ToString, which is one of the nine names the
    ''' converter lists.
    ''' </summary>
    Private _ContentAlign As String = "MiddleLeft"

    ''' <summary>
    ''' Property indicating the Link URL string
    ''' </summary>
    <Description("Link URL"), Category("Data")>
    Public Property LinkURL As String
        Get
            Return _LinkURL
        End Get
        Set(value As String)
            ' Unlike the presentation setters, this one does not call updateControl, so a URL
            ' change triggers no refresh.
            _LinkURL = value
        End Set
    End Property
    Dim _LinkURL As String = "www.DorviBex.com"

    ''' <summary>
    ''' If required this is the URL argument to be passed
    ''' </summary>
    <Description("Optional URL argument"), Category("Data")>
    Public Property URLArgument As String
        Get
            Return _URLArgument
        End Get
        Set(value As String)
            _URLArgument = value
        End Set
    End Property
    ''' <summary>
    ''' An empty string means no argument is passed.
    ''' </summary>
    Dim _URLArgument As String = ""

    <Description("Border style"),
        Category("Presentation"),
         TypeConverter(GetType(BorderStyleConverter))>
    Public Property BorderStyle As String
        Get
            Return _BorderStyle
        End Get
        Set(value As String)
            _BorderStyle = value
            updateControl()
        End Set
    End Property
    Private _BorderStyle As String = "FixedSingle"

#End Region 'Region "Presentation"

#Region "Data"

    ''' <summary>
    ''' The Editor attribute opens a multiline string editor in the grid, so display text can hold
    ''' line breaks. The editor types are named by string and loaded at design time.
    ''' </summary>
    <Description("Display text"),
         Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"),
    Category("Description")>
    Public Property DisplayText As String
        Get
            Return _DisplayText
        End Get
        Set(value As String)
            _DisplayText = value
            updateControl()
        End Set
    End Property
    Private _DisplayText As String = "DorviBex"

#End Region 'region="Data"

#End Region 'Region "Properties"

#Region "Constructors"

    Sub New()
    End Sub

    'copy constructor
    Sub New(ByVal pCD As LinkLabelProperties)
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

            ' BorderStyle, TextAlign and DisplayText go through their setters, so updateControl
            ' runs during construction.
            Me.BorderStyle = pCD.BorderStyle
            Me.TextAlign = pCD.TextAlign
            Me.LinkURL = pCD.LinkURL
            Me.URLArgument = pCD.URLArgument
            Me.DisplayText = pCD.DisplayText

        Catch ex As Exception
            ' Fields assigned before the failure keep their copied values, and the later ones keep
            ' their field defaults.
            reportException("Control definition copy constructor exception ", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only the name and geometry are set here. LinkURL is cleared to "" instead of keeping its
    ''' field default, and TextAlign, BorderStyle and DisplayText keep their defaults without
    ''' calling updateControl.
    ''' </summary>
    Sub New(ByVal pName As String, ByVal px As Integer, ByVal py As Integer, ByVal pw As Integer, ByVal ph As Integer)
        Me.name = pName
        Me.x = px
        Me.y = py
        Me.width = pw
        Me.height = ph
        Me.URLArgument = ""
        Me.LinkURL = ""
    End Sub

#End Region 'Constructors

End Class

''' <summary>
''' Return Content Align enumeration to designer
''' </summary>
Public Class ContentAlignConverter : Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        ' True makes the property grid show a dropdown for TextAlign.
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' The names come from the ContentAlignment enum and are listed bottom, middle, then top.
        ' For example, TopRight.ToString gives "TopRight", the string stored when that entry is
        ' picked.
        Return New StandardValuesCollection(New String() {ContentAlignment.BottomCenter.ToString, _
                                                          ContentAlignment.BottomLeft.ToString, _
                                                          ContentAlignment.BottomRight.ToString, _
                                                          ContentAlignment.MiddleCenter.ToString, _
                                                          ContentAlignment.MiddleLeft.ToString, _
                                                          ContentAlignment.MiddleRight.ToString, _
                                                          ContentAlignment.TopCenter.ToString, _
                                                          ContentAlignment.TopLeft.ToString, _
                                                          ContentAlignment.TopRight.ToString})
    End Function

End Class
End Namespace
