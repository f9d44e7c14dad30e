' Looks up XML documentation comments for Web API controllers, actions, parameters and return
' values in a documentation file that is loaded once at construction. Each public lookup turns a
' descriptor into the member ID used in that file, which is a T: or M: prefix plus a full name. It
' then selects the matching member element with XPath and returns the trimmed text of one child
' element. GetTypeNode and GetMethodNode find the member element, GetMemberName and GetTypeName
' build the ID string, and GetTagValue reads the child. A step that finds nothing yields Nothing,
' so an undocumented member produces Nothing rather than an error.
Imports System
Imports System.Globalization
Imports System.Linq
Imports System.Reflection
Imports System.Web.Http.Controllers
Imports System.Web.Http.Description
Imports System.Xml.XPath

Namespace Areas.HelpPage
''' <summary>
''' A custom <see cref="IDocumentationProvider"/> that reads the API documentation from an XML documentation file.
''' </summary>
Public Class XmlDocumentationProvider
    Implements IDocumentationProvider
    ''' <summary>
    ''' Navigator over the whole loaded document. Every absolute XPath lookup starts from it, and it
    ''' is assigned only in the constructor.
    ''' </summary>
    Private _documentNavigator As XPathNavigator
    ''' <summary>
    ''' The {0} placeholder receives a type's full name, so a controller MyApp.ValuesController is
    ''' matched by the member whose name attribute is T:MyApp.ValuesController.
    ''' </summary>
    Private Const TypeExpression As String = "/doc/members/member[@name='T:{0}']"
    Private Const MethodExpression As String = "/doc/members/member[@name='M:{0}']"
    ''' <summary>
    ''' Relative path, evaluated against a method's member element rather than the document root.
    ''' </summary>
    Private Const ParameterExpression As String = "param[@name='{0}']"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="XmlDocumentationProvider"/> class.
    ''' </summary>
    ''' <param name="documentPath">The physical path to XML document.</param>
    Public Sub New(ByVal documentPath As String)
        ' Checked before loading so that a Nothing path is reported by argument name rather than
        ' by the XML reader.
        If documentPath Is Nothing Then
            Throw New ArgumentNullException("documentPath")
        End If
        ' XPathDocument reads and parses the whole file here, so load errors surface from this
        ' constructor and later lookups work from memory.
        Dim xpath As New XPathDocument(documentPath)
        _documentNavigator = xpath.CreateNavigator()
    End Sub

    Public Function GetDocumentation(ByVal controllerDescriptor As HttpControllerDescriptor) As String Implements IDocumentationProvider.GetDocumentation
        ' Controller text is the summary element of the controller type's T: member.
        Return GetTagValue(GetTypeNode(controllerDescriptor), "summary")
    End Function

    Public Function GetDocumentation(ByVal actionDescriptor As HttpActionDescriptor) As String Implements IDocumentationProvider.GetDocumentation
        Return GetTagValue(GetMethodNode(actionDescriptor), "summary")
    End Function

    Public Function GetDocumentation(ByVal parameterDescriptor As HttpParameterDescriptor) As String Implements IDocumentationProvider.GetDocumentation
        ' Only reflection-based descriptors carry a ParameterInfo and an action, so any other kind
        ' of descriptor falls through to Nothing.
        Dim reflectedParameterDescriptor As ReflectedHttpParameterDescriptor = TryCast(parameterDescriptor, ReflectedHttpParameterDescriptor)
        If reflectedParameterDescriptor IsNot Nothing Then
            Dim methodNode = GetMethodNode(reflectedParameterDescriptor.ActionDescriptor)
            If methodNode IsNot Nothing Then
                Dim parameterName As String = reflectedParameterDescriptor.ParameterInfo.Name
                ' Searches inside the action's member element by the parameter's declared name.
                ' For example, a parameter called id is found with param[@name='id'].
                Dim parameterNode = methodNode.SelectSingleNode(String.Format(CultureInfo.InvariantCulture, ParameterExpression, parameterName))
                If parameterNode IsNot Nothing Then
                    Return parameterNode.Value.Trim()
                End If
            End If
        End If
        Return Nothing
    End Function

    Public Function GetResponseDocumentation(ByVal actionDescriptor As HttpActionDescriptor) As String Implements IDocumentationProvider.GetResponseDocumentation
        ' Uses the same method node as the action summary, but reads its returns element instead.
        Return GetTagValue(GetMethodNode(actionDescriptor), "returns")
    End Function

    Private Function GetMethodNode(ByVal actionDescriptor As HttpActionDescriptor) As XPathNavigator
        ' Only a reflected action exposes the MethodInfo needed to build the M: member ID.
        Dim reflectedActionDescriptor As ReflectedHttpActionDescriptor = TryCast(actionDescriptor, ReflectedHttpActionDescriptor)
        If reflectedActionDescriptor IsNot Nothing Then
            Dim selectExpression As String = String.Format(CultureInfo.InvariantCulture, MethodExpression, GetMemberName(reflectedActionDescriptor.MethodInfo))
            Return _documentNavigator.SelectSingleNode(selectExpression)
        End If
        Return Nothing
    End Function

    Private Shared Function GetMemberName(ByVal method As MethodInfo) As String
        ' Example: a method Get on MyApp.ValuesController taking Integer and String becomes
        ' MyApp.ValuesController.Get(System.Int32,System.String). With no parameters the
        ' parentheses are left off, as the documentation ID format requires.
        Dim name As String = String.Format(CultureInfo.InvariantCulture, "{0}.{1}", method.DeclaringType.FullName, method.Name)
        Dim parameters As ParameterInfo() = method.GetParameters()
        If parameters.Length <> 0 Then
            Dim parameterTypeNames As String() = parameters.[Select](Function(param) GetTypeName(param.ParameterType)).ToArray()
            name += String.Format(CultureInfo.InvariantCulture, "({0})", String.Join(",", parameterTypeNames))
        End If

        Return name
    End Function

    Private Shared Function GetTagValue(ByVal parentNode As XPathNavigator, ByVal tagName As String) As String
        If parentNode IsNot Nothing Then
            ' Value is the concatenated text of the element and all its descendants, so the text
            ' of inline child elements is included before trimming.
            Dim node = parentNode.SelectSingleNode(tagName)
            If node IsNot Nothing Then
                Return node.Value.Trim()
            End If
        End If

        Return Nothing
    End Function

    Private Shared Function GetTypeName(ByVal type As Type) As String
        ' Example: for List(Of String), the definition's FullName is
        ' System.Collections.Generic.List`1. Cutting at the backtick and wrapping the recursively
        ' named arguments gives System.Collections.Generic.List{System.String}. Nested generics
        ' recurse, so Dictionary(Of String, List(Of Integer)) ends in
        ' {System.String,System.Collections.Generic.List{System.Int32}}.
        If type.IsGenericType Then
            ' Format the generic type name to something like: GenericOuter{GenericInner}
            Dim genericType As Type = type.GetGenericTypeDefinition()
            Dim genericArguments As Type() = type.GetGenericArguments()
            Dim typeName As String = genericType.FullName

            ' Trim the generic parameter counts from the name
            typeName = typeName.Substring(0, typeName.IndexOf("`"c))
            Dim argumentTypeNames As String() = genericArguments.[Select](Function(t) GetTypeName(t)).ToArray()
            ' The doubled braces in the format string emit literal braces around the comma-joined
            ' argument names.
            Return String.Format(CultureInfo.InvariantCulture, "{0}{{{1}}}", typeName, String.Join(",", argumentTypeNames))
        End If

        Return type.FullName
    End Function

    Private Function GetTypeNode(ByVal controllerDescriptor As HttpControllerDescriptor) As XPathNavigator
        Dim controllerType As Type = controllerDescriptor.ControllerType
        Dim controllerTypeName As String = controllerType.FullName
        If controllerType.IsNested Then
            ' Changing the nested type name from OuterType+InnerType to OuterType.InnerType to match the XML documentation syntax.
            controllerTypeName = controllerTypeName.Replace("+", ".")
        End If

        ' Returns Nothing when the file has no T: member for the controller.
        Dim selectExpression As String = String.Format(CultureInfo.InvariantCulture, TypeExpression, controllerTypeName)
        Return _documentNavigator.SelectSingleNode(selectExpression)
    End Function
End Class
End Namespace
