Imports PririLia
Imports System.ComponentModel

Namespace ControlProperties
''' <summary>
''' Combo box definition. Unlike the label and check box setters, these setters do not call
''' updateControl.
''' </summary>
<Serializable()> _
Public Class ComboBoxProperties
  Inherits CD

  ''' <summary>Default list of values for the combobox - if they select element type</summary>
  ''' <remarks></remarks>
  Const _DefaultElementComboListCSV As String = "Easy,Medium,Difficult"

  ''' <summary>Default list of values for the combobox - if they seletc connector type</summary>
  ''' <remarks></remarks>
  Const _DefaultConnectorComboListCSV As String = "Unspecified, Source->Destination, Destintation->Source,B-Directional"


  ''' <summary>Control Type</summary>
  ''' <remarks></remarks>
  <Description("eaForms control type"), [ReadOnly](True), Category("Description")> _
  Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
    Get
      Return ControlProperties.ControlTypes.ComboBox
    End Get
  End Property

#Region "Properties - separated so can be extended without modfication of class"


  ''' <summary>Flag to indicate that form contents should be saved on changes to the current control</summary>
  ''' <remarks></remarks>
  Dim _SaveOnChange As Boolean = True
  <Category("Attributes"), Description("Flag to indicate that form contents should be saved on changes to the current control")> _
  Public Property SaveOnChange As Boolean
    Get
      Return _SaveOnChange
    End Get
    Set(ByVal value As Boolean)
      _SaveOnChange = value
    End Set
  End Property

  ''' <summary>Flag that data must be entered before the form is saved</summary>
  ''' <remarks></remarks>
  Dim _Mandatory As Boolean = False
  <Description("Indicates that a warning is presented to the user should they try to save the form without entering data into the relevant control"), Category("Attributes")> _
  Public Property Mandatory As Boolean
    Get
      Return _Mandatory
    End Get
    Set(ByVal value As Boolean)
      _Mandatory = value
    End Set
  End Property


  ''' <summary>Control value</summary>
  ''' <remarks>Only exposed to property form and not part of xml</remarks>
  Dim _Value As String
  ''' <summary>
  ''' No initialiser, so Datasource is Nothing until assigned.
  ''' </summary>
  <Category("Data"), Description("Data source"), TypeConverter(GetType(TextBoxSourcesConverter))> _
  Public Property Datasource As String
    Get
      Return _Value
    End Get
    Set(ByVal value As String)
      _Value = value
    End Set
  End Property

  ''' <summary>List of values for the combobox</summary>
  ''' <remarks></remarks>
  Dim _ComboListSource As String = ""
  <Category("Data"), Description("Default state")> _
  Public Property ComboListValues As String
    Get
      Return _ComboListSource
    End Get
    Set(ByVal value As String)
      _ComboListSource = value
    End Set
  End Property

  ''' <summary>Is the list of values sorted?</summary>
  ''' <remarks></remarks>
  Dim _ComboListSorted As Boolean = True
  <Category("Data"), Description("Default state")> _
  Public Property ComboListSorted As Boolean
    Get
      Return _ComboListSorted
    End Get
    Set(ByVal value As Boolean)
      _ComboListSorted = value
    End Set
  End Property

  ''' <summary>List of dafault values for a combobox</summary>
  ''' <remarks></remarks>
  Dim _DefaultValue As String = ""
  ''' <summary>
  ''' The drop-down list comes from the shared CSV given to ComboBoxListSelectorConverter.setInfo,
  ''' not from this instance's ComboListValues. It shows whatever was set last, for all combo boxes.
  ''' </summary>
  <Category("Data"), Description("Default state"), TypeConverter(GetType(ComboBoxListSelectorConverter))> _
  Public Property DefaultValue As String
    Get
      Return _DefaultValue
    End Get
    Set(ByVal value As String)
      _DefaultValue = value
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
  Sub New(ByVal pCD As ComboBoxProperties)
    ' Any exception is logged rather than thrown, leaving a partly copied object.
    Try
      ' Get details of initial control
      name = pCD.name
      x = pCD.x
      y = pCD.y
      width = pCD.width
      height = pCD.height
      BackColor = pCD.BackColor
      ForeColor = pCD.ForeColor
      Font = pCD.Font
      ToolTip = pCD.ToolTip
      Enabled = pCD.Enabled
      tabOrder = pCD.tabOrder
      Anchor = pCD.Anchor
      Autosize = pCD.Autosize
      ' unique properties
      ComboListSorted = pCD.ComboListSorted
      ComboListValues = pCD.ComboListValues
      Datasource = pCD.Datasource
      DefaultValue = pCD.DefaultValue
      Mandatory = pCD.Mandatory
      SaveOnChange = pCD.SaveOnChange
    Catch ex As Exception
      PririLia.velvivanLogger.reportException("Control definition copy constructor exception ", ex.ToString)
    End Try

  End Sub

  ''' <summary>
  ''' Constructor for new control from toolbox
  ''' </summary>
  ''' <param name="pType"></param>
  ''' <param name="pName"></param>
  ''' <param name="px"></param>
  ''' <param name="py"></param>
  ''' <param name="pw"></param>
  ''' <param name="ph"></param>
  ''' <remarks></remarks>
  Sub New(ByVal pType As ControlProperties.ControlTypes, ByVal pName As String, ByVal px As Int32, ByVal py As Int32, ByVal pw As Int32, ByVal ph As Int32)

    ' SaveOnChange is not set here, so it keeps the field default True, and Datasource stays
    ' Nothing. Both differ from the check box constructor.
    name = pName
    x = px
    y = py
    width = pw
    height = ph

    ComboListSorted = True
    ComboListValues = "" ' defaultvalues
    DefaultValue = ""
    Mandatory = False
  End Sub

#End Region

End Class
End Namespace
