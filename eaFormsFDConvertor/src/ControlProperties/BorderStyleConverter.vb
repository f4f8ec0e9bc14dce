Imports System.ComponentModel

Namespace ControlProperties
''' <summary>
''' A control either has no border or a single line, so only those two values can be chosen.
''' </summary>
Public Class BorderStyleConverter
  Inherits StringConverter

  Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
    Return True
  End Function

  Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
    Return New StandardValuesCollection(New String() {BorderStyle.None.ToString, BorderStyle.FixedSingle.ToString})
  End Function

  Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
    Return True
  End Function

End Class
End Namespace
