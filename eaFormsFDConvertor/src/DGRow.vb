''' <summary>
''' Serializable grid row record whose fields match DGColumn except width and isReadOnly.
''' </summary>
<Serializable()> Class DGRow
    Public Property ColumnName As String
    Public Property DataField As String
    Public columnType As String
    Public Property ComboBoxDatavalues As String
    Public Property ComboBoxDefaultValue As String

    Sub New()
    End Sub
End Class
