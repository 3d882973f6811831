' Stand-in for the browser engine that Mono's WebBrowser control loads, as the assembly
' mono-webkit, when MONO_BROWSER_ENGINE=webkit. It reads a page's elements and attributes, runs
' its scripts in Jint with window and document, and answers the DOM calls that the program makes.
' It draws nothing.
' VB cannot declare IWebBrowser's CreateNewWindow event, whose delegate returns a value, so the
' engine and its nodes are handed out as proxies whose calls go by name to Engine and Node. A
' member that they lack does nothing and answers its type's default.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Mono.WebBrowser

''' <summary>The class that Mono.WebBrowser.Manager creates; EngineAttribute makes it an Engine.</summary>
<Engine()>
Public Class WebBrowser
    Inherits ContextBoundObject
End Class

<AttributeUsage(AttributeTargets.Class)>
Public Class EngineAttribute
    Inherits ProxyAttribute

    Public Overrides Function CreateInstance(ByVal serverType As Type) As MarshalByRefObject
        Return Dispatcher.Wrap(New Engine)
    End Function
End Class

''' <summary>
''' A proxy that passes each call of an interface member to the target's public member of the
''' same name and parameter types. A result that is not of the member's type is wrapped in turn.
''' </summary>
Public Class Dispatcher
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Private ReadOnly target As Object

    Private Sub New(ByVal target As Object)
        MyBase.New(GetType(MarshalByRefObject))
        Me.target = target
    End Sub

    Public Shared Function Wrap(ByVal target As Object) As MarshalByRefObject
        Return CType(New Dispatcher(target).GetTransparentProxy(), MarshalByRefObject)
    End Function

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Function CanCastTo(ByVal type As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return type.IsInterface
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        If TypeOf msg Is IConstructionCallMessage Then Return New Constructed
        Dim c As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim called As MethodInfo = CType(c.MethodBase, MethodInfo)
        Dim found As MethodInfo = target.GetType().GetMethod(c.MethodName, CType(c.MethodSignature, Type()))
        Dim result As Object = Nothing
        If found IsNot Nothing Then
            result = found.Invoke(target, c.Args)
        ElseIf called.ReturnType.IsValueType AndAlso called.ReturnType IsNot GetType(System.Void) Then
            result = Activator.CreateInstance(called.ReturnType)
        End If
        If result IsNot Nothing AndAlso Not called.ReturnType.IsInstanceOfType(result) Then result = Wrap(result)
        Return New ReturnMessage(result, Nothing, 0, Nothing, c)
    End Function

    ''' <summary>The answer to the constructor call of WebBrowser: the proxy stands for it.</summary>
    Private Class Constructed
        Inherits ReturnMessage
        Implements IConstructionReturnMessage, IMethodReturnMessage

        Public Sub New()
            MyBase.New(Nothing, New Object() {}, 0, Nothing, Nothing)
        End Sub

        Public ReadOnly Property NoArgs As Object() Implements IMethodReturnMessage.OutArgs
            Get
                Return New Object() {}
            End Get
        End Property
    End Class
End Class

''' <summary>The engine behind IWebBrowser: it holds the page and its script engine.</summary>
Public Class Engine
    ' window is the global object; document holds the named forms, and a form its named elements,
    ' each with a value that is its element's value attribute.
    Private Const Prelude As String =
        "var window = this, document = {}, $nodes = [];" &
        "function $add(n, i, holder) {" &
        "  var o = $nodes[i] = {};" &
        "  Object.defineProperty(o, 'value', { get: function () { return n.GetAttribute('value'); }," &
        "    set: function (v) { n.SetAttribute('value', String(v)); } });" &
        "  var name = n.GetAttribute('name');" &
        "  if (name && holder != null) (holder < 0 ? document : $nodes[holder])[name] = o;" &
        "}" &
        "function $fire(i, code) { Function(code).call($nodes[i]); }"

    Private page As Node
    Private script As Jint.Engine
    Private loaded As LoadFinishedEventHandler

    Public Function Load(ByVal handle As IntPtr, ByVal width As Integer, ByVal height As Integer) As Boolean
        page = New Node("#document", Me, Nothing)
        page.Children.Add(New Node("html", Me, Nothing))
        Return True
    End Function

    Public ReadOnly Property Document As Node
        Get
            Return page
        End Get
    End Property

    Public Sub add_LoadFinished(ByVal handler As LoadFinishedEventHandler)
        loaded = CType([Delegate].Combine(loaded, handler), LoadFinishedEventHandler)
    End Sub

    ''' <summary>Loads a page: reads it, runs its scripts in order, then window.onload.</summary>
    Friend Sub Open(ByVal html As String)
        page = Node.Parse(html, Me)
        script = New Jint.Engine
        script.Execute(Prelude)
        Dim all As List(Of Node) = page.Descendants()
        For i As Integer = 0 To all.Count - 1
            Dim n As Node = all(i)
            n.Index = i
            Dim holder As Object = Nothing
            If n.Tag = "form" Then
                holder = -1
            ElseIf n.Form IsNot Nothing Then
                holder = n.Form.Index
            End If
            script.Invoke("$add", n, i, holder)
        Next
        For Each n As Node In all.Where(Function(e) e.Tag = "script")
            Run(Sub() script.Execute(If(n.GetAttribute("src") = "", n.Text, New Net.WebClient().DownloadString(n.GetAttribute("src")))))
        Next
        Run(Sub() script.Execute("if (typeof window.onload == 'function') window.onload();"))
        If loaded IsNot Nothing Then loaded(Me, New LoadFinishedEventArgs("about:blank"))
    End Sub

    Friend Sub Fire(ByVal n As Node, ByVal code As String)
        If script IsNot Nothing Then Run(Sub() script.Invoke("$fire", n.Index, code))
    End Sub

    ''' <summary>Runs script; a script that fails to load or throws is passed over, as a browser does.</summary>
    Private Sub Run(ByVal work As Action)
        Try
            work()
        Catch ex As Exception
        End Try
    End Sub
End Class
