' Stand-in for MSXML 6 (MSXML2): DOMDocument60 and its nodes, node lists, attribute maps and parse error, over System.Xml.
Option Strict Off
Imports System.Xml
Imports System.Xml.Schema
Imports System.Text.RegularExpressions

Namespace MSXML2
    Public Enum DOMNodeType
        NODE_ELEMENT = 1
        NODE_ATTRIBUTE
        NODE_TEXT
        NODE_CDATA_SECTION
        NODE_ENTITY_REFERENCE
        NODE_ENTITY
        NODE_PROCESSING_INSTRUCTION
        NODE_COMMENT
        NODE_DOCUMENT
        NODE_DOCUMENT_TYPE
        NODE_DOCUMENT_FRAGMENT
        NODE_NOTATION
    End Enum
    Public Enum tagDOMNodeType
        NODE_ATTRIBUTE = 2
    End Enum

    Public Class IXMLDOMNode
        Friend x As XmlNode, d As DOMDocument60

        Friend Function W(n As XmlNode) As IXMLDOMNode
            Dim r = If(TypeOf n Is XmlElement, New IXMLDOMElement, New IXMLDOMNode)
            r.x = n : r.d = d
            Return If(n Is Nothing, Nothing, r)
        End Function
        Friend Function L(ns As IEnumerable) As List(Of IXMLDOMNode)
            Return (From n As XmlNode In ns Select W(n)).ToList
        End Function
        Private Function M() As XmlNamespaceManager
            M = New XmlNamespaceManager(New NameTable)
            For Each b As Match In Regex.Matches(d.ns, "xmlns:([^=\s]+)\s*=\s*['""]([^'""]*)")
                M.AddNamespace(b.Groups(1).Value, b.Groups(2).Value)
            Next
        End Function

        Public ReadOnly Property nodeName As String
            Get
                Return x.Name
            End Get
        End Property
        Public ReadOnly Property nodeType As DOMNodeType
            Get
                Dim t = x.NodeType
                Return If(t = XmlNodeType.XmlDeclaration, 7, If(t > 12, 3, t))
            End Get
        End Property
        Public ReadOnly Property nodeValue As Object
            Get
                Return If(x.Value, DBNull.Value)
            End Get
        End Property
        Public ReadOnly Property text As String
            Get
                Return x.InnerText
            End Get
        End Property
        Public ReadOnly Property hasChildNodes As Boolean
            Get
                Return x.HasChildNodes
            End Get
        End Property
        Public ReadOnly Property childNodes As IXMLDOMNodeList
            Get
                ' The list is a copy taken now and does not follow later changes, unlike MSXML's
                ' live childNodes.
                Return New IXMLDOMNodeList With {.l = L(x.ChildNodes)}
            End Get
        End Property
        Public ReadOnly Property parentNode As IXMLDOMNode
            Get
                Return W(x.ParentNode)
            End Get
        End Property
        Public ReadOnly Property attributes As IXMLDOMNamedNodeMap
            Get
                Return If(x.Attributes Is Nothing, Nothing, New IXMLDOMNamedNodeMap With {.l = L(x.Attributes)})
            End Get
        End Property
        Public Function selectNodes(query As String) As IXMLDOMNodeList
            Return New IXMLDOMNodeList With {.l = L(x.SelectNodes(query, M))}
        End Function
        Public Function selectSingleNode(query As String) As IXMLDOMNode
            Return W(x.SelectSingleNode(query, M))
        End Function
        Public Function appendChild(node As IXMLDOMNode) As IXMLDOMNode
            x.AppendChild(node.x)
            Return node
        End Function
    End Class

    Public Class IXMLDOMElement
        Inherits IXMLDOMNode
        Public Function getAttribute(name As String) As Object
            Dim a = x.Attributes(name)
            Return If(a Is Nothing, DBNull.Value, a.Value)
        End Function
    End Class

    Public Class IXMLDOMNodeList
        Implements IEnumerable
        Friend l As List(Of IXMLDOMNode), i As Integer

        Public ReadOnly Property length As Integer
            Get
                Return l.Count
            End Get
        End Property
        ''' <summary>
        ''' An index out of range throws here; MSXML's item returns null instead.
        ''' </summary>
        Default Public ReadOnly Property item(index As Integer) As IXMLDOMNode
            Get
                Return l(index)
            End Get
        End Property
        Public Function nextNode() As IXMLDOMNode
            i += 1
            Return If(i > l.Count, Nothing, l(i - 1))
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return l.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' Offers only list access here; MSXML's map also looks attributes up by name, for example with
    ''' getNamedItem.
    ''' </summary>
    Public Class IXMLDOMNamedNodeMap
        Inherits IXMLDOMNodeList
    End Class

    Public Class IXMLDOMParseError
        Public errorCode, line, linepos As Integer, reason, url As String
    End Class

    <System.Runtime.InteropServices.ProgId("MSXML2.DOMDocument.6.0")>
    Public Class DOMDocument60
        Inherits IXMLDOMNode
        Public validateOnParse As Boolean = True, resolveExternals As Boolean
        Public parseError As New IXMLDOMParseError
        Private p As Boolean = True
        Friend ns As String = ""

        Public Sub New()
            x = New XmlDocument : d = Me
        End Sub
        Public Sub setProperty(name As String, value As Object)
            ' Any other property name is ignored here, whereas MSXML 6 applies the properties it
            ' supports.
            If name = "ProhibitDTD" Then p = value
            If name = "SelectionNamespaces" Then ns = value
        End Sub
        Public Function load(path As String) As Boolean
            Dim v = validateOnParse And resolveExternals
            Dim s As New XmlReaderSettings With {.DtdProcessing = If(p, DtdProcessing.Prohibit, DtdProcessing.Parse), .IgnoreWhitespace = True,
                .XmlResolver = If(resolveExternals, New XmlUrlResolver, Nothing), .ValidationType = If(v, ValidationType.DTD, ValidationType.None)}
            AddHandler s.ValidationEventHandler, Sub(o, e)
                                                     If e.Severity = XmlSeverityType.Error Or e.Exception.InnerException IsNot Nothing Then Throw New XmlException(e.Message, e.Exception, e.Exception.LineNumber, e.Exception.LinePosition)
                                                 End Sub
            Dim t = s.Clone
            t.ValidationType = If(v, ValidationType.Schema, ValidationType.None)
            t.ValidationFlags = t.ValidationFlags Or XmlSchemaValidationFlags.ProcessSchemaLocation Or XmlSchemaValidationFlags.ReportValidationWarnings
            Dim n As New XmlDocument
            x = n
            Try
                Using r = XmlReader.Create(XmlReader.Create(path.Replace("\", "/"), s), t)
                    n.Load(r)
                End Using
                parseError = New IXMLDOMParseError
                Return True
            Catch ex As Exception
                n.RemoveAll()
                Dim e = TryCast(ex, XmlException)
                ' errorCode is the .NET exception's HResult rather than an MSXML parser code. line
                ' and linepos are 0 unless the failure is an XmlException.
                parseError = New IXMLDOMParseError With {.errorCode = ex.HResult, .reason = ex.Message, .url = path, .line = If(e?.LineNumber, 0), .linepos = If(e?.LinePosition, 0)}
                Return False
            End Try
        End Function
        Public Function createProcessingInstruction(target As String, data As String) As IXMLDOMNode
            Return W(CType(x, XmlDocument).CreateProcessingInstruction(target, data))
        End Function
        Public Function createElement(tagName As String) As IXMLDOMElement
            Return W(CType(x, XmlDocument).CreateElement(tagName))
        End Function
    End Class
End Namespace
