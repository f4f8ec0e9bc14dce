''' <summary>
''' Serializable record of four untyped values: MDG, element type, stereotype and main stereotype.
''' </summary>
<Serializable()> Friend Class DGtriplets
    Public Property MDG As Object
    Public Property ElementType As Object
    Public Property Stereotype As Object
    Public Property MainStereotype As Object
End Class
