Namespace ControlProperties
''' <summary>
''' Enumeration types of control
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ControlProperties

  ''' <summary>Lists the various control types so clear what is being built</summary>

  Enum ControlTypes

    ''' <summary>
    ''' Members are numbered from 0 in declaration order. Inserting or reordering them changes the
    ''' number of every later member wherever it is stored as an integer.
    ''' </summary>
    [Base]            ' Base class definition

    [Button]          ' Base button
    [CheckBox]        ' Basic case
    [ComboBox]        ' Variants  - lists provided in eaForms
    [DataGridView]    '
    [Label]           ' Variants incolude limited set of standard controls for UI
    [LinkLabel]       ' Simple hyperlink to another page in brower
    [ListView]        ' Custom definition different data sources from eaForms
    [RelatedElement]  ' Related element
    [TextBox]         ' Simple singgle line and falls back to label control with multi-line but limited to 255 characters
    [RichTextBox]     'Multi-line but can handle complex data content

  End Enum


  ''' <summary>
  ''' Converts control type enumeration to a string
  ''' </summary>
  ''' <param name="pID"></param>
  ''' <returns> string</returns>
  ''' <remarks>Used When need to use enumerations As a string</remarks>
  Public Shared Function ControlTypeAsString(ByVal pID As ControlProperties.ControlTypes) As String
    ' These strings form the synthesised control names in CD.name, so changing one changes the
    ' names generated for that type. Case Else covers integers cast to the enum that match no
    ' member.
    Select Case pID

      Case ControlProperties.ControlTypes.Base
        Return "Base"
      Case ControlProperties.ControlTypes.Button
        Return "Button"
      Case ControlTypes.CheckBox
        Return "CheckBox"
      Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.ComboBox
        Return "ComboBox"
      Case ControlTypes.DataGridView
        Return "DataGridView"
      Case ControlTypes.Label
        Return "Label"
      Case ControlTypes.LinkLabel
        Return "LinkLabel"
      Case ControlTypes.ListView
        Return "ListView"
      Case ControlTypes.RelatedElement
        Return "RelatedElement"
      Case ControlTypes.TextBox
        Return "TextBox"
      Case ControlTypes.RichTextBox
        Return "RichTextBox"
      Case Else
        Return "UnknownControlType"
    End Select


  End Function

End Class
End Namespace
