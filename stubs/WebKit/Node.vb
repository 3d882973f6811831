Imports System.Text.RegularExpressions

''' <summary>An element of a page, or the page itself (#document), with its attributes and children.</summary>
Public Class Node
    Private Shared ReadOnly Tags As New Regex("<(/?)([A-Za-z][\w-]*)((?:\s+[^\s=>/]+(?:\s*=\s*(?:'[^']*'|""[^""]*""|[^\s>]+))?)*)\s*/?>")
    Private Shared ReadOnly Attributes As New Regex("([^\s=]+)(?:\s*=\s*(?:'([^']*)'|""([^""]*)""|([^\s>]+)))?")
    Private Shared ReadOnly Empty As String() = {"area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "wbr"}

    Public ReadOnly Tag As String
    Public ReadOnly Children As New List(Of Node)
    Public Text As String = ""
    ''' <summary>The form that the element stands in, if any.</summary>
    Public ReadOnly Form As Node
    Public Index As Integer
    Private ReadOnly values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly owner As Engine

    Public Sub New(ByVal tag As String, ByVal owner As Engine, ByVal form As Node)
        Me.Tag = tag
        Me.owner = owner
        Me.Form = form
    End Sub

    ''' <summary>Reads a page into a #document node. A script's text is kept as it stands.</summary>
    Friend Shared Function Parse(ByVal html As String, ByVal owner As Engine) As Node
        Dim open As New Stack(Of Node)
        open.Push(New Node("#document", owner, Nothing))
        Dim m As Match = Tags.Match(html)
        Do While m.Success
            Dim tag As String = m.Groups(2).Value.ToLowerInvariant()
            Dim after As Integer = m.Index + m.Length
            If m.Groups(1).Value = "/" Then
                If open.Any(Function(o) o.Tag = tag) Then
                    Do Until open.Pop().Tag = tag
                    Loop
                End If
            Else
                Dim n As New Node(tag, owner, open.FirstOrDefault(Function(o) o.Tag = "form"))
                For Each a As Match In Attributes.Matches(m.Groups(3).Value)
                    n.values(a.Groups(1).Value) = a.Groups(2).Value & a.Groups(3).Value & a.Groups(4).Value
                Next
                open.Peek().Children.Add(n)
                If Not Empty.Contains(tag) Then open.Push(n)
                If tag = "script" Then
                    Dim ends As Integer = html.IndexOf("</script", after, StringComparison.OrdinalIgnoreCase)
                    If ends < 0 Then ends = html.Length
                    n.Text = html.Substring(after, ends - after)
                    after = ends
                End If
            End If
            m = Tags.Match(html, after)
        Loop
        Return open.Last()
    End Function

    ''' <summary>The elements below this node, in the order of the page.</summary>
    Friend Function Descendants() As List(Of Node)
        Dim all As New List(Of Node)
        For Each child As Node In Children
            all.Add(child)
            all.AddRange(child.Descendants())
        Next
        Return all
    End Function

    Public ReadOnly Property DocumentElement As Node
        Get
            Return Children.FirstOrDefault()
        End Get
    End Property

    Public Function GetElementsByTagName(ByVal name As String) As ArrayList
        Dim found As New ArrayList
        For Each n As Node In Descendants()
            If String.Equals(n.Tag, name, StringComparison.OrdinalIgnoreCase) Then found.Add(Dispatcher.Wrap(n))
        Next
        Return found
    End Function

    ''' <summary>The attribute's value, or an empty string where the element has none.</summary>
    Public Function GetAttribute(ByVal name As String) As String
        Dim value As String = Nothing
        If values.TryGetValue(name, value) Then Return value
        Return ""
    End Function

    Public Sub SetAttribute(ByVal name As String, ByVal value As String)
        values(name) = value
    End Sub

    ''' <summary>Setting the document element's OuterHTML loads a page, as DocumentText does.</summary>
    Public WriteOnly Property OuterHTML As String
        Set(ByVal value As String)
            owner.Open(value)
        End Set
    End Property

    ''' <summary>Runs the element's handler attribute, such as onsubmit, with this bound to it.</summary>
    Public Sub FireEvent(ByVal name As String)
        owner.Fire(Me, GetAttribute(name))
    End Sub
End Class
