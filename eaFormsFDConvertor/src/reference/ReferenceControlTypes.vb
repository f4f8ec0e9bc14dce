Namespace reference
    ''' <summary>
    ''' List of constructs that can be handled by the Screen form, and therefore need
    ''' to be reported to the Programmer for upfit.
    ''' </summary>
    Public Class ReferenceControlTypes

        ''' <summary>
        ''' Two-character prefixes that mark a column's source as attribute, element or method.
        ''' </summary>
        Public Const colTypeAttribute As String = "A:"
        Public Const colTypeElement As String = "E:"
        Public Const colTypeMethod As String = "M:"


#Region "Control Names"
        ''' <summary>
        ''' The order starts with ctNotSet, so index 0 means no type. The array is built per
        ''' instance from the constants below.
        ''' </summary>
        Public ControlTypesAsString() As String = {ctNotSet, ctLabel, ctLinkLabel, ctButton, ctListView, ctComboBox, ctTextBox, ctRichTextBox, ctRelatedElement, ctCheckBox, ctDataGrid}

        Public Const ctNotSet As String = "NotSet"
        ''' <summary>
        ''' Type names are lower case, and plain "=" string comparison is case-sensitive.
        ''' </summary>
        Public Const ctLabel As String = "eaformslabel"
        Public Const ctLinkLabel As String = "eaformslinklabel"
        Public Const ctButton As String = "eaformsbutton"
        Public Const ctListView As String = "eaformslistview"
        Public Const ctComboBox As String = "eaformscombobox"
        Public Const ctTextBox As String = "eaformstextbox"
        Public Const ctRichTextBox As String = "eaformsrichtextbox"
        Public Const ctRelatedElement As String = "eaformsrelatedelement"
        Public Const ctCheckBox As String = "eaformscheckbox"
        Public Const ctDataGrid As String = "eaformsdatagrid"

#End Region

    End Class
End Namespace
