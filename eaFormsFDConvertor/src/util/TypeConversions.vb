Option Strict On
Option Explicit On

Imports PririLia.velvivanLogger

Namespace util
    ''' <summary>
    ''' Class to convert from one variable type to another
    ''' </summary>
    ''' <remarks>Part of the EAEditor application
    ''' ConvertToXXX is expected to handle the conversion from any type to type XXX
    ''' ConvertFromXXXtoYYY is expected to convert ONLY variables of type XXX to type YYY
    ''' </remarks>
    Friend Class TypeConversions
        ''' <summary>
        ''' Attempts to convert a given value to an Integer
        ''' </summary>
        ''' <param name="pVal">The value to be converted</param>
        ''' <returns>Zero if any problems</returns>
        Friend Shared Function convertToInt32(ByVal pVal As String) As Integer
            Try
                ' In VB a Nothing string also equals "", so both empty and Nothing return 0
                ' without logging.
                If pVal = "" Then Return 0
                ' Non-numeric text or a value outside the Integer range throws and is logged, and
                ' the function then returns 0.
                Return Convert.ToInt32(pVal)
            Catch ex As Exception
                reportException("VELVIVANLib Type Conversion convert2Integer exception", ex.ToString)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Tries to convert a string to a boolean
        ''' </summary>
        ''' <param name="pString">String to be converted</param>
        ''' <returns>False if any errors</returns>
        Friend Shared Function convertToBoolean(ByVal pString As String) As Boolean
            Dim returnValue As Boolean = False
            Try
                ' Only these two casings are matched directly. Anything else goes to CBool, which
                ' also accepts numeric text, so "1" gives True.
                If pString = "True" Or pString = "true" Then Return True
                If pString = "False" Or pString = "false" Then Return False
                returnValue = CBool(pString)
            Catch ex As Exception
                ' A failed conversion is logged and False is returned, so "yes" reads as False.
                reportException(ex.ToString, "")
            End Try
            Return returnValue
        End Function

        Friend Shared Function convertToInt16(ByVal pString As String) As Int16
            Dim returnValue As Int16 = 0
            Try
                ' Int16 holds -32768 to 32767, so "40000" overflows, is logged and gives 0.
                returnValue = Convert.ToInt16(pString)
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try

            Return returnValue
        End Function

        Friend Shared Function convertToByte(ByVal pString As String) As Byte
            Dim returnValue As Byte = 0
            Try
                ' Byte holds 0 to 255, so "300" or "-1" is logged and gives 0.
                returnValue = Convert.ToByte(pString)
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' All members are Shared, so no instance is needed.
        ''' </summary>
        Private Sub New()
            'prevent creation of TypeConversions object
        End Sub

    End Class
End Namespace
