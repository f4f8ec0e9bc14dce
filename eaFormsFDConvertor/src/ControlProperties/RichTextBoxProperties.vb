Imports System.ComponentModel
Imports PririLia.velvivanLogger
Imports System.Windows.Forms.Design

Namespace ControlProperties

''' <summary>
''' Class containing form RichTextBox properties
''' </summary>
''' <remarks>input parameters in order
''' Rich Text Boxes provide text editing functionality with better look and feel compared with the basic TextBox control. 
''' You can change font properties like font color, font back color, font name, font size, in the same TextBox. This was not 
''' possible if using the plain old TextBox control. Any plain text can be converted to Rich Text (containing formatting information) 
''' and then saved for further use. This control by default auto detects hyperlinks and e-mail addresses and highlights them on the 
''' control for the user. You can even perform a search on the text and highlight the results.
''' </remarks>
Public Class RichTextBoxProperties : Inherits CD

#Region "Properties"

#Region "Description"

    <ReadOnlyAttribute(True),
        Category("Description"),
         Description("eaForms control type")>
    Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
        Get
            Return ControlProperties.ControlTypes.RichTextBox
        End Get
    End Property

#End Region 'region="Description"

#Region "Attributes"

    <Category("Attributes"),
         Description("set control as Read only")>
    Public Property isReadOnly As Boolean
        Get
            Return _isReadOnly
        End Get
        Set(value As Boolean)
            ' The value is stored first, then updateControl runs, so the refresh reads the new
            ' read-only state.
            _isReadOnly = value
            updateControl()
        End Set
    End Property
    Dim _isReadOnly As Boolean = False

    <Category("Attributes"),
Description("Indicates that a warning is presented to the user should they try to save the form without entering data into the relevant control")>
    Public Property Mandatory As Boolean
        Get
            Return _Mandatory
        End Get
        Set(value As Boolean)
            ' The value is only stored; nothing in this class raises the save-time warning
            ' described on the attribute.
            _Mandatory = value
        End Set
    End Property
    Dim _Mandatory As Boolean = False

#End Region 'region="Attributes"

#Region "Data"

    <TypeConverter(GetType(RichTextBoxSourcesConverter)),
        Description("Data source"),
        Category("Data")>
    Public Property Datasource As String
        Get
            ' Datasource is kept in _Value, and its setter does not call updateControl.
            Return _Value
        End Get
        Set(value As String)
            _Value = value
        End Set
    End Property
    Dim _Value As String = ""

    ''' <summary>
    ''' The editor is given by type-name strings, so the multiline editor is resolved when the grid
    ''' opens it.
    ''' </summary>
    <Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", _
   "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"),
   Description("Default Text"),
   Category("Data")>
    Public Property DefaultText As String
        Get
            Return _DefaultText
        End Get
        Set(value As String)
            _DefaultText = value
        End Set
    End Property
    Dim _DefaultText As String = ""


#End Region 'region="Data"

#Region "Presentation"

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

#End Region 'region="Presentation"
#End Region 'Region "Properties"

#Region "Constructors"

    Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing pCD throws on the first read, and the exception is reported and swallowed, leaving
    ''' the field defaults. isReadOnly and BorderStyle go through their setters, so updateControl
    ''' runs while copying.
    ''' </summary>
    Sub New(ByVal pCD As RichTextBoxProperties)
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

            Me.Datasource = pCD.Datasource
            Me.DefaultText = pCD.DefaultText
            Me.isReadOnly = pCD.isReadOnly
            Me.Mandatory = pCD.Mandatory
            Me.BorderStyle = pCD.BorderStyle

        Catch ex As Exception
            reportException("Control definition copy constructor exception ", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Errors from the base-class setters are reported rather than thrown, and the assignments
    ''' after the failing one are skipped.
    ''' </summary>
    Sub New(ByVal pName As String, ByVal px As Integer, _
                  ByVal py As Integer, ByVal pw As Integer, _
                  ByVal ph As Integer)
        Try
            Me.name = pName
            Me.x = px
            Me.y = py
            Me.width = pw
            Me.height = ph
            Me.DefaultText = ""
            ' The data source starts as the control name; for example, a control named Notes gets
            ' Datasource "Notes".
            Me.Datasource = pName
        Catch ex As Exception
            reportException(ex.ToString, "")
        End Try

    End Sub


#End Region 'Constructors


End Class
End Namespace
