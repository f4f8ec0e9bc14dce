' Describes a label on a designed form as a CD subclass that reports the Label control type and
' adds text alignment, border style and display text. Each setter stores its value and then calls
' the base updateControl. Its copy constructor also carries over the control ID and the base
' background image, and both non-copy constructors set Enabled explicitly.
Imports System.ComponentModel
Imports PririLia

Namespace ControlProperties
Public Class LabelProperties
  Inherits CD


  ''' <summary>Control Type</summary>
  ''' <remarks></remarks>
  <Description("eaForms control type"), Category("Description"), [ReadOnly](True)> _
  Overrides ReadOnly Property controltype As eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes
    Get
      ' With no name set and ControlID 3, the base name getter returns and keeps "Label_3".
      Return ControlProperties.ControlTypes.Label
    End Get
  End Property


#Region "individual properties"

  ''' <summary>Vertical and Horizontal alignment of text within control</summary>
  ''' <remarks></remarks>
  Dim _ContentAlign As String = "MiddleCenter"
  ''' <summary>
  ''' Choices come from ContentAlignConverter, and the default "MiddleCenter" differs from the check
  ''' box's "Centre".
  ''' </summary>
  <Description("Text align"), TypeConverter(GetType(ContentAlignConverter)), Category("Presentation")> _
  Public Property TextAlign As String
    Get
      Return _ContentAlign
    End Get
    Set(ByVal value As String)
      _ContentAlign = value
      updateControl()
    End Set
  End Property

  ''' <summary>Border style for the control</summary>
  ''' <remarks></remarks>
  Dim _BorderStyle As String = "None"
  ''' <summary>
  ''' Held as a string offered through BorderStyleConverter, starting at "None".
  ''' </summary>
  <TypeConverter(GetType(BorderStyleConverter)), Category("Presentation"), Description("Border style")> _
  Public Property BorderStyle As String
    Get
      Return _BorderStyle
    End Get
    Set(ByVal value As String)
      _BorderStyle = value
      updateControl()
    End Set
  End Property

  ''' <summary>Display text for the control</summary>
  Dim _DisplayText As String = "Enter display text"
  ''' <summary>
  ''' "Enter display text" applies only after the parameterless constructor; the name-and-bounds
  ''' constructor replaces it with "Set label".
  ''' </summary>
  <Category("Description"), Description("Display text"), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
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
    ' The base field already starts True, so this restates the default.
    Enabled = True      ' default to enabled
  End Sub

  ''' <summary>
  ''' Copy constructor for controls
  ''' </summary>
  ''' <param name="pCD"></param>
  ''' <remarks></remarks>
  Sub New(ByVal pCD As LabelProperties)

    ' An exception is logged and ends the copy at the failing assignment, leaving the later
    ' properties at their field defaults.
    Try
      ' Get details of initial control
      FormID = pCD.FormID
      ' The copy takes the source's ID, and name is read from pCD, so a synthesised name such as
      ' "Label_3" is carried over as fixed text.
      ControlID = pCD.ControlID
      name = pCD.name
      x = pCD.x
      y = pCD.y
      width = pCD.width
      height = pCD.height
      BackColor = pCD.BackColor
      ForeColor = pCD.ForeColor
      ' The copy and the source share one Font object.
      Font = pCD.Font
      ToolTip = pCD.ToolTip
      Enabled = pCD.Enabled
      tabOrder = pCD.tabOrder
      Anchor = pCD.Anchor
      Autosize = pCD.Autosize
      ' unique properties
      DisplayText = pCD.DisplayText
      BorderStyle = pCD.BorderStyle
      ' Both objects then share one Image, so xmlBackImage on either encodes the same picture.
      BackImage = pCD.BackImage
      TextAlign = pCD.TextAlign
    Catch ex As Exception
      PririLia.velvivanLogger.reportException("Control definition copy constructor exception ", ex.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Parameters constructor for new control
  ''' </summary>
  ''' <param name="pName"></param>
  ''' <param name="px"></param>
  ''' <param name="py"></param>
  ''' <param name="pw"></param>
  ''' <param name="ph"></param>
  ''' <remarks></remarks>
  Sub New(ByVal pName As String, ByVal px As Int32, ByVal py As Int32, ByVal pw As Int32, ByVal ph As Int32)
    ' An explicit name stops the getter from synthesising one, while BorderStyle and TextAlign
    ' keep "None" and "MiddleCenter".
    name = pName
    x = px
    y = py
    width = pw
    height = ph
    DisplayText = "Set label"
    Enabled = True
  End Sub

#End Region


End Class
End Namespace
