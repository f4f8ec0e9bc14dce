' Stand-in for the MSXML2 COM library, which is not to be had here. It holds only the members
' that the converter's definition reader and writer call, and hands the work on to System.Xml.

Imports System.Xml

Public Interface IXMLDOMNode
    ReadOnly Property nodeName As String
    ''' <summary>
    ''' Any value set is stored as its text, as CStr gives it; an element has no value.
    ''' </summary>
    Property nodeValue As Object
    ReadOnly Property childNodes As List(Of IXMLDOMNode)
    ReadOnly Property attributes As List(Of IXMLDOMAttribute)
    Function hasChildNodes() As Boolean
    Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
End Interface

Public Interface IXMLDOMElement
    Inherits IXMLDOMNode
    Function setAttributeNode(ByVal newAttribute As IXMLDOMAttribute) As IXMLDOMAttribute
End Interface

Public Interface IXMLDOMAttribute
    Inherits IXMLDOMNode
    ReadOnly Property value As String
End Interface

''' <summary>
''' One node of a document, as an element, an attribute or any other kind.
''' </summary>
Public Class XMLDOMNode
    Implements IXMLDOMElement, IXMLDOMAttribute

    Friend ReadOnly Node As XmlNode

    Friend Sub New(ByVal pNode As XmlNode)
        Node = pNode
    End Sub

    Public ReadOnly Property nodeName As String Implements IXMLDOMNode.nodeName
        Get
            Return Node.Name
        End Get
    End Property

    Public Property nodeValue As Object Implements IXMLDOMNode.nodeValue
        Get
            Return Node.Value
        End Get
        Set(ByVal value As Object)
            Node.Value = CStr(value)
        End Set
    End Property

    Public ReadOnly Property value As String Implements IXMLDOMAttribute.value
        Get
            Return Node.Value
        End Get
    End Property

    Public ReadOnly Property childNodes As List(Of IXMLDOMNode) Implements IXMLDOMNode.childNodes
        Get
            Dim nodes As New List(Of IXMLDOMNode)
            For Each child As XmlNode In Node.ChildNodes
                nodes.Add(New XMLDOMNode(child))
            Next
            Return nodes
        End Get
    End Property

    ''' <summary>
    ''' A node that cannot hold attributes gives an empty list.
    ''' </summary>
    Public ReadOnly Property attributes As List(Of IXMLDOMAttribute) Implements IXMLDOMNode.attributes
        Get
            Dim nodes As New List(Of IXMLDOMAttribute)
            If Node.Attributes IsNot Nothing Then
                For Each attribute As XmlAttribute In Node.Attributes
                    nodes.Add(New XMLDOMNode(attribute))
                Next
            End If
            Return nodes
        End Get
    End Property

    Public Function hasChildNodes() As Boolean Implements IXMLDOMNode.hasChildNodes
        Return Node.HasChildNodes
    End Function

    Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode Implements IXMLDOMNode.appendChild
        Node.AppendChild(CType(newChild, XMLDOMNode).Node)
        Return newChild
    End Function

    Public Function setAttributeNode(ByVal newAttribute As IXMLDOMAttribute) As IXMLDOMAttribute Implements IXMLDOMElement.setAttributeNode
        Return New XMLDOMNode(CType(Node, XmlElement).SetAttributeNode(CType(CType(newAttribute, XMLDOMNode).Node, XmlAttribute)))
    End Function
End Class

''' <summary>
''' A whole document, read from and written to a string.
''' </summary>
Public Class DOMDocument60
    Inherits XMLDOMNode

    Public Property async As Boolean = True
    Public Property validateOnParse As Boolean = True

    Public Sub New()
        MyBase.New(New XmlDocument())
    End Sub

    Private ReadOnly Property Document As XmlDocument
        Get
            Return CType(Node, XmlDocument)
        End Get
    End Property

    Public Property preserveWhiteSpace As Boolean
        Get
            Return Document.PreserveWhitespace
        End Get
        Set(ByVal value As Boolean)
            Document.PreserveWhitespace = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the document with the parsed text; text that does not parse gives False.
    ''' </summary>
    Public Function loadXML(ByVal pXML As String) As Boolean
        Try
            Document.LoadXml(pXML)
            Return True
        Catch ex As XmlException
            Return False
        End Try
    End Function

    Public ReadOnly Property xml As String
        Get
            Return Document.OuterXml
        End Get
    End Property

    ''' <summary>
    ''' The target "xml" makes the document's declaration, with the attributes given in pData.
    ''' </summary>
    Public Function createProcessingInstruction(ByVal pTarget As String, ByVal pData As String) As IXMLDOMNode
        If pTarget = "xml" Then
            Dim declaration As New XmlDocument()
            declaration.LoadXml("<?xml " & pData & "?><x/>")
            Return New XMLDOMNode(Document.ImportNode(declaration.FirstChild, True))
        End If
        Return New XMLDOMNode(Document.CreateProcessingInstruction(pTarget, pData))
    End Function

    Public Function createComment(ByVal pData As String) As IXMLDOMNode
        Return New XMLDOMNode(Document.CreateComment(pData))
    End Function

    Public Function createElement(ByVal pName As String) As IXMLDOMElement
        Return New XMLDOMNode(Document.CreateElement(pName))
    End Function

    Public Function createAttribute(ByVal pName As String) As IXMLDOMAttribute
        Return New XMLDOMNode(Document.CreateAttribute(pName))
    End Function
End Class
