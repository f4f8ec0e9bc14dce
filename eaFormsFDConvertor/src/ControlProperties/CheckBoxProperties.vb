' Describes a check box on a designed form as a CD subclass. It reports the CheckBox control type
' and adds save-on-change, text alignment, data source, default state and display text to the
' geometry, colour and font held by the base class. Each added setter stores its value and then
' calls the base updateControl. Instances come from one of three constructors: the parameterless
' one keeps the field defaults, the copy constructor reads the shared and check-box properties off
' another instance, and the third takes a name and bounds.
Imports System.ComponentModel
Imports PririLia

Namespace ControlProperties
Public Class CheckBoxProperties
  Inherits CD

  ''' <summary>Stores Form MDG</summary>
  Dim _MDG As String = ""

  ''' <summary>Stores associated element type</summary>
  Dim _ElementType As String = ""

  ''' <summary>Control Type</summary>
  ''' <remarks></remarks>
  <Description("eaForms control type"), Category("Description"), [ReadOnly](True)> _
  Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
    Get
      ' The base name getter builds default names from this value: with no name set and ControlID
      ' 7, name returns and keeps "CheckBox_7".
      Return ControlProperties.ControlTypes.CheckBox
    End Get
  End Property

#Region "Properties - separated so can be extended without modfication of class"


  ''' <summary>Flag to indicate that form contents should be saved on changes to the current control</summary>
  ''' <remarks></remarks>
  Dim _SaveOnChange As Boolean = True
  ''' <summary>
  ''' Starts True for objects made by the parameterless constructor, but the name-and-bounds
  ''' constructor sets it to False.
  ''' </summary>
  <Category("Attributes"), Description("Flag to indicate that form contents should be saved on changes to the current control")> _
  Public Property SaveOnChange As Boolean
    Get
      Return _SaveOnChange
    End Get
    Set(ByVal value As Boolean)
      _SaveOnChange = value
      updateControl()
    End Set
  End Property


  ''' <summary>Vertical and Horizontal alignment of text within control</summary>
  ''' <remarks></remarks>
  Dim _ContentAlign As String = "Centre"
  ''' <summary>
  ''' ContentAlignConverter supplies the grid's choices, and the stored default here is "Centre",
  ''' whereas LabelProperties starts at "MiddleCenter".
  ''' </summary>
  <Category("Presentation"), Description("Text align"), TypeConverter(GetType(ContentAlignConverter))> _
  Public Property TextAlign As String
    Get
      Return _ContentAlign
    End Get
    Set(ByVal value As String)
      _ContentAlign = value
      updateControl()
    End Set
  End Property


  ''' <summary>Control value</summary>
  ''' <remarks>Only exposed to property form and not part of xml</remarks>
  Dim _Value As String = "TV.SetCheckBoxSource"
  ''' <summary>
  ''' CheckBoxSourceConverter lists no standard values and is not exclusive, so the grid accepts any
  ''' typed text here.
  ''' </summary>
  <Category("Data"), Description("Data source"), TypeConverter(GetType(CheckBoxSourceConverter))> _
  Public Property Datasource As String
    Get
      Return _Value
    End Get
    Set(ByVal value As String)
      _Value = value
      updateControl()
    End Set
  End Property

  ''' <summary>Default state True = checked, False = unchecked</summary>
  ''' <remarks></remarks>
  Dim _DefaultState As Boolean = False
  <Category("Data"), Description("Default state")> _
  Public Property DefaultState As Boolean
    Get
      Return _DefaultState
    End Get
    Set(ByVal value As Boolean)
      ' Convert.ToBoolean on a Boolean returns it unchanged, so this stores the value as given.
      _DefaultState = Convert.ToBoolean(value)
      updateControl()
    End Set
  End Property

  ''' <summary>Display text for the control</summary>
  Dim _DisplayText As String = ""
  <Description("Display text"), Category("Description"), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
  Public Property DisplayText As String
    Get
      Return _DisplayText
    End Get
    Set(ByVal value As String)
      _DisplayText = value
      updateControl()
    End Set
  End Property

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Base constructor
  ''' </summary>
  ''' <remarks></remarks>
  Sub New()

  End Sub

  ''' <summary>
  ''' Copy constructor
  ''' </summary>
  ''' <param name="pCD"></param>
  ''' <remarks></remarks>
  Sub New(ByVal pCD As CheckBoxProperties)
    ' Reading pCD.name fixes the source's name on the copy, including a synthesised one such as
    ' "CheckBox_7", so the copy's own ControlID never feeds its name. Any exception is logged and
    ' stops the copy at the failing assignment, leaving the later properties at their field
    ' defaults.
    Try
      ' Get details of initial control
      name = pCD.name
      x = pCD.x
      y = pCD.y
      width = pCD.width
      height = pCD.height
      BackColor = pCD.BackColor
      ForeColor = pCD.ForeColor
      ' Font is a reference type, so the copy and the source hold the same Font object.
      Font = pCD.Font
      ToolTip = pCD.ToolTip
      Enabled = pCD.Enabled
      tabOrder = pCD.tabOrder
      Anchor = pCD.Anchor
      Autosize = pCD.Autosize
      ' unique properties
      DefaultState = pCD.DefaultState
      Datasource = pCD.Datasource
      DisplayText = pCD.DisplayText
      TextAlign = pCD.TextAlign
      SaveOnChange = pCD.SaveOnChange
    Catch ex As Exception
      PririLia.velvivanLogger.reportException("Control definition copy constructor exception ", ex.ToString)
    End Try

  End Sub

  ''' <summary>
  ''' Replaces some field defaults: the data source becomes empty instead of "TV.SetCheckBoxSource"
  ''' and SaveOnChange becomes False, while TextAlign and DisplayText keep "Centre" and "".
  ''' </summary>
  Sub New(ByVal pName As String, ByVal px As Int32, ByVal py As Int32, ByVal pw As Int32, ByVal ph As Int32)
    ' Because a name is set here, the getter will not synthesise one from the control type and
    ' ControlID.
    name = pName
    x = px
    y = py
    width = pw
    height = ph
    DefaultState = False
    Datasource = ""
    SaveOnChange = False
  End Sub


#End Region

End Class
End Namespace
