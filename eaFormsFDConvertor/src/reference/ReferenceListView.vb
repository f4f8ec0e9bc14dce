Namespace reference
    ''' <summary>
    ''' Names given to list view controls. Lookups by control name depend on these exact values.
    ''' </summary>
    Friend Class ReferenceListView
        ''' <summary>
        ''' Constants used to define the name of individual list view elements
        ''' </summary>
        Friend Const clvActors = "lvActors" 'used When User converts from a monolithic concept of GRS into separate actors,PostConditions and PreConditions lists.

        Friend Const clvPreConditions = "lvPreConditions"
        Friend Const clvPostConditions = "lvPostConditions"
        Friend Const clvAttributes = "lvAttributes"
        Friend Const clvOperations = "lvOperations"
        Friend Const clvLinks = "lvLinks"
        Friend Const clvElements = "lvElements"
        Friend Const clvTaggedValues = "lvTaggedValues"
        Friend Const clvSQL = "lvSQL"
        ''' <summary>
        ''' Does not follow the "lv" prefix used by the other names.
        ''' </summary>
        Friend Const clvElementFiles = "element.Files"

        'List View and Combo Box for package processing
        Friend Const clvPackages = "lvPackages" 'comboPackages
        Friend Const clvConnTags = "lvConnTags"
    End Class
End Namespace
