''' <summary>
''' What every new-format control gives its form: its type and its name.
''' </summary>
Public Interface I_ControlProperties
    ReadOnly Property controltype As ControlProperties.ControlProperties.ControlTypes
    Property name As String
End Interface
