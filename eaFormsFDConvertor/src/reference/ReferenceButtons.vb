Namespace reference

    ''' <summary>
    ''' System Button Action constants
    ''' </summary>
    Public Class ReferenceButtons

#Region "Action Button definitions"
        ''' <summary>
        ''' Button marked as "Add Actors" has one function => Add Actors to Use Case Element.
        ''' Text contains no constructs to map onto the EA Repository
        ''' </summary>
        Public Const cbtAddActors As String = "Add Actors"

        ''' <summary>
        ''' Button marked as "Add PreCondition" has one function => Add PreCondition to Use Case Element.
        ''' </summary>
        Public Const cbtAddPreCondition As String = "Add PreCondition"

        ''' <summary>
        ''' Button marked as "Detail" has one function => Refresh the display since the element has been changed.
        ''' </summary>
        Public Const cbtDetail As String = "Detail"

        ''' <summary>
        ''' Button marked as "Add PostCondition" has one function => Add PostCondition to Use Case element.
        ''' </summary>
        Public Const cbtAddPostCondition As String = "Add PostCondition"

        ''' <summary>
        ''' Button marked as "Refresh" has one function => refresh the display since the element has been changed.
        ''' </summary>
        Public Const cbtRefresh As String = "Refresh"

        ''' <summary>
        ''' Button marked "Save" saves the elements associated with a form to the EA repository.
        ''' </summary>
        Public Const cbtSave As String = "Save"

        ''' <summary>
        ''' Button marked as Update has one function => Save change to Element
        ''' </summary>
        Public Const cbtUpdate As String = "Update"

        ''' <summary>
        '''  The Cancel button has two functions a) close the current control window, and b) carry out any element reset specified.
        '''  Object in View Window are in the following format Action=Cancel+New
        '''  The available options following the intial cancel object are New, Reset, Update
        ''' </summary>
        Public Const cbtCancel As String = "Cancel"

        ''' <summary>
        ''' TV - If user is adding multiple tagged values - once added it is not necessary to switch to
        ''' this dialog again.
        ''' </summary>
        Public Const cbtTaggedValue As String = "Add Tagged Value"

        ''' <summary>
        ''' Action texts below identify button behaviour by exact string, so renaming one changes
        ''' which action a stored button maps to.
        ''' </summary>
        Public Const cbtAddAttribute As String = "Add Attribute"

        Public Const cbtAddOperation As String = "Add Operation"

        Public Const cbtConnTag As String = "Add connector tag"

        Public Const cbtAddNote As String = "Add note to element"

        Public Const cbtAddLinkedElement As String = "Add linked element"
        Public Const cbtAddOwnedElement As String = "Add owned element"
        Public Const cbtAddOwnedLinkedElement As String = "Add owned linked element"

        ''' <summary>
        ''' Same text as cbtAddLinkedElement. Both constants match the same stored value.
        ''' </summary>
        Public Const cALE As String = "Add linked element"
        ''' <summary>
        ''' Wording differs from cbtAddOwnedLinkedElement ("Owned and linked" vs "owned linked"), so
        ''' the two never match each other.
        ''' </summary>
        Public Const cAOLE As String = "Add Owned and linked element"
        ''' <summary>
        ''' Same text as cbtAddOwnedElement.
        ''' </summary>
        Public Const cAOE As String = "Add owned element"

        Public Const cbtSaveAndRunScript As String = "Save and run script"
        Public Const cbtRunScriptAndConditionallySave As String = "Run script and conditionally Save"

        Public Const cbtConditionalNextForm As String = "Conditional next form"
        ''' <summary>
        ''' An Integer, unlike the string action names around it.
        ''' </summary>
        Public Const cMinScriptLength As Integer = 10

        'The following actions simply run the script provided without saving the contents of the screen
        'This functionality is useful for cancelling the actions on a screen.
        Public Const cbtRunScript As String = "Run script"


        'Three actions to move between elements, packages and forms. 'Up' allows the user to go from the current element to its parent (if any). 
        'Two types of package processing are supported - relative naming - e.g. always change a given package to a given package, and
        'the hierarchical package processing where certain parts of the package are replaced.
        Public Const cbtUp As String = "Up to parent"
        Public Const cbtNextPackage As String = "Next Package"
        Public Const cbtSaveAndNextPackage As String = "Save and Next Package"
        Public Const cbtNextRelativePackage As String = "Next Package (relative)"
        Public Const cbtSaveAndNextRelativePackage As String = "Save and Next Package (relative)"
        Public Const cbtNextForm As String = "Next Form"
        Public Const cSelectFormName As String = "Select form name"

        ''' <summary>
        ''' The "---" texts are group headings in the action list, not actions. They are Private, so
        ''' callers see them only through ButtonActionTexts.
        ''' </summary>
        Private Const cAddItem As String = "--- Buttons to add item ---"
        Private Const cAddUseCase As String = "--- Add items for Use case ---"
        Private Const cAddClass As String = "--- Add items for class ---"
        Private Const cScripts As String = "--- Buttons with Scripts ---"

        Private Const cNextPackage As String = "--- Specify the Next Package ---"
        Private Const cNextForm As String = "--- Specify the Next Form ---"

#End Region

#Region "Action Combo box constants"
        ''' <summary>
        ''' The first entry repeats the text of ReferenceTextStrings.cActionString, and the two must
        ''' stay identical. The array is Shared and writable, so a change made by one caller is seen
        ''' by all.
        ''' </summary>
        Public Shared ButtonActionTexts As String() = {"Select action from list", cAddItem, cAddUseCase, cAddClass, cScripts, cNextPackage, cNextForm}
#End Region

    End Class
End Namespace
