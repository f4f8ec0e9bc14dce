' Converts fonts between System.Drawing.Font and two text forms: a semicolon list such as
' "font=Tahoma;fontsz=15;bold" and a bracketed "[Font: Name=..., Size=..., ...]" form.
' convertFontInString2SDFontUK picks the parser by whether the text contains "Font: Name". Both
' parsers start from SystemFonts.DefaultFont values and fall back to Arial 8.25 on empty input or
' on failure. Sizes are read through GetStringFontSizeAsSingle under en-GB and written through
' ConvertFontSizeInPointToString with a "." decimal point, so the bracketed string that
' convertFontToUKString writes can be read back by the bracketed parser. Failures go to
' reportException rather than being thrown.
Imports PririLia.velvivanLogger

Namespace util
    ''' <summary>
    ''' Font conversions for eaRTF2FD.  Limited number of converstion functions for font conversions.
    ''' </summary>
    Public Class FontConversions
        ''' <summary>
        ''' Parsing under en-GB makes "." the decimal separator whatever the machine's culture is.
        ''' </summary>
        Private Shared UKCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB")
        ''' <summary>
        ''' Read once when the class is first used; it appears only in a debug message.
        ''' </summary>
        Private Shared currentDecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ''' <remarks>Forcing system to UK et to get transformations in the right way</remarks>
        Public Shared Function convertFontInString2SDFontUK(ByVal sFont As String) As Font
            Dim result As System.Drawing.Font
            'This routine will convert any of the following strings to a Microsoft FOnt object
            ' [Font: Name=Tahoma, Size=7.5, Units=3, GdiCharSet=1, GdiVerticalFont=False]
            ' font=Tahoma;fontsz=15;bold;charset=1;pitch=34;
            Dim isNew As Boolean = True
            If sFont.Contains("Font: Name") Then
                sFont.Replace("Font: Name", "Font")
                isNew = False
            End If

            Dim sParts() As String = sFont.Split(";".ToCharArray)

            Dim sProperty As String = ""
            Dim sValue As String = ""

            ' This Arial 8.25 font is what callers get for empty input, or when an exception
            ' escapes before a later assignment to result.
            result = New Font("Arial", 8.25, FontStyle.Regular, GraphicsUnit.Point)

            If sFont = "" Then Return result

            ' Any property missing from the input keeps these system defaults; fGdiCharSet starts
            ' at 0.
            Dim sFontFaceName As String = Drawing.SystemFonts.DefaultFont.FontFamily.Name
            Dim fSize As Single = Drawing.SystemFonts.DefaultFont.SizeInPoints
            Dim fFontStyle As FontStyle = Drawing.SystemFonts.DefaultFont.Style
            Dim fUnits As GraphicsUnit = GraphicsUnit.Point
            Dim fGdiCharSet As Byte
            Dim fGdiVerticalFont As Boolean = False
            Dim fontSizeFloat As Single = 8.25


            Try
                If isNew Then
                    'A new font string
                    For Each sAll As String In sParts
                        sAll = Trim(sAll)
                        ' "fontsz=15" splits into "fontsz" and "15"; a bare flag splits into one
                        ' element.
                        Dim s3() As String = Split(sAll, "=")
                        sProperty = s3(0)
                        ' A part with no "=", such as "bold" above, is a flag that is on; an
                        ' empty part, as after the trailing ";", matches no property.
                        sValue = If(s3.Length > 1, s3(1), "1")

                        Select Case sProperty
                            Case "font"
                                sFontFaceName = sValue
                            Case "fontsz"
                                fontSizeFloat = GetStringFontSizeAsSingle(sValue)
                                ' The size is read as tenths of a point, so "fontsz=90" gives 9
                                ' points.
                                fSize = CDbl(sValue) / 10
                            Case "bold"
                                ' A non-numeric value such as "bold=yes" makes CSng throw, and the
                                ' outer Catch returns the Arial default.
                                If CSng(sValue) = 1 Then
                                    fFontStyle = fFontStyle Or FontStyle.Bold
                                End If
                            Case "italic"
                                If CSng(sValue) = 1 Then
                                    fFontStyle = fFontStyle Or FontStyle.Italic
                                End If
                            Case "ul"
                                If CSng(sValue) = 1 Then
                                    fFontStyle = fFontStyle Or FontStyle.Underline
                                End If
                            Case "charset"
                                fGdiCharSet = CByte(sValue)
                            Case "pitch"
                                ' Any non-zero pitch turns on vertical text, so "pitch=34" gives
                                ' True.
                                fGdiVerticalFont = Not CSng(sValue) = 0
                        End Select
                    Next
                    result = New Font(sFontFaceName, fSize, fFontStyle, fUnits, fGdiCharSet, fGdiVerticalFont)
                Else
                    ' [Font: Name=Tahoma, Size=7.5, Units=3, GdiCharSet=1, GdiVerticalFont=False]
                    Try
                        If sFont <> "" Then
                            ' Once the brackets are stripped, every part after the first keeps the
                            ' space that followed its comma, so the cases below match names such
                            ' as " Size".
                            sFont = sFont.Trim(New Char() {"["c, "]"c})
                            Dim sAllParts() As String = sFont.Split(","c)
                            For Each sOnePart As String In sAllParts
                                Dim sNameVal() As String = sOnePart.Split("="c)
                                ' The first part has no leading space, so it matches "Font: Name".
                                ' The " Text: [Font: Name" case is for text where the font
                                ' description follows a "Text:" prefix.
                                Select Case sNameVal(0)
                                    Case "Font: Name"
                                        sFontFaceName = sNameVal(1)
                                    Case " Text: [Font: Name"
                                        sFontFaceName = sNameVal(1)
                                    Case " Size"
                                        fSize = GetStringFontSizeAsSingle(sNameVal(1))
                                    Case " Units"
                                        ' Units=3 is GraphicsUnit.Point.
                                        fUnits = CType(TypeConversions.convertToInt16(sNameVal(1)), GraphicsUnit)
                                    Case " GdiCharSet"
                                        fGdiCharSet = TypeConversions.convertToByte(sNameVal(1))
                                    Case " GdiVerticalFont"
                                        fGdiVerticalFont = TypeConversions.convertToBoolean(sNameVal(1))
                                    Case " Style"
                                        ' A combined style written as "Style=Bold, Italic" is
                                        ' split at the comma. " Italic" then has no "=" and
                                        ' matches no case, so only Bold is applied.
                                        fFontStyle = GetFontStyle(sNameVal(1))
                                End Select
                            Next
                        End If
                    Catch ex As Exception
                        ' After a parse error the font is still built below from the fields read
                        ' so far.
                        reportException("VELVIVANLib Font Conversion 2 exception", ex.ToString)
                    End Try
                    ' No vertical-font argument is passed here, so this path uses the Font
                    ' constructor's default for that flag.
                    result = New Font(sFontFaceName, fSize, fFontStyle, fUnits, fGdiCharSet)
                End If

            Catch ex As Exception
                reportException("VELVIVANLib Font Conversion ConvertFontInString2SDFont exception", ex.ToString)

            End Try

            Return result
        End Function

        Private Shared Function GetFontStyle(pFontStyle As String) As Drawing.FontStyle
            Try
                Select Case pFontStyle
                    Case "Regular"
                        Return Drawing.FontStyle.Regular
                    Case "Bold"
                        Return Drawing.FontStyle.Bold
                    Case "Italic"
                        Return Drawing.FontStyle.Italic
                    Case Else
                        ' "Underline", "Strikeout" or any combined value falls back to the system
                        ' default style.
                        Return Drawing.SystemFonts.DefaultFont.Style
                End Select

            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
            Return Drawing.SystemFonts.DefaultFont.Style
        End Function
        Private Shared Function GetStringFontSizeAsSingle(pString As String) As Single
            Dim fontSize As Single = 8.25
            Try
                ' A value holding both "," and "." is ambiguous, so the 8.25 default is kept. A
                ' value with only a comma, such as "7,5", becomes "7.5".
                If pString.Contains(",") Then
                    If pString.Contains(".") Then
                        DebugWrite("Unknown decimal seperator :" + currentDecSep.ToString)
                        Return fontSize
                    Else
                        'decimal seperator is ,
                        pString = pString.Replace(",", ".")
                    End If
                End If
                ' "7.5" parses to 7.5. Text that still fails to parse goes to the Catch, which
                ' sets 8.25.
                fontSize = Single.Parse(pString, UKCulture) 'this value is now locked to UKCulture
            Catch ex As Exception
                reportException("Unable to parse value - default font size used : Exception message" + ex.ToString, "")
                fontSize = 8.25
            End Try
            Return fontSize
        End Function

        ''' <summary>
        ''' The output matches the bracketed form read above. Units is always 3 because the size is
        ''' taken in points.
        ''' </summary>
        Public Shared Function convertFontToUKString(pFont As Font) As String
            Dim fontstring As String
            Dim sFontFaceName As String, sFontSize As String, sFontStyle As String, sCharset As String, sVerticalFont As String
            Try
                sFontFaceName = pFont.Name
                sFontSize = ConvertFontSizeInPointToString(pFont.SizeInPoints)
                sCharset = pFont.GdiCharSet.ToString
                sVerticalFont = pFont.GdiVerticalFont.ToString
                sFontStyle = pFont.Style.ToString

                fontstring = "[Font: Name=" + sFontFaceName + ", Size=" + sFontSize + ", Units=3, GdiCharSet=" + sCharset + ", GdiVerticalFont=" + sVerticalFont + ", Style=" + sFontStyle + "]"
            Catch ex As Exception
                reportException("Failed to save font as string : " + ex.ToString, "")
                ' This fallback has no Style part, so reading it back keeps the system default
                ' style.
                Return "[Font: Name=Arial, Size=8.25, Units=3, GdiCharSet=0, GdiVerticalFont=False]"
            End Try

            Return fontstring
        End Function

        Private Shared Function ConvertFontSizeInPointToString(pFontSizeInPoints As Single) As String
            Dim fontInPoints As String = "8.25"
            Try
                ' The size is formatted and parsed back under the current culture, so under a
                ' comma culture 7.5 first becomes "7,5" and the next step turns it into "7.5".
                fontInPoints = CStr(System.Single.Parse(CStr(pFontSizeInPoints), System.Globalization.CultureInfo.CurrentCulture))
                If fontInPoints.Contains(",") Then
                    'if the decimal seperator is "," instead of "." replace this to make database importing easier
                    fontInPoints = fontInPoints.Replace(",", ".")
                End If
            Catch ex As Exception
                reportException("Convert font size exception " + ex.ToString, "")
            End Try
            Return fontInPoints
        End Function

        ''' <summary>
        ''' Every member is Shared, so the class is used without an instance.
        ''' </summary>
        Private Sub New()
            'prevent creation of FontConversions object
        End Sub

    End Class
End Namespace
