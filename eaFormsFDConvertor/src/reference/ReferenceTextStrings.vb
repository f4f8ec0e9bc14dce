Namespace reference

    ''' <summary>
    ''' Fixed user-facing texts. Code that compares control text with these values must use the
    ''' constants, so that editing the wording here changes both sides.
    ''' </summary>
    Friend Class ReferenceTextStrings

        '''<summary>
        ''' Text string used to add to warning message box
        ''' </summary>
        Friend Const c2Remove As String = "To remove"

        ''' <summary>
        ''' A selector returning exactly this text means every item was chosen.
        ''' </summary>
        Friend Const cSAll As String = "<All>" ' used in selector dialogs to check if all has been selected.
        ''' <summary>
        ''' String used to add custom arguments to args for users.
        ''' </summary>
        Friend Const cOptionalArgument As String = "Optionally selected argument"

        Friend Const cFormNameString As String = "Enter a unique name for form"
        Friend Const cFromElementTypeString As String = "Select the element type associated with this form"
        Friend Const cContentsString As String = "Select contents from drop down"
        'initial string for tagged value entry when tbTaggedValue text box selected for form convertor
        Friend Const cContentsStringTaggedValue As String = "Select tagged value from drop down or type a new tagged value here"
        Friend Const cActionString As String = "Select action from list"
        Friend Const cSpecifyATaggedValue As String = "Specify a tagged value"
        Friend Const cTypeANewTaggedValue As String = "Type a new tagged value"
        Friend Const cTaggedValueSet As String = "Tagged value set"
        ''' <summary>
        ''' Fixed name for a placeholder element.
        ''' </summary>
        Friend Const cMyTemporaryElement As String = "My Temporary Element"

        Friend Const ctbLinkedElementField As String = "Linked package status"

    End Class
End Namespace
