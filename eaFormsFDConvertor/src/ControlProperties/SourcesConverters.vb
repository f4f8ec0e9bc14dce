Namespace ControlProperties
''' <summary>
''' Data sources of a text box: like a check box, an open list that takes typed text.
''' </summary>
Public Class TextBoxSourcesConverter
  Inherits CheckBoxSourceConverter
End Class

''' <summary>
''' Data sources of a rich text box, an open list in the same way.
''' </summary>
Public Class RichTextBoxSourcesConverter
  Inherits CheckBoxSourceConverter
End Class
End Namespace
