Namespace util
    ''' <summary>
    ''' Colours in definition files are hex strings: "RRGGBB", or "AARRGGBB" with alpha.
    ''' </summary>
    Public Class ColourConversions

        ''' <summary>
        ''' Six digits give an opaque colour, so "F5F5F5" is white smoke.
        ''' </summary>
        Public Shared Function convertHexARGBtoSDColor(ByVal pHex As String) As Color
            If Len(pHex) <= 6 Then
                pHex = "FF" & pHex.PadLeft(6, "0"c)
            End If
            Return Color.FromArgb(Convert.ToInt32(pHex, 16))
        End Function

        ''' <summary>
        ''' The colour is always opaque, whatever alpha the string holds.
        ''' </summary>
        Public Shared Function convertHexRGBtoSDColor(ByVal pHex As String) As Color
            Return Color.FromArgb(255, convertHexARGBtoSDColor(pHex))
        End Function

        ''' <summary>
        ''' Alpha is left out, so the result is "RRGGBB".
        ''' </summary>
        Public Shared Function convertSDColorToRGBHEXString(ByVal pColor As Color) As String
            Return String.Format("{0:X2}{1:X2}{2:X2}", pColor.R, pColor.G, pColor.B)
        End Function

        Private Sub New()
        End Sub

    End Class
End Namespace
