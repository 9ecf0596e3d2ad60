' Stand-in for the XML DOM type library MSXML2: the classes the extension uses, handing the work to
' System.Xml.
Imports System.Collections.Generic

Namespace MSXML2

Public Class DOMDocument60
    Private ReadOnly m_doc As New System.Xml.XmlDocument()

    ''' <summary>
    ''' False when the text is not well-formed XML.
    ''' </summary>
    Public Function loadXML(ByVal text As String) As Boolean
        Try
            m_doc.LoadXml(text)
            Return True
        Catch ex As System.Xml.XmlException
            Return False
        End Try
    End Function

    Public ReadOnly Property documentElement() As IXMLDOMElement
        Get
            If m_doc.DocumentElement Is Nothing Then Return Nothing
            Return New IXMLDOMElement(m_doc.DocumentElement)
        End Get
    End Property
End Class

Public Class IXMLDOMElement
    Private ReadOnly m_element As System.Xml.XmlElement

    Friend Sub New(ByVal element As System.Xml.XmlElement)
        m_element = element
    End Sub

    Public ReadOnly Property nodeName() As String
        Get
            Return m_element.Name
        End Get
    End Property

    ''' <summary>
    ''' The child elements; text and comments are left out.
    ''' </summary>
    Public ReadOnly Property childNodes() As IXMLDOMNodeList
        Get
            Dim items As New List(Of IXMLDOMElement)
            For Each n As System.Xml.XmlNode In m_element.ChildNodes
                If TypeOf n Is System.Xml.XmlElement Then items.Add(New IXMLDOMElement(DirectCast(n, System.Xml.XmlElement)))
            Next
            Return New IXMLDOMNodeList(items)
        End Get
    End Property

    ''' <summary>
    ''' DBNull when the element has no such attribute.
    ''' </summary>
    Public Function getAttribute(ByVal name As String) As Object
        If Not m_element.HasAttribute(name) Then Return DBNull.Value
        Return m_element.GetAttribute(name)
    End Function
End Class

Public Class IXMLDOMNodeList
    Implements IEnumerable
    Private ReadOnly m_items As List(Of IXMLDOMElement)

    Friend Sub New(ByVal items As List(Of IXMLDOMElement))
        m_items = items
    End Sub

    Public ReadOnly Property length() As Integer
        Get
            Return m_items.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_items.GetEnumerator()
    End Function
End Class

End Namespace
