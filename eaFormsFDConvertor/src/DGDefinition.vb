' Rebuilds a data-grid definition from one Base64 string. The string decodes to UTF-8 XML, which
' is read into DGDefinitionAsStrings through a reader that blanks every namespace URI. Its Name,
' SortColumn and Font are copied across. Its triplets and rows strings each hold Base64 of a
' binary-formatted ArrayList, and each is deserialized under a binder that admits only ArrayList
' and one element type: DGtriplets or DGColumn. Failures at each stage are sent to velvivanLogger
' instead of being thrown to the caller.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO 'to handle input stream
Imports PririLia
Imports System.Runtime.Serialization

''' <summary>
''' Element type of DGDefinition.columns; BinaryFormatter needs the Serializable attribute to
''' rebuild instances of it.
''' </summary>
<Serializable()> Class DGColumn
    Public Property ColumnName As String
    Public Property DataField As String
    Public columnType As String
    Public Property ComboBoxDatavalues As String
    Public Property ComboBoxDefaultValue As String
    Public Property width As UInteger
    Public Property isReadOnly As Boolean = False

    Sub New()
    End Sub
End Class

''' <summary>
''' Its fields are set either by the four-argument constructor or by calling DeSerialise on an
''' existing instance.
''' </summary>
Class DGDefinition
    Public Name As String
    Public SortColumn As String = ""
    Public font As String
    Public triplets As ArrayList
    Public columns As ArrayList

    Sub New()
    End Sub
    ''' <summary>
    ''' The pRows list is stored as columns, matching how DeSerialise fills columns from the rows
    ''' string.
    ''' </summary>
    Sub New(ByVal pName As String, ByVal pSortColumn As String, ByVal pTriplets As ArrayList, ByVal pRows As ArrayList)
        Me.Name = pName
        Me.SortColumn = pSortColumn
        triplets = pTriplets
        columns = pRows
    End Sub
    ''' <summary>
    ''' Fills the fields of this instance in place. If decoding or XML reading throws, the exception
    ''' is logged and no field has been changed yet.
    ''' </summary>
    Function DeSerialise(ByVal pEncodedText As String) As DGDefinition
        Dim dgDefAsStrings As eaFormsFDConvertor.DGDefinitionAsStrings
        Try
            Dim data As Byte() = System.Convert.FromBase64String(pEncodedText)
            Dim decodedString As String = System.Text.Encoding.UTF8.GetString(data)
            Dim myString As New StringReader(decodedString)
            'The reader removes the namespace
            Dim xmlSer As New XmlSerializer(GetType(eaFormsFDConvertor.DGDefinitionAsStrings))
            ' The namespace-blanking reader lets elements match the serializer's unqualified names
            ' whatever xmlns the stored XML declares.
            dgDefAsStrings = CType(xmlSer.Deserialize(New NamespaceIgnorantXmlTextReader(myString)), eaFormsFDConvertor.DGDefinitionAsStrings)
            myString.Close()
            Me.Name = dgDefAsStrings.Name
            Me.SortColumn = dgDefAsStrings.SortColumn
            Me.font = dgDefAsStrings.Font
            ' Both helpers catch their own exceptions and return Nothing, so a corrupt triplets
            ' string leaves triplets as Nothing while columns is still read.
            Me.triplets = DeserialiseDGTripletsArraylist(dgDefAsStrings.triplets)
            Me.columns = DeserialiseDGColumnArraylist(dgDefAsStrings.rows)
        Catch ex As Exception
            velvivanLogger.reportException(ex.ToString, "")
        End Try
        Return Nothing
    End Function

    Private Function DeserialiseDGTripletsArraylist(ByVal arraystring As String) As ArrayList
        Try
            Dim sr As MemoryStream
            'If the row variable in not empty, the binary formatter deserialize empty data and throws an exception
            sr = New System.IO.MemoryStream(System.Convert.FromBase64String(arraystring))
            ' Zero decoded bytes yield a new empty list without calling the formatter.
            If sr.Length = 0 Then
                Return New ArrayList
            End If

            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' The binder decides which types the stream may create; any other type makes
            ' Deserialize throw, and this method then logs and returns Nothing.
            formatter.Binder = New eaFormsFDConvertor.DGTripletBinder

            Return CType(formatter.Deserialize(sr), ArrayList)
        Catch ex As Exception
            velvivanLogger.reportException(ex.ToString, "")
        End Try
        Return Nothing
    End Function
    Private Function DeserialiseDGColumnArraylist(ByVal arraystring As String) As ArrayList
        Try
            Dim sr As MemoryStream
            'If the row variable in not empty, the binary formatter deserialize empty data and throws an exception
            sr = New System.IO.MemoryStream(System.Convert.FromBase64String(arraystring))
            If sr.Length = 0 Then
                Return New ArrayList
            End If

            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' Same pattern as the triplets helper, with DGColumnBinder admitting only ArrayList
            ' and DGColumn.
            formatter.Binder = New eaFormsFDConvertor.DGColumnBinder

            Return CType(formatter.Deserialize(sr), ArrayList)
        Catch ex As Exception
            velvivanLogger.reportException(ex.ToString, "")
        End Try
        Return Nothing
    End Function

End Class

Public Class DGTripletBinder
    Inherits SerializationBinder

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Maps the names eaFormsLibrary.DGtriplets and FDCD.DGtriplets onto
    ''' eaFormsFDConvertor.DGtriplets in the executing assembly, then resolves the type and checks
    ''' it against the allowed set.
    ''' </summary>
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim toReturn As Type = Nothing
        Try

            Dim currentlyExecutingAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().FullName

            'In the older versions the namespace was eaFormsLibrary.
            If typeName = "eaFormsLibrary.DGtriplets" Then
                assemblyName = currentlyExecutingAssemblyName
                typeName = "eaFormsFDConvertor.DGtriplets"
            End If

            If typeName = "FDCD.DGtriplets" Then
                assemblyName = currentlyExecutingAssemblyName
                typeName = "eaFormsFDConvertor.DGtriplets"
            End If

            ' Builds an assembly-qualified name of the form typeName, assemblyName; Type.GetType
            ' returns Nothing when it cannot resolve this.
            toReturn = System.Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))
        Catch ex As Exception
            velvivanLogger.reportException(ex.ToString, "")
            toReturn = Nothing
        End Try
        ' Only ArrayList or DGtriplets from this assembly pass. For example, a stream naming
        ' System.Collections.Hashtable resolves fine but falls through to the exception below.
        If toReturn IsNot Nothing AndAlso (toReturn Is GetType(ArrayList) OrElse _
            (toReturn.Assembly Is System.Reflection.Assembly.GetExecutingAssembly() AndAlso toReturn.FullName = "eaFormsFDConvertor.DGtriplets")) Then
            Return toReturn
        End If
        Throw New SerializationException(String.Format("Type {0} is not expected in a triplet list.", typeName))
    End Function


End Class

Public Class DGColumnBinder
    Inherits SerializationBinder

    Public Sub New()
    End Sub

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim toReturn As Type = Nothing
        Try

            Dim currentlyExecutingAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().FullName

            'In the older versions the namespace was eaFormsLibrary.
            If typeName = "eaFormsLibrary.DGColumn" Then
                assemblyName = currentlyExecutingAssemblyName
                typeName = "eaFormsFDConvertor.DGColumn"
            End If

            ' Items serialized as FDCD.DGRow are read back as DGColumn, so a stored row list
            ' becomes the column list.
            If typeName = "FDCD.DGRow" Then
                assemblyName = currentlyExecutingAssemblyName
                typeName = "eaFormsFDConvertor.DGColumn"
            End If

            If typeName = "FDCD.DGColumn" Then
                assemblyName = currentlyExecutingAssemblyName
                typeName = "eaFormsFDConvertor.DGColumn"
            End If

            toReturn = System.Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))
        Catch ex As Exception
            velvivanLogger.reportException(ex.ToString, "")
            toReturn = Nothing
        End Try
        ' An unresolved name (Nothing) and any type other than ArrayList or DGColumn both reach
        ' the SerializationException.
        If toReturn IsNot Nothing AndAlso (toReturn Is GetType(ArrayList) OrElse toReturn Is GetType(DGColumn)) Then
            Return toReturn
        End If
        Throw New SerializationException(String.Format("Type {0} is not expected in a column list.", typeName))
    End Function


End Class

Class NamespaceIgnorantXmlTextReader
    Inherits XmlTextReader

    Public Sub New(ByVal reader As System.IO.TextReader)
        MyBase.New(reader)
    End Sub

    ''' <summary>
    ''' Returning an empty URI for every node is what lets XmlSerializer ignore namespaces in the
    ''' input.
    ''' </summary>
    Public Overrides ReadOnly Property NamespaceURI() As String
        Get
            Return ""
        End Get
    End Property

End Class

''' <summary>
''' XML shape read by DeSerialise; XmlSerializer maps each public field to an element of the same
''' name. The triplets and rows fields carry Base64 binary data, not readable XML.
''' </summary>
<Serializable()> Public Class DGDefinitionAsStrings
    Public Name As String
    Public SortColumn As String
    Public Font As String
    Public triplets As String
    Public rows As String

    Sub New()
    End Sub

End Class
