Imports System.ComponentModel
Imports System.Drawing.Design

Namespace ControlProperties
''' <summary>
''' Data grid definition: the grid's target and columns are held in its DGDefinition.
''' </summary>
Public Class DataGridViewProperties
  Inherits CD

  <Description("eaForms control type"), Category("Description"), [ReadOnly](True)> _
  Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
    Get
      Return ControlProperties.ControlTypes.DataGridView
    End Get
  End Property

  <Category("Data"), Description("Data grid definition"), Editor(GetType(DataGridViewEditor), GetType(UITypeEditor))> _
  Public Property DGDefinition As DGDefinition

End Class
End Namespace
