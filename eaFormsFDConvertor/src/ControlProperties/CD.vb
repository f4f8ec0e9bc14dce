Imports System.ComponentModel
Imports PririLia

Namespace ControlProperties
''' <summary>
''' Base for every control definition. Subclasses must supply controltype, which is also used to
''' build the default name. Implementing ICustomTypeDescriptor lets the property grid receive a
''' filtered property list instead of every public property.
''' </summary>
Public MustInherit Class CD

  Implements ICustomTypeDescriptor, I_ControlProperties     ' this allows properties to be removed from the property grid

  ''' <summary>Delegate to allow update of control from Control Definition </summary>
  ''' <param name="pControlID">int ID of control</param>
  Public Delegate Sub RefreshControlFromCDEventHandler(ByVal pControlID As Int32)

  ''' <summary>Global event declaration to allow update of control from Control Definition </summary>
  Public Shared Event RefreshControlFromCD As RefreshControlFromCDEventHandler

  ''' <summary>Type of object</summary>
  ''' <remarks>Must be extended by the control specific classes</remarks>
  <Category("Description"), Description("eaForms control type")> _
  MustOverride ReadOnly Property controltype As ControlProperties.ControlTypes Implements I_ControlProperties.controltype

  ''' <summary>Update the control from the control definition</summary>
  Friend Sub updateControl()
    Try
    Catch ex As Exception
      PririLia.velvivanLogger.reportException(ex.ToString, "")
    End Try
  End Sub

  ''' <summary>
  ''' NoNameSet constant used as flag that name has not been set
  ''' </summary>
  ''' <remarks>
  ''' If name is requested and has this value then a standard name is synthesised
  ''' else the name is shared in the property form and may be set by the user
  ''' </remarks>
  Const NoNameSet As String = "NoNameSet"

  ''' <summary>Name of the control</summary>
  ''' <remarks>Only public to expose it to the property settings form</remarks>
  Dim _name As String = NoNameSet
  <Description("Control name"), Category("Description")> _
  Property name As String Implements I_ControlProperties.name
    Get
      ' The synthesised name is stored back into _name, so it is fixed by the ControlID at the
      ' first read. For example, a check box with ControlID 7 becomes "CheckBox_7". Reading the
      ' name before ControlID is assigned fixes the suffix at 0, and later ID changes do not
      ' rename it.
      _name = If(_name = NoNameSet, ControlProperties.ControlTypeAsString(controltype) & "_" & Me.ControlID.ToString, _name)
      Return _name
    End Get
    Set(ByVal value As String)
      _name = value
    End Set
  End Property

  ''' <summary>Stores Form MDG</summary>
  ''' <remarks>Only exposed to property form and not part of xml</remarks>
  Dim _MDG As String = ""
  <Description("Form MDG"), Category("Description")> _
  Public ReadOnly Property FormMDG As String
    Get
      Return _MDG
    End Get
  End Property

  ''' <summary>Stores associated element type</summary>
  ''' <remarks>Only exposed to property form and not part of xml</remarks>
  Dim _ElementType As String = ""
  <Description("Element Type"), Category("Description")> _
  Public ReadOnly Property ElementType As String
    Get
      Return _ElementType
    End Get
  End Property

  ''' <summary>ID of Form to which control belongs</summary>
  ''' <remarks>
  ''' Only exposed to xml seriliser as hidden to property form 
  ''' note that Form ID is inherited to other definition classes not just label
  ''' </remarks>
  <Category("ID"), System.Xml.Serialization.XmlIgnore(), [ReadOnly](True)> _
  Public Property FormID As Int32
    Get
      Return 0
    End Get
    Set(ByVal value As Int32)

    End Set
  End Property


  ''' <summary>ID of the control</summary>
  ''' <remarks>Hidden to serializer but visible to property form</remarks>
  Dim _ControlID As Int32
  ''' <summary>
  ''' Not written to XML, so a deserialised instance keeps ControlID 0 until something assigns it.
  ''' ReadOnly only stops editing in the grid; code can still set it.
  ''' </summary>
  <[ReadOnly](True), Category("ID"), System.Xml.Serialization.XmlIgnore()> _
  Public Property ControlID As Int32
    Get
      Return _ControlID
    End Get
    Set(ByVal value As Int32)
      _ControlID = value
    End Set
  End Property


  ''' <summary>x-location of top-left bounding corner</summary>
  Dim _x As Int32
  <Description("x-location of top left hand side of control"), Category("Geometry")> _
  Public Property x As Int32
    Get
      Return _x
    End Get
    Set(ByVal value As Int32)
      _x = value
    End Set
  End Property

  ''' <summary>y-location of top left bounding corner</summary>
  Dim _y As Int32
  <Category("Geometry"), Description("y-location of top left hand side of control")> _
  Public Property y As Int32
    Get
      Return _y
    End Get
    Set(ByVal value As Int32)
      _y = value
    End Set
  End Property

  ''' <summary>Control width</summary>
  Dim _width As Int32
  ''' <summary>
  ''' Width and height carry no Category or Description, so the grid lists them under its default
  ''' category.
  ''' </summary>
  Overridable Property width As Int32
    Get
      Return _width
    End Get
    Set(ByVal value As Int32)
      _width = value
    End Set
  End Property

  ''' <summary>Control height</summary>
  Dim _height As Int32
  Overridable Property height As Int32
    Get
      Return _height
    End Get
    Set(ByVal value As Int32)
      _height = value
    End Set
  End Property

  ''' <summary>Background color</summary>
  ''' <remarks>
  ''' Only exposed to property form and not serialised/deserialised
  ''' </remarks>
  Dim _backcolor As Color = New Color()
  ''' <summary>
  ''' XmlSerializer cannot write Color, so this property is ignored and xmlBackColour carries the
  ''' value instead. The default New Color() is Color.Empty.
  ''' </summary>
  <Description("Control back colour"), Category("Presentation"), System.Xml.Serialization.XmlIgnore()> _
  Public Property BackColor As Color
    Get
      Return _backcolor
    End Get
    Set(ByVal value As Color)
      _backcolor = value
    End Set
  End Property

  ''' <summary>Background colour internal</summary>
  ''' <remarks>Not exposed to the property form but serialised/deserialised
  ''' </remarks>
  Public Property xmlBackColour As Int32
    Get
      ' Stored as a signed ARGB integer; for example, opaque red gives -65536. Named colours come
      ' back from FromArgb as plain ARGB values. Color.Empty becomes 0 and returns as transparent
      ' black, which is not Color.Empty.
      Return BackColor.ToArgb
    End Get
    Set(ByVal value As Int32)
      BackColor = Color.FromArgb(value)
    End Set
  End Property

  ''' <summary>Foreground colour</summary>
  ''' <remarks>
  ''' Only exposed to property form and not serialised/deserialised
  ''' </remarks>  
  Dim _forecolor As Color = New Color()
  <Description("Text colour"), Category("Presentation"), System.Xml.Serialization.XmlIgnore()> _
  Property ForeColor As Color
    Get
      Return _forecolor
    End Get
    Set(ByVal value As Color)
      _forecolor = value
    End Set
  End Property
  ''' <summary>Foreground colour internal</summary>
  ''' <remarks>Not exposed to the property form but serialised/deserialised
  ''' </remarks>
  Public Property xmlForeColour As Int32
    Get
      ' Same ARGB round trip as xmlBackColour; the text colour is stored as a signed integer.
      Return ForeColor.ToArgb
    End Get
    Set(ByVal value As Int32)
      ForeColor = Color.FromArgb(value)
    End Set
  End Property

  ''' <summary>Font</summary>
  ''' <remarks>
  ''' Only exposed to property form and not serialised/deserialised
  ''' </remarks>
  Dim _font As Font = Nothing
  ''' <summary>
  ''' Font is Nothing until set; xmlFont then writes an empty string.
  ''' </summary>
  <Description("Text font"), Category("Presentation"), System.Xml.Serialization.XmlIgnore()> _
  Public Property Font As Font
    Get
      Return _font
    End Get
    Set(ByVal value As Font)
      _font = value
    End Set
  End Property

  ''' <summary>Font internal</summary>
  ''' <remarks>Not exposed to the property form but serialised/deserialised
  ''' Font is represented as a CSV string in xml file as follows Name, Size, units, bold, italic, underline
  ''' the units are Any, Pixel, Point from GraphicsUnits
  ''' </remarks>
  Public Property xmlFont As String
    Get
      ' Nothing becomes "" so the element is still written.
      Return FromFont(Font)
    End Get
    Set(ByVal value As String)
      ' FontConverter turns an empty string back into Nothing, so an unset font survives a save
      ' and load. Text it cannot parse throws here, out of the setter.
      Font = ToFont(value)
    End Set
  End Property
  ''' <summary>Convert font object to string</summary>
  ''' <param name="f">Drawing font object</param>
  ''' <returns>CSV String as follows Name, Size, units, bold, italic, underline, strikethrough
  ''' the units are Any, Pixel, Point from GraphicsUnits
  ''' </returns>
  Public Shared Function FromFont(f As Font) As String
    If Not f Is Nothing Then
      ' The text is whatever FontConverter produces (name, size with unit, style), in the invariant
      ' culture, so a file written under one culture parses under another.
      Dim fc As System.ComponentModel.TypeConverter = TypeDescriptor.GetConverter(GetType(Font))
      Return fc.ConvertToInvariantString(f)
    End If
    Return ""
  End Function
  ''' <summary>Convert string representation of string to font object</summary>
  ''' <param name="value">string representation of font</param>
  ''' <returns>font object</returns>
  ''' <remarks>
  ''' Assumes string is in form Name, Size, units, bold, italic, underline
  ''' the units are Any, Pixel, Point from GraphicsUnits
  ''' </remarks>
  Public Shared Function ToFont(ByVal value As String) As Font
    Dim fc As System.ComponentModel.TypeConverter = TypeDescriptor.GetConverter(GetType(Font))
    ' DirectCast is needed because ConvertFromString returns Object. Unparsable text raises an
    ' exception rather than returning Nothing.
    Return DirectCast(fc.ConvertFromInvariantString(value), Font)
  End Function

  ''' <summary>Flag to allow control to automatically resize</summary>
  Dim _Autosize As Boolean = False
  <Description("Allow autosize of control"), Category("Attributes")> _
  Public Property Autosize As Boolean
    Get
      Return _Autosize
    End Get
    Set(ByVal value As Boolean)
      _Autosize = value
    End Set
  End Property

  ''' <summary>Indicates which sides to keep fixed distance from when the form is resized</summary>
  Dim _Anchor As String = "TL"
  ''' <summary>
  ''' The letters are stored as typed; nothing here checks them against R, B, T and L.
  ''' </summary>
  <Description("Defines which edges of control are anchored to form when form is resized. There are 4 sides R(right), B(bottom), T(top), L(left). "), Category("Attributes")> _
  Public Property Anchor As String
    Get
      Return _Anchor
    End Get
    Set(ByVal value As String)
      _Anchor = value
    End Set
  End Property

  ''' <summary>Is control enabled</summary>
  ''' <remarks>Only available to property form, not mapped in xml</remarks>
  Dim _Enabled As Boolean = True
  <Description("Enable control - to be displayed"), Category("Attributes")> _
  Property Enabled As Boolean
    Get
      Return _Enabled
    End Get
    Set(ByVal value As Boolean)
      _Enabled = value
    End Set
  End Property

  ''' <summary>
  ''' Control tab order on the form
  ''' </summary>
  ''' <remarks>Not present in eaForms so default to 0</remarks>
  Dim _TabOrder As Int32 = 0
  <Description("Specify tab order of control"), Category("Attributes")> _
  Property tabOrder As Int32
    Get
      Return _TabOrder
    End Get
    Set(ByVal value As Int32)
      _TabOrder = value
    End Set
  End Property


  ''' <summary>tooltip that will show when hovering over control</summary>
  Dim _ToolTip As String = ""  ' default to none specified
  <Category("Data"), Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "System.Drawing.Design.UITypeEditor, System.Drawing, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"), Description("Tooltip that will appear when hovering over control")> _
  Property ToolTip As String
    Get
      Return _ToolTip
    End Get
    Set(ByVal value As String)
      _ToolTip = value
    End Set
  End Property


  ''' <summary>Background image that will be displayed</summary>
  ''' <remarks>Only present internally on the control definition and not serialised/deserialised</remarks>
  Dim _BackImage As Image = Nothing
  <Category("Presentation"), Description("Back image"), System.Xml.Serialization.XmlIgnore()> _
  Public Property BackImage As Image
    Get
      Return _BackImage
    End Get
    Set(ByVal value As Image)
      _BackImage = value
    End Set
  End Property

  ''' <summary>
  ''' Image as a string for serialising
  ''' </summary>
  Dim _xmlbackimage As String
  Public Property xmlBackImage As String
    Get
      ' The image is saved in its own RawFormat, so the original encoding is kept rather than
      ' re-encoded. Nothing gives "", which the setter reads back as no image.
      If _BackImage IsNot Nothing Then
        Dim format As System.Drawing.Imaging.ImageFormat = _BackImage.RawFormat
        Dim imageBytes As Byte()

        Using ms As New System.IO.MemoryStream()
          _BackImage.Save(ms, format)
          imageBytes = ms.ToArray()
        End Using

        ' Base64 grows data by a third; for example, a 300-byte image becomes 400 characters.
        Return Convert.ToBase64String(imageBytes)
      End If
      Return ""
    End Get
    Set(ByVal value As String)
      ' The old image is cleared first, so a short, empty or unrecognised string leaves no image.
      ' A malformed Base64 string throws below after the image has already been cleared.
      _BackImage = Nothing
      ' Len of Nothing is 0, so Nothing and strings of up to 10 characters give no image.
      If Len(value) > 10 Then
        Dim imageData As Byte() = Convert.FromBase64String(value)
        ' Only data whose leading bytes match a known signature is loaded; anything else is
        ' silently dropped.
        If GetImageFormat(imageData) <> ImageFormat.unknown Then
          Dim ms As New System.IO.MemoryStream(imageData, 0, imageData.Length)
          ms.Write(imageData, 0, imageData.Length)
          ms.Position = 0
          ' The stream is left open on purpose, because an Image created from a stream keeps
          ' reading from it for its lifetime.
          _BackImage = Image.FromStream(ms, True)
        End If
      End If
    End Set
  End Property
  ''' <summary> Image formats</summary>
  Enum ImageFormat
    bmp
    jpeg
    gif
    tiff
    png
    unknown
  End Enum


  ''' <summary>
  ''' Compares the leading bytes with each signature array in turn, and the first match wins. Take
  ''' on a shorter array yields fewer items, so too-short input gives unknown instead of throwing.
  ''' JPEG data matches on its start-of-image marker followed by any other marker.
  ''' </summary>
  Private Shared Function GetImageFormat(ByVal bytes As Byte()) As ImageFormat
    ' The BMP and GIF signatures are the ASCII bytes of these tags.
    Dim bmp As Byte() = System.Text.Encoding.ASCII.GetBytes("BM")
    Dim gif As Byte() = System.Text.Encoding.ASCII.GetBytes("GIF")
    Dim png As Byte() = New Byte() {137, 80, 78, 71}
    Dim tiff As Byte() = New Byte() {73, 73, 42}
    Dim tiff2 As Byte() = New Byte() {77, 77, 42}
    Dim jpeg As Byte() = New Byte() {255, 216, 255}
    Dim jpeg2 As Byte() = New Byte() {255, 216, 255, 225}

    If bmp.SequenceEqual(bytes.Take(bmp.Length)) Then Return ImageFormat.bmp
    If gif.SequenceEqual(bytes.Take(gif.Length)) Then Return ImageFormat.gif
    If png.SequenceEqual(bytes.Take(png.Length)) Then Return ImageFormat.png
    If tiff.SequenceEqual(bytes.Take(tiff.Length)) Then Return ImageFormat.tiff
    If tiff2.SequenceEqual(bytes.Take(tiff2.Length)) Then Return ImageFormat.tiff
    If jpeg.SequenceEqual(bytes.Take(jpeg.Length)) Then Return ImageFormat.jpeg
    If jpeg2.SequenceEqual(bytes.Take(jpeg2.Length)) Then Return ImageFormat.jpeg

    Return ImageFormat.unknown
  End Function

  ''' <summary>Setting for button action when pressed</summary>
  ''' <remarks>Not serialised/deserialised but is available in property form</remarks>
  Private Shared _ButtonAction As String = "Save"


#Region "ICustomTypeDescriptor"

  ''' <summary>
  ''' Passing True for noCustomTypeDesc makes TypeDescriptor read the class by reflection instead of
  ''' calling back into this descriptor, which would recurse. The same applies to every method in
  ''' this region.
  ''' </summary>
  Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
    Return TypeDescriptor.GetAttributes(Me, True)
  End Function

  Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
    Return TypeDescriptor.GetClassName(Me, True)
  End Function

  Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
    Return TypeDescriptor.GetComponentName(Me, True)
  End Function

  Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
    Return TypeDescriptor.GetConverter(Me, True)
  End Function

  Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
    Return TypeDescriptor.GetDefaultEvent(Me, True)
  End Function

  Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
    Return TypeDescriptor.GetDefaultProperty(Me, True)
  End Function

  Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
    Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
  End Function

  Private Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
    Return TypeDescriptor.GetEvents(Me, True)
  End Function

  Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
    Return TypeDescriptor.GetEvents(Me, attributes, True)
  End Function

  Private Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
    ' Routes the attribute-less call through the filtered overload, so both overloads hide the
    ' same names.
    Return CType(Me, ICustomTypeDescriptor).GetProperties(New Attribute() {})
  End Function

  ''' <summary>
  ''' Static method to allow setting of button action
  ''' This property is shared across multiple instances of control A button
  ''' </summary>
  ''' <param name="pAction">String Action to be taken when designed button is pressed</param>
  ''' <remarks></remarks>
  Public Shared Sub setButtonAction(ByVal pAction As String)
    ' Shared, so one value applies to all instances and the last call wins.
    _ButtonAction = pAction
  End Sub

  ''' <summary>Handle removing serialisation only properties from Icustom descriptor properties</summary>
  ''' <remarks> Expose background colour, foreground colour, font, image....etc. as strings for external visibility
  ''' </remarks>
  Friend Overridable Function ICustomTypeDescriptor_GetProperties(ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
    Dim properties As New List(Of PropertyDescriptor)
    ' These properties stay public so XmlSerializer still writes them, but the grid must not show
    ' them. Any new xml* property needs its name added here, or it will appear in the grid.
    ' Matching is case-sensitive.
    Dim propertyNames() As String = {"xmlBackColour", "xmlFont", "xmlImage", "xmlForeColour", "xmlBackImage"}
    ' Uses the Type overload, not Me, because asking TypeDescriptor about this instance would call
    ' back into this method without end.
    Dim original As System.ComponentModel.PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me.GetType(), attributes)
    Dim theProperty As PropertyDescriptor
    Dim propertyName As String
    For Each theProperty In original
      propertyName = theProperty.Name
      ' If property is not it omit list then add it.
      If Not propertyNames.Contains(propertyName) Then
        properties.Add(theProperty)
      End If
    Next theProperty
    Return New System.ComponentModel.PropertyDescriptorCollection(properties.ToArray)
  End Function

  Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
    ' Grid edits are applied directly to this instance.
    Return Me
  End Function


#End Region


End Class
End Namespace
