' Stand-in for the MSXML COM library (MSXML2): DOMDocument, IXMLDOMNode and the node list, with
' only the members that the project calls, handed on to System.Xml.
Imports System.Xml

Namespace MSXML2

    Public Class IXMLDOMNode
        Protected mNode As XmlNode

        Friend Sub New(ByVal node As XmlNode)
            mNode = node
        End Sub

        ' The text of the node and all that it holds; an attribute's value.
        Public Property text As String
            Get
                Return mNode.InnerText
            End Get
            Set(ByVal value As String)
                mNode.InnerText = value
            End Set
        End Property

        ' Nothing where no node matches.
        Public Function selectSingleNode(ByVal queryString As String) As IXMLDOMNode
            Dim found As XmlNode = mNode.SelectSingleNode(queryString)
            Return If(found Is Nothing, Nothing, New IXMLDOMNode(found))
        End Function

        Public Function selectNodes(ByVal queryString As String) As IXMLDOMNodeList
            Return New IXMLDOMNodeList(mNode.SelectNodes(queryString))
        End Function

        Public Function hasChildNodes() As Boolean
            Return mNode.HasChildNodes
        End Function
    End Class

    Public Class IXMLDOMNodeList
        Implements IEnumerable

        Private ReadOnly mList As XmlNodeList

        Friend Sub New(ByVal list As XmlNodeList)
            mList = list
        End Sub

        Public ReadOnly Property length As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return (From n As XmlNode In mList Select New IXMLDOMNode(n)).GetEnumerator()
        End Function
    End Class

    Public Class DOMDocument
        Inherits IXMLDOMNode

        ' External entities and DTDs are never fetched here.
        Public Property resolveExternals As Boolean

        Public Sub New()
            MyBase.New(New XmlDocument())
        End Sub

        ' As MSXML does, a document that does not parse gives False and leaves the document empty.
        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Return Parse(Sub(d) d.LoadXml(bstrXML))
        End Function

        Public Function load(ByVal xmlSource As Object) As Boolean
            Return Parse(Sub(d) d.Load(CStr(xmlSource)))
        End Function

        Private Function Parse(ByVal loader As Action(Of XmlDocument)) As Boolean
            Dim doc As New XmlDocument()
            Try
                loader(doc)
                mNode = doc
                Return True
            Catch ex As XmlException
                mNode = New XmlDocument()
                Return False
            End Try
        End Function
    End Class

End Namespace
