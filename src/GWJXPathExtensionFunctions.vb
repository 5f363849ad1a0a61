' Implements the two extension functions and the variable wrapper that GALBEDORXsltContext hands
' to the XPath engine. A function object stores its argument limits, result type and name, and
' Invoke switches on that name to call Format or Language. Both of those first reduce a node-set
' or scalar argument to text. The variable object only carries a name and prefix, and it fetches
' its value from the context's argument list when evaluated.
Imports System.xml
Imports System.xml.xpath
Imports System.xml.xsl

Public Class GWJXPathExtensionFunctions
    Implements IXsltContextFunction

    Private ReadOnly m_ArgTypes() As XPathResultType
    Private ReadOnly m_MinArgs As Integer
    Private ReadOnly m_MaxArgs As Integer
    Private ReadOnly m_ReturnType As XPathResultType
    Private ReadOnly m_FunctionName As String


    ''' <summary>
    ''' ArgTypes is kept as the array the resolver received rather than a declared signature, so the
    ''' ArgTypes property reports whatever types the calling expression supplied.
    ''' </summary>
    Public Sub New(ByVal MinArgs As Integer, ByVal MaxArgs As Integer, ByVal ReturnType As XPathResultType, ByVal ArgTypes() As XPathResultType, ByVal FunctionName As String)
        Me.m_MinArgs = MinArgs
        Me.m_MaxArgs = MaxArgs
        Me.m_ReturnType = ReturnType
        Me.m_ArgTypes = ArgTypes
        Me.m_FunctionName = FunctionName
    End Sub

    Public ReadOnly Property ArgTypes() As XPathResultType() Implements IXsltContextFunction.ArgTypes
        Get
            Return Me.m_ArgTypes
        End Get
    End Property

    Public ReadOnly Property Maxargs() As Integer Implements IXsltContextFunction.Maxargs
        Get
            Return Me.m_MaxArgs
        End Get
    End Property

    Public ReadOnly Property Minargs() As Integer Implements IXsltContextFunction.Minargs
        Get
            Return Me.m_MinArgs
        End Get
    End Property

    Public ReadOnly Property ReturnType() As XPathResultType Implements IXsltContextFunction.ReturnType
        Get
            Return Me.m_ReturnType
        End Get
    End Property

    Public Function Invoke(ByVal Context As XsltContext, ByVal Args() As Object, ByVal DocContext As XPathNavigator) As Object Implements System.Xml.Xsl.IXsltContextFunction.Invoke

        ' Args is indexed without a length check, which relies on the context declaring format
        ' with exactly two arguments and lang with exactly one. Any other stored name yields
        ' Nothing.
        Select Case m_FunctionName
            Case "format"
                Return Format(Args(0), Args(1).ToString)
            Case "lang"
                Return Language(Args(0))

        End Select
        Return Nothing

    End Function

    Private Function Format(ByVal valueObject As Object, ByVal formatString As String) As String
        Dim Value As String

        ' For a node-set only the first node's string value is used; an empty one gives empty text.
        If TypeOf valueObject Is XPathNodeIterator Then
            Value = ""
            If valueObject.MoveNext() Then Value = valueObject.Current.ToString()
        Else
            Value = valueObject.ToString()
        End If

        ' Text that is not numeric, or an empty format string, leaves Value unchanged, so
        ' format('abc', '0.00') returns 'abc'. Otherwise the text goes through Testdezimal and Val
        ' to a Double, which is then formatted with the .NET numeric format string.
        If IsNumeric(Value) And Not formatString.Equals("") Then
            Value = Val(Testdezimal(Value)).ToString(formatString)
        End If
        Return Value
    End Function
    Private Function Language(ByVal valueObject As Object) As String
        Dim Value As String

        If TypeOf valueObject Is XPathNodeIterator Then
            Value = ""
            If valueObject.MoveNext() Then Value = valueObject.Current.ToString()
        Else
            Value = valueObject.ToString()
        End If

        ' Extracts the text the same way Format does and returns whatever lang.getText gives for
        ' it.
        Return lang.getText(Value)
    End Function
End Class

Public Class GWJXPathExtensionVariable
    Implements IXsltContextVariable

    Private ReadOnly m_Prefix As String
    Private ReadOnly m_VarName As String

    Public Sub New(ByVal Prefix As String, ByVal VarName As String)
        Me.m_Prefix = Prefix
        Me.m_VarName = VarName
    End Sub

    ''' <summary>
    ''' The prefix is passed to GetParam as the namespace URI. Because ResolveVariable only builds
    ''' variables for empty prefixes, lookups use the empty namespace.
    ''' </summary>
    Public Function Evaluate(ByVal Context As XsltContext) As Object Implements IXsltContextVariable.Evaluate
        ' The context must be a GALBEDORXsltContext; any other type makes CType throw
        ' InvalidCastException.
        Return CType(Context, GALBEDORXsltContext).ArgList.GetParam(Me.m_VarName, Me.m_Prefix)
    End Function

    Public ReadOnly Property IsLocal() As Boolean Implements IXsltContextVariable.IsLocal
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsParam() As Boolean Implements IXsltContextVariable.IsParam
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Any leaves the result type undeclared, since GetParam can return any object.
    ''' </summary>
    Public ReadOnly Property VariableType() As XPathResultType Implements IXsltContextVariable.VariableType
        Get
            Return XPathResultType.Any
        End Get
    End Property

End Class
