' Stand-in for Internet Explorer's browser control (AxSHDocVw) and its document (mshtml): COM,
' Windows only, and served by no registry. A plain browser control and document with the members
' that the program calls. Navigate loads the page over HTTP, parses it with HtmlAgilityPack, shows
' its address and text, and raises DocumentComplete later on the UI thread, never inside Navigate,
' submit or click. A form's submit sends its fields (GET query or POST body) to its action.

Namespace AxSHDocVw
    ''' <summary>
    ''' Empty here, whereas the interop class carries pDisp and uRL, the frame and the address that
    ''' finished loading; handlers of this stub cannot read either.
    ''' </summary>
    Public Class DWebBrowserEvents2_DocumentCompleteEvent
    End Class

    Public Class AxWebBrowser
        Inherits TextBox
        Private page As mshtml.HTMLDocument
        Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)

        Shared Sub New()
            ' HtmlAgilityPack would otherwise leave a form's fields outside the form.
            HtmlAgilityPack.HtmlNode.ElementsFlags.Remove("form")
        End Sub

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Vertical
        End Sub

        Public ReadOnly Property Document() As Object
            Get
                Return page
            End Get
        End Property

        Public Sub Navigate(ByVal url As String)
            ' Navigate blocks until the page has been fetched and parsed, unlike Internet
            ' Explorer's, which returns at once and loads in the background. A failed request
            ' throws from WebRequest here instead of showing an error page.
            Load(Net.WebRequest.Create(url), Nothing)
        End Sub

        ''' <summary>Sends the request (with a form body when one is given) and shows the answer.</summary>
        Friend Sub Load(ByVal request As Net.WebRequest, ByVal body As String)
            If body IsNot Nothing Then
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                Using writer As New IO.StreamWriter(request.GetRequestStream())
                    writer.Write(body)
                End Using
            End If
            Dim html As New HtmlAgilityPack.HtmlDocument
            Using response As Net.WebResponse = request.GetResponse()
                html.Load(response.GetResponseStream())
                page = New mshtml.HTMLDocument(html, Me, response.ResponseUri)
            End Using
            Text = page.Address.ToString() & vbCrLf & vbCrLf & HtmlAgilityPack.HtmlEntity.DeEntitize(html.DocumentNode.InnerText).Trim()
            Dim context As Threading.SynchronizationContext = If(Threading.SynchronizationContext.Current, New WindowsFormsSynchronizationContext)
            context.Post(Sub(state) RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent), Nothing)
        End Sub
    End Class
End Namespace

Namespace mshtml
    Public Class HTMLDocument
        Friend ReadOnly Address As Uri
        Friend ReadOnly Browser As AxSHDocVw.AxWebBrowser
        Private ReadOnly root As HtmlAgilityPack.HtmlNode

        Public Sub New()
        End Sub

        Friend Sub New(ByVal html As HtmlAgilityPack.HtmlDocument, ByVal browser As AxSHDocVw.AxWebBrowser, ByVal address As Uri)
            root = html.DocumentNode
            Me.Browser = browser
            Me.Address = address
        End Sub

        Public ReadOnly Property all() As HTMLElementCollection
            Get
                Return New HTMLElementCollection(Me, root.Descendants())
            End Get
        End Property

        Public ReadOnly Property forms() As HTMLElementCollection
            Get
                Return New HTMLElementCollection(Me, root.Descendants("form"))
            End Get
        End Property

        ''' <summary>The element's class as mshtml gives it, by its tag.</summary>
        Friend Function Wrap(ByVal node As HtmlAgilityPack.HtmlNode) As HTMLElement
            Select Case node.Name
                Case "input" : Return New HTMLInputElementClass(Me, node)
                Case "textarea" : Return New HTMLTextAreaElementClass(Me, node)
                Case "select" : Return New HTMLSelectElementClass(Me, node)
                Case "form" : Return New HTMLFormElementClass(Me, node)
                Case "a" : Return New HTMLAnchorElementClass(Me, node)
            End Select
            Return New HTMLElement(Me, node)
        End Function
    End Class

    Public Class HTMLElementCollection
        Private ReadOnly owner As HTMLDocument
        Private ReadOnly nodes As List(Of HtmlAgilityPack.HtmlNode)

        Friend Sub New(ByVal owner As HTMLDocument, ByVal nodes As IEnumerable(Of HtmlAgilityPack.HtmlNode))
            Me.owner = owner
            Me.nodes = New List(Of HtmlAgilityPack.HtmlNode)(nodes.Where(Function(n) n.NodeType = HtmlAgilityPack.HtmlNodeType.Element))
        End Sub

        ''' <summary>By position when given a number, else the first element with that name or id.</summary>
        Public Function item(ByVal name As Object) As Object
            ' An index out of range throws from the list here, where mshtml gives null. By name,
            ' only the first match comes back, where mshtml returns a collection when several
            ' elements share that name.
            If TypeOf name Is Integer Then Return owner.Wrap(nodes(CInt(name)))
            Dim key As String = CStr(name)
            Dim found As HtmlAgilityPack.HtmlNode = nodes.FirstOrDefault(Function(n) n.GetAttributeValue("name", "") = key OrElse n.Id = key)
            If found Is Nothing Then Return Nothing
            Return owner.Wrap(found)
        End Function
    End Class

    Public Class HTMLElement
        Protected ReadOnly Owner As HTMLDocument
        Protected ReadOnly Node As HtmlAgilityPack.HtmlNode

        Friend Sub New(ByVal owner As HTMLDocument, ByVal node As HtmlAgilityPack.HtmlNode)
            Me.Owner = owner
            Me.Node = node
        End Sub

        ''' <summary>Follows a link or sends a form: the answer replaces the page.</summary>
        Protected Sub Go(ByVal target As String, ByVal post As Boolean, ByVal fields As String)
            Dim address As New Uri(Owner.Address, target)
            If fields IsNot Nothing And Not post Then address = New UriBuilder(address) With {.Query = fields}.Uri
            Owner.Browser.Load(Net.WebRequest.Create(address), If(post, fields, Nothing))
        End Sub
    End Class

    Public Class HTMLInputElementClass
        Inherits HTMLElement
        Friend Sub New(ByVal owner As HTMLDocument, ByVal node As HtmlAgilityPack.HtmlNode)
            MyBase.New(owner, node)
        End Sub

        Public Property value() As String
            Get
                Return Node.GetAttributeValue("value", "")
            End Get
            Set(ByVal text As String)
                Node.SetAttributeValue("value", text)
            End Set
        End Property

        Public Property checked() As Boolean
            Get
                Return Node.Attributes.Contains("checked")
            End Get
            Set(ByVal state As Boolean)
                If state Then Node.SetAttributeValue("checked", "checked") Else Node.Attributes.Remove("checked")
            End Set
        End Property

        ''' <summary>A submit button sends its form, with its own name and value.</summary>
        Public Sub click()
            Dim form As HtmlAgilityPack.HtmlNode = Node.Ancestors("form").FirstOrDefault()
            ' Only a submit input inside a form does anything here. Unlike mshtml, clicking a
            ' checkbox or radio does not change checked, and no onclick script runs.
            If form IsNot Nothing And Node.GetAttributeValue("type", "") = "submit" Then
                CType(Owner.Wrap(form), HTMLFormElementClass).Send(Node)
            End If
        End Sub
    End Class

    Public Class HTMLTextAreaElementClass
        Inherits HTMLElement
        Friend Sub New(ByVal owner As HTMLDocument, ByVal node As HtmlAgilityPack.HtmlNode)
            MyBase.New(owner, node)
        End Sub

        Public Property value() As String
            Get
                Return HtmlAgilityPack.HtmlEntity.DeEntitize(Node.InnerHtml)
            End Get
            Set(ByVal text As String)
                Node.InnerHtml = HtmlAgilityPack.HtmlDocument.HtmlEncode(text)
            End Set
        End Property
    End Class

    Public Class HTMLSelectElementClass
        Inherits HTMLElement
        Friend Sub New(ByVal owner As HTMLDocument, ByVal node As HtmlAgilityPack.HtmlNode)
            MyBase.New(owner, node)
        End Sub

        ''' <summary>The chosen option's value (its text where it has none).</summary>
        Public Property value() As String
            Get
                Dim options As List(Of HtmlAgilityPack.HtmlNode) = Node.Descendants("option").ToList()
                Dim chosen As HtmlAgilityPack.HtmlNode = If(options.FirstOrDefault(Function(o) o.Attributes.Contains("selected")), options.FirstOrDefault())
                If chosen Is Nothing Then Return ""
                Return chosen.GetAttributeValue("value", HtmlAgilityPack.HtmlEntity.DeEntitize(chosen.InnerText))
            End Get
            Set(ByVal text As String)
                For Each o As HtmlAgilityPack.HtmlNode In Node.Descendants("option")
                    o.Attributes.Remove("selected")
                    If o.GetAttributeValue("value", HtmlAgilityPack.HtmlEntity.DeEntitize(o.InnerText)) = text Then o.SetAttributeValue("selected", "selected")
                Next
            End Set
        End Property
    End Class

    Public Class HTMLFormElementClass
        Inherits HTMLElement
        Friend Sub New(ByVal owner As HTMLDocument, ByVal node As HtmlAgilityPack.HtmlNode)
            MyBase.New(owner, node)
        End Sub

        Public Property method() As String
            Get
                Return Node.GetAttributeValue("method", "get")
            End Get
            Set(ByVal verb As String)
                Node.SetAttributeValue("method", verb)
            End Set
        End Property

        Public Sub submit()
            Send(Nothing)
        End Sub

        ''' <summary>Sends the form's fields; of the submit buttons only the one clicked goes.</summary>
        Friend Sub Send(ByVal clicked As HtmlAgilityPack.HtmlNode)
            Dim fields As New List(Of String)
            For Each field As HtmlAgilityPack.HtmlNode In Node.Descendants()
                Dim name As String = field.GetAttributeValue("name", "")
                Dim kind As String = field.GetAttributeValue("type", "text").ToLower()
                Dim value As String = Nothing
                Select Case field.Name
                    Case "input"
                        If kind = "submit" Then
                            If field Is clicked Then value = field.GetAttributeValue("value", "")
                        ElseIf kind = "checkbox" Or kind = "radio" Then
                            If field.Attributes.Contains("checked") Then value = field.GetAttributeValue("value", "on")
                        Else
                            ' Button and reset inputs also land here and send their value
                            ' attribute. Disabled fields are sent too, in every branch, though a
                            ' browser leaves both out of the submission.
                            value = field.GetAttributeValue("value", "")
                        End If
                    Case "textarea", "select"
                        value = CType(Owner.Wrap(field), Object).value
                End Select
                If name <> "" And value IsNot Nothing Then fields.Add(Uri.EscapeDataString(name) & "=" & Uri.EscapeDataString(value))
            Next
            Go(Node.GetAttributeValue("action", ""), method.ToLower() = "post", String.Join("&", fields))
        End Sub
    End Class

    Public Class HTMLAnchorElementClass
        Inherits HTMLElement
        Friend Sub New(ByVal owner As HTMLDocument, ByVal node As HtmlAgilityPack.HtmlNode)
            MyBase.New(owner, node)
        End Sub

        Public Sub click()
            Go(Node.GetAttributeValue("href", ""), False, Nothing)
        End Sub
    End Class
End Namespace
