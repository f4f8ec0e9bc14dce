' Holds the grid-editable settings of a text box: the control type, border style, read-only flag,
' horizontal text alignment, mandatory flag, data source and default value. The border, read-only
' and alignment setters call updateControl, while the data and mandatory setters only store. The
' default constructor gives fixed placeholder geometry and colours. The named constructor also
' fills in the data source, default value, anchor and form type. The copy constructor takes
' ControlID along with the displayed settings.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports PririLia.velvivanLogger


Namespace ControlProperties

''' <summary>
''' Class containing form TextBox properties
''' </summary>
''' <remarks>input parameters in order
''' </remarks>
Public Class TextBoxProperties : Inherits CD
    Sub New()
        ' A new default definition sits at (100,100) with size 50 by 50, coral background and blue
        ' text.
        Me.x = 100
        Me.y = 100
        Me.width = 50
        Me.height = 50
        BackColor = Color.Coral
        ForeColor = Color.Blue

    End Sub

#Region "Properties"

    <Description("eaForms control type"),
         ReadOnlyAttribute(True),
        Category("Description")>
    Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
        Get
            ' Always TextBox, and read-only in the grid.
            Return ControlProperties.ControlTypes.TextBox
        End Get
    End Property


    <Category("Presentation"),
         Description("Border style"),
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

    ''' <summary>
    ''' specifies whether the user can change the text in the TextBox.
    ''' </summary>
    <Description("set control as Read only"),
         Category("Attributes")>
    Public Property isReadOnly As Boolean
        Get
            Return _isReadOnly
        End Get
        Set(value As Boolean)
            _isReadOnly = value
            updateControl()
        End Set
    End Property
    Dim _isReadOnly As Boolean = False


    <Category("Presentation"),
     TypeConverter(GetType(TextHorizontalAlignConverter)),
     Description("Text align")>
    Public Property TextAlign As String
        Get
            Return _TextHorizontalAlign
        End Get
        Set(value As String)
            ' Stored as a string without checks; TextHorizontalAlignConverter only shapes the grid
            ' choices.
            _TextHorizontalAlign = value
            updateControl()
        End Set
    End Property
    ''' <summary>
    ''' The default is the string "Centre", kept exactly as written.
    ''' </summary>
    Dim _TextHorizontalAlign As String = "Centre"

    <Category("Attributes"),
Description("Indicates that a warning is presented to the user should they try to save the form without entering data into the relevant control")>
    Public Property Mandatory As Boolean
        Get
            Return _Mandatory
        End Get
        Set(value As Boolean)
            _Mandatory = value
        End Set
    End Property
    Dim _Mandatory As Boolean = False


    <Description("Data source"),
        Category("Data"),
        TypeConverter(GetType(TextBoxSourcesConverter))>
    Public Property Datasource As String
        Get
            Return _Value
        End Get
        Set(value As String)
            ' The named constructor sets this to the control name, so New(type, "Title", ...)
            ' gives Datasource "Title".
            _Value = value
        End Set
    End Property
    Dim _Value As String = ""

    ''' <summary>
    ''' The multiline editor lets the default value span several lines in the grid.
    ''' </summary>
    <Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"),
    Description("Default state"),
    Category("Data")>
    Public Property DefaultValue As String
        Get
            Return _DefaultValue
        End Get
        Set(value As String)
            _DefaultValue = value
        End Set
    End Property
    Dim _DefaultValue As String = ""

#End Region 'Region "Properties"


#Region "Constructors"

    'copy constructor
    Public Sub New(ByVal pCD As TextBoxProperties)
        ' A Nothing pCD throws on the first read; the exception is reported and swallowed, and the
        ' object keeps its defaults. TextAlign, isReadOnly and BorderStyle call updateControl while
        ' copying.
        Try
            ' ControlID is copied as well, so the copy and the source share the same ID.
            Me.ControlID = pCD.ControlID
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
            Me.DefaultValue = pCD.DefaultValue
            Me.TextAlign = pCD.TextAlign
            Me.isReadOnly = pCD.isReadOnly
            Me.Mandatory = pCD.Mandatory
            Me.BorderStyle = pCD.BorderStyle
        Catch ex As Exception
            reportException("Control definition copy constructor exception ", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The BorderStyle assignment goes through its setter, so updateControl runs during
    ''' construction. For example, New(Element, "Title", 10, 20, 200, 24) places the box at (10,20)
    ''' with size 200 by 24, with DefaultValue "Set default value" and anchor "RL".
    ''' </summary>
    Public Sub New(ByVal pFormType As velvivanObject.velvivanObjectType, ByVal pName As String, ByVal px As Integer, _
             ByVal py As Integer, ByVal pw As Integer, ByVal ph As Integer)
        Me.name = pName
        Me.x = px
        Me.y = py
        Me.width = pw
        Me.height = ph
        Me.BorderStyle = "FixedSingle"
        Me.DefaultValue = "Set default value"
        Me.Anchor = "RL"
        Me.Datasource = pName
        Me.Enabled = True
        ' The field initializer has already set Element before this body runs, so this line
        ' replaces it with the caller's type.
        Me.FormType = pFormType
        BackColor = Color.Coral
        ForeColor = Color.Blue
    End Sub

    ''' <summary>
    ''' Private and set only by the named constructor. Definitions built by the default or copy
    ''' constructor keep Element, because the copy does not carry FormType over.
    ''' </summary>
    Private FormType As velvivanObject.velvivanObjectType = velvivanObject.velvivanObjectType.Element

#End Region 'Constructors

End Class
End Namespace
