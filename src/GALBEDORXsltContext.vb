' Resolves XPath extension functions and variables for queries compiled against this context.
' Functions are resolved only when their prefix maps to the extensions namespace, and they come
' back as GWJXPathExtensionFunctions objects. Unprefixed variables named format or lang become
' GWJXPathExtensionVariable objects, which read their value from the argument list passed to the
' constructor.
Imports System.xml
Imports System.xml.xpath
Imports System.xml.xsl

Class GALBEDORXsltContext
    Inherits XsltContext

    Private Const ExtensionsNamespaceUri As String = "http://galbedorXpathExtensions"

    Private ReadOnly m_ArgList As XsltArgumentList

    ''' <summary>
    ''' Leaves m_ArgList as Nothing, so ArgList returns Nothing for contexts built this way.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal NT As NameTable, ByVal Args As XsltArgumentList)
        MyBase.New(NT)
        Me.m_ArgList = Args
    End Sub

    Public Overrides Function CompareDocument(ByVal BaseUri As String, ByVal NextBaseUri As String) As Integer

        Return 0

    End Function

    Public Overrides Function PreserveWhitespace(ByVal Node As XPathNavigator) As Boolean

        Return False

    End Function

    Public Overrides Function ResolveFunction(ByVal Prefix As String, ByVal Name As String, ByVal ArgTypes() As XPathResultType) As IXsltContextFunction

        ' Any other prefix, or a name other than format or lang, falls through to return Nothing.
        If Me.LookupNamespace(Prefix) = ExtensionsNamespaceUri Then

            Select Case Name
                Case "format"
                    Return New GWJXPathExtensionFunctions(2, 2, XPathResultType.Number, ArgTypes, "format")
                Case "lang"
                    Return New GWJXPathExtensionFunctions(1, 1, XPathResultType.String, ArgTypes, "lang")
            End Select
        End If

        Return Nothing

    End Function

    Public Overrides Function ResolveVariable(ByVal Prefix As String, ByVal Name As String) As IXsltContextVariable

        ' Every prefixed variable throws, so only unprefixed names reach the Select. The resulting
        ' variable then looks itself up in ArgList with an empty namespace.
        If Me.LookupNamespace(Prefix) = ExtensionsNamespaceUri OrElse Len(Prefix) > 0 Then

            Throw New XPathException(String.Format("Variable '{0}:{1}' is not defined.", Prefix, Name))

        Else
            Select Case Name
                Case "format"
                    Return New GWJXPathExtensionVariable(Prefix, Name)
                Case "lang"
                    Return New GWJXPathExtensionVariable(Prefix, Name)
            End Select
        End If

        Return Nothing

    End Function

    Public Overrides ReadOnly Property Whitespace() As Boolean
        Get
            Return True
        End Get
    End Property


    Public ReadOnly Property ArgList() As XsltArgumentList
        Get
            Return Me.m_ArgList
        End Get
    End Property

End Class
