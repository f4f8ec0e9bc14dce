Imports System.ComponentModel
Imports eaFormsFDConvertor.reference

Namespace ControlProperties
''' <summary>
''' Text in a single line box is placed left, centre or right, with the preset texts.
''' </summary>
Public Class TextHorizontalAlignConverter
  Inherits StringConverter

  Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
    Return True
  End Function

  Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
    Return New StandardValuesCollection(New String() {ReferenceControlPresets.cTAlignLeft, ReferenceControlPresets.cTAlignCenter, ReferenceControlPresets.cTAlignRight})
  End Function

  Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
    Return True
  End Function

End Class
End Namespace
