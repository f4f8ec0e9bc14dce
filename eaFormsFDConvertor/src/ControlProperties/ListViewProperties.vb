Imports System.ComponentModel

Namespace ControlProperties
''' <summary>
''' List view definition: which list it shows, and for the operations and SQL lists what to fill
''' it from.
''' </summary>
Public Class ListViewProperties
  Inherits CD

  <Description("eaForms control type"), Category("Description"), [ReadOnly](True)> _
  Overrides ReadOnly Property controltype As ControlProperties.ControlTypes
    Get
      Return ControlProperties.ControlTypes.ListView
    End Get
  End Property

  ''' <summary>One of the list names of ReferenceListView, such as lvSQL</summary>
  <Category("Data"), Description("List view type")> _
  Public Property ListViewType As String = ""

  <Category("Data"), Description("Value")> _
  Public Property Value As String = ""

  <Category("Data"), Description("SQL query"), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
  Public Property SQLQuery As String = ""

  <Category("Attributes"), Description("Indicates that a warning is presented to the user should they try to save the form without entering data into the relevant control")> _
  Public Property Mandatory As Boolean = False

  <Category("Attributes"), Description("Flag to indicate that form contents should be saved on changes to the current control")> _
  Public Property SaveOnChange As Boolean = False

End Class
End Namespace
