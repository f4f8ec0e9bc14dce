Imports System.ComponentModel

Namespace ControlProperties
''' <summary>
''' Supplies an empty drop-down. Because the list is not exclusive, the grid still accepts free
''' text.
''' </summary>
Public Class CheckBoxSourceConverter
  Inherits StringConverter          ' Use StringConverter To be able To convert the description string To the correct enumeration But use FindString

  ''' <summary>Is or has standard values</summary>
  Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
    Return True
  End Function

  ''' <summary>Return standard values</summary>
  Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection

    Return New TypeConverter.StandardValuesCollection(New String() {})
  End Function

  ''' <summary>Force selection of a standard value the list is exclusive</summary>
  Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
    ' False lets a value outside the (empty) list be typed in.
    Return False
  End Function


End Class
End Namespace
