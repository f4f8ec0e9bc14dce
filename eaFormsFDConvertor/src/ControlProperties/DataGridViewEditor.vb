Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace ControlProperties
    ''' <summary>
    ''' Property-grid editor for data grid definitions. Modal style shows a "..." button that opens
    ''' a dialog.
    ''' </summary>
    Friend Class DataGridViewEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            ' Without the editor service no dialog can be shown.
            If edSvc Is Nothing Then
                Return Nothing
            End If
            Return "DG Edit value called?"
        End Function
    End Class

    ''' <summary>
    ''' <para>The control is not "in" eaForms, so we add this property directly to
    ''' the form itself. The property is called DataGridDefinitions, and will contain 
    ''' additional definitions for each DataGrid definition.
    ''' </para>
    ''' <para>The string will contain [Name of DG]:[Sort control]:DGs: triplets
    ''' separated by ;</para>
    ''' </summary>
    <Serializable()> Public Class DGDefinition
        ''' <summary>
        ''' Public fields and a parameterless constructor let XmlSerializer read and write this
        ''' class.
        ''' </summary>
        Public DGName As String

        Public SortColumn As String = ""

        Public triplets As DGTarget

        Public columns As List(Of DGColumn)

        ''' <summary>
        ''' Default constructor for XML serialisation
        ''' </summary>
        Public Sub New()
            ' The default constructor creates an empty target and an empty column list, so neither
            ' is Nothing.
            triplets = New DGTarget
            columns = New List(Of DGColumn)
        End Sub

        ''' <summary>
        ''' Constructor that defines data grid columns using the grid definition
        ''' </summary>
        Public Sub New(ByVal pName As String, pSortColumn As String, ByVal pTriplets As DGTarget, pColumns As List(Of DGColumn))
            DGName = pName
            SortColumn = pSortColumn
            triplets = pTriplets
            ' The caller's list is stored by reference, not copied. Later changes made through
            ' either reference are seen by both.
            columns = pColumns
        End Sub

    End Class

    <Serializable()> Public Class DGTarget
        ''' <summary>
        ''' Typed as Object, so any value can be stored.
        ''' </summary>
        Public Property MDG As Object

        Public Property ElementType As Object

        Public Property Stereotype As Object

        Public Property MainStereotype As Object

    End Class

    ''' <summary>
    ''' <para>
    ''' Data Grid Column refers to the column of the DataGrid
    ''' Column name refers to the title of the Data Grid
    ''' </para></summary>
    ''' <remarks>
    ''' Example of how this data is defined into columns.
    ''' Column names record:
    ''' separated by semicolons
    ''' Entity Name:Is Concrete|TRUE;Generalization Name:Include:TRUE;Operation Name|Data type|input param|long text note|is selectable\n
    ''' 
    ''' Example with one Data Grid column
    ''' Column name:c1=Property Name|Data Type|Input Param|D\xmescag
    ''' 
    ''' Example of full record length for what is expected within a ReqmtType-MainType
    ''' c1=LogicalName|DataType|InputParam|Description|IsSelectable;c2=ListOfValues;c3=ToolTip
    ''' </remarks>
    <Serializable()> Public Class DGColumn

        Public Property ColumnName As String

        Public Property DataField As String

        Public columnType As String 'used for replacement column data grids

        Public Property ComboBoxDatavalues As String

        Public Property ComboBoxDefaultValue As String

        ''' <summary>
        ''' Unsigned, so a width can never be negative.
        ''' </summary>
        Public Property width As UInt32

        Public Property isReadOnly As Boolean = False

    End Class
End Namespace
