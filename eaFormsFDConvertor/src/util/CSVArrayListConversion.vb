Imports PririLia.velvivanLogger

Namespace util
    ''' <summary>
    ''' Lists kept in one attribute as comma separated values. A value that holds a comma or a
    ''' quote is put in quotes, with its quotes doubled.
    ''' </summary>
    Public Class CSVArrayListConversion

        ''' <summary>
        ''' Spaces around each value are dropped. Text that does not parse, or Nothing, is reported
        ''' and gives Nothing.
        ''' </summary>
        Public Shared Function convertComplexCSVtoArrayList(ByVal pCSV As String) As ArrayList
            Try
                Dim values As New ArrayList
                Using parser As New FileIO.TextFieldParser(New System.IO.StringReader(pCSV))
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = True
                    Dim fields() As String = parser.ReadFields()
                    If fields IsNot Nothing Then
                        values.AddRange(fields)
                    End If
                End Using
                Return values
            Catch ex As Exception
                reportException("CSV conversion exception for " & pCSV, ex.ToString)
            End Try
            Return Nothing
        End Function

        Public Shared Function convertArrayListIntoCSV(ByVal pList As ArrayList) As String
            Dim values As New List(Of String)
            If pList IsNot Nothing Then
                For Each item As Object In pList
                    Dim value As String = CStr(item)
                    If value.IndexOfAny({","c, """"c}) >= 0 Then
                        value = """" & value.Replace("""", """""") & """"
                    End If
                    values.Add(value)
                Next
            End If
            Return String.Join(",", values)
        End Function

        Private Sub New()
        End Sub

    End Class
End Namespace
