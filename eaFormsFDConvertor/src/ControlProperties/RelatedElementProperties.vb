' Holds the grid-editable settings of a related-element control. These are a fixed control type, a
' mandatory flag, a read-only GUID and four strings for the related element and connector type and
' stereotype. No setter here calls updateControl, so every value is only stored. A definition is
' built empty, by copying another, or from a name and geometry.
#Region "Imports"

Imports System.ComponentModel
Imports PririLia.velvivanLogger

#End Region 'Imports

Namespace ControlProperties

''' <summary>
''' Class containing form Related Element(s) properties
''' </summary>
''' <remarks>input parameters in order</remarks>
<Serializable()> Public Class RelatedElementProperties : Inherits CD

    ''' <summary>
    ''' Copies the shared layout and appearance fields and then the five related-element settings.
    ''' GUID is not copied, and its setter would ignore the value anyway.
    ''' </summary>
    Sub New(ByVal pCD As RelatedElementProperties)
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

            Me.Mandatory = pCD.Mandatory
            Me.RelatedElementType = pCD.RelatedElementType
            Me.RelatedElementStereotype = pCD.RelatedElementStereotype
            Me.RelatedConnectorType = pCD.RelatedConnectorType
            Me.RelatedConnectorStereotype = pCD.RelatedConnectorStereotype

        Catch ex As Exception
            ' Fields assigned before an exception keep their copied values, and the rest keep
            ' their defaults.
            reportException("Control definition copy constructor exception ", ex.ToString)
        End Try
    End Sub

    Sub New()
    End Sub

    Sub New(ByVal pType As ControlProperties.ControlTypes, ByVal pName As String, ByVal px As Integer, _
             ByVal py As Integer, ByVal pw As Integer, ByVal ph As Integer)
        ' The pType argument is not stored, because controltype is fixed by the override below.
        Me.name = pName
        Me.x = px
        Me.y = py
        Me.width = pw
        Me.height = ph
        Me.Mandatory = False
    End Sub

#Region "Properties"

#Region "Description"

    <Description("eaForms control type"),
         Category("Description"),
          ReadOnlyAttribute(True)>
    Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
        Get
            ' Always RelatedElement, and read-only in the grid.
            Return ControlProperties.ControlTypes.RelatedElement
        End Get
    End Property

#End Region 'region="Description"

#Region "Attributes"

    <Category("Attributes"),
Description("Indicates that a warning is presented to the user should they try to save the form without entering data into the relevant control")>
    Public Property Mandatory As Boolean
        Get
            Return _Mandatory
        End Get
        Set(value As Boolean)
            ' The flag is only stored here, and nothing in this class reacts to it.
            _Mandatory = value
        End Set
    End Property
    Dim _Mandatory As Boolean = False

    <Category("Attributes"),
Description("GUID used to ensure uniqueness"),
ReadOnlyAttribute(True)>
    Public Property GUID As String
        Get
            ' The setter below discards its value, so neither the grid nor code can change _GUID
            ' through this property.
            Return Me._GUID
        End Get
        Set(value As String)
        End Set
    End Property
    Dim _GUID As String = ""

#End Region

#Region "Data"

    <Description("RelatedElementType"),
Category("Data")>
    Public Property RelatedElementType As String
        Get
            Return _RelatedElementType
        End Get
        Set(value As String)
            _RelatedElementType = value
        End Set
    End Property
    ''' <summary>
    ''' This field and the next two have no initializer, so they start as Nothing, while
    ''' _RelatedConnectorStereotype starts as "". A copy of a fresh definition carries those Nothing
    ''' values over.
    ''' </summary>
    Private _RelatedElementType As String

    <Description("RelatedElementStereotype"),
Category("Data")>
    Public Property RelatedElementStereotype As String
        Get
            Return _RelatedElementStereotype
        End Get
        Set(value As String)
            _RelatedElementStereotype = value
        End Set
    End Property
    Private _RelatedElementStereotype As String

    <Description("RelatedConnectorType"),
Category("Data")>
    Public Property RelatedConnectorType As String
        Get
            Return _RelatedConnectorType
        End Get
        Set(value As String)
            _RelatedConnectorType = value
        End Set
    End Property
    Private _RelatedConnectorType As String

    <Description("RelatedConnectorStereotype"),
Category("Data")>
    Public Property RelatedConnectorStereotype As String
        Get
            Return _RelatedConnectorStereotype
        End Get
        Set(value As String)
            _RelatedConnectorStereotype = value
        End Set
    End Property
    Private _RelatedConnectorStereotype As String = ""

#End Region 'region="Data"

#End Region 'Region "Properties"

End Class
End Namespace
