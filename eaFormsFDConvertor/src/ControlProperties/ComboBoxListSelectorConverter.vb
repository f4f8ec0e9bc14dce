Imports System.ComponentModel

Namespace ControlProperties
''' <summary>
''' The CSV is held in a shared field, so one list serves every property grid in the process until
''' setInfo is called again.
''' </summary>
Public Class ComboBoxListSelectorConverter
  Inherits StringConverter          ' Use StringConverter To be able To convert the description string To the correct enumeration But use FindString

  ''' <summary>CSV for the combobox drop down list</summary>
  ''' <remarks></remarks>
  Private Shared _CSV As String = ""

  ''' <summary>set up the drop down list values</summary>
  ''' <param name="pCSV"></param>
  ''' <remarks></remarks>
  Public Shared Sub setInfo(ByVal pCSV As String)
    _CSV = pCSV
  End Sub

  ''' <summary>Is or has standard values</summary>
  Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
    Return True
  End Function

  ''' <summary>Return standard values</summary>
  Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection

    ' A Nothing result falls back to an empty list rather than failing when the grid opens.
    Dim values As ArrayList = eaFormsFDConvertor.util.CSVArrayListConversion.convertComplexCSVtoArrayList(_CSV)
    If values IsNot Nothing Then
      Return New TypeConverter.StandardValuesCollection(values)
    Else
      Return New TypeConverter.StandardValuesCollection(New String() {})
    End If
  End Function

  ''' <summary>Force selection of a standard value the list is exclusive</summary>
  Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
    ' Exclusive, so only listed values can be chosen; an empty CSV leaves nothing to pick.
    Return True
  End Function


End Class
End Namespace
