' Two visitors over doc tags, each keeping state across calls so that one instance serves one
' whole sequence of tags. TagTestPlanFormationVisitor turns every tag it visits into lines of
' assertion source text that check the tag's runtime type and, for each of its states, the match
' content and the state's runtime type. It addresses each tag by a running visit counter, so tags
' must be visited in the same order as the parent's docTags collection. TagToHTMLFormationVisitor
' sends each tag's states through a StateToHTMLFormationVisitor and appends the resulting HTML in
' visit order.
Namespace Visitor

    Public Class TagTestPlanFormationVisitor
        Implements Interfaces.IDocTagVisitor

        ''' <summary>
        ''' Counts the tags visited so far and becomes the docTags index in the emitted text;
        ''' reusing an instance for another parent continues the numbering rather than restarting at
        ''' zero.
        ''' </summary>
        Private _index As Integer = 0
        Private _testPlan As New List(Of String)
        ''' <summary>
        ''' Pasted verbatim as the leading expression of every generated assertion, so it must be a
        ''' valid expression in the code that will run the plan.
        ''' </summary>
        Private _parentObjectName As String

        Sub New(parentObjName As String)
            _parentObjectName = parentObjName
        End Sub

        ''' <summary>
        ''' Puts a CRLF after every line, including the last; an empty plan gives an empty string.
        ''' </summary>
        ReadOnly Property TestPlanString As String
            Get
                Dim sb As New Text.StringBuilder
                For Each s As String In _testPlan
                    sb.Append(s & vbCrLf)
                Next

                Return sb.ToString
            End Get
        End Property

        ''' <summary>
        ''' Returns the list the visitor keeps appending to, so later visits appear in it and
        ''' changes made by the caller affect TestPlanString.
        ''' </summary>
        ReadOnly Property TestPlan As List(Of String)
            Get
                Return _testPlan
            End Get
        End Property

        ''' <summary>
        ''' Adds one tag-type line plus two lines per state; a tag with 2 states visited first
        ''' (index 0) adds 5 lines, and later tags use index 1.
        ''' </summary>
        Public Function visitContentTag(docTag As Entity.DocTagEntity.ContentTag) As Boolean Implements Interfaces.IDocTagVisitor.visitContentTag
            Dim i As Integer = 0
            ' With parent "doc" and index 0 this yields Assert.IsTrue(typeof(doc.docTags(0)) is
            ' <tag type FullName>), using the exact runtime type of the tag.
            _TestPlan.Add( _
            "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & docTag.GetType.FullName.ToString & ")")

            ' The state at each position is read back through docStates(i); i tracks the loop
            ' position, so the emitted docStates index matches the collection order.
            For Each state As Interfaces.IDocState In docTag.DocStates
                ' Quotes are stripped on both sides: the generated code strips them from the live
                ' MatchContent at test time, and here they are removed before embedding, so the
                ' literal stays well formed; content say "hi" becomes
                ' Assert.IsTrue(doc.docTags(0).docStates(0).MatchContent.Replace("""", "")="say
                ' hi").
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (docTag.DocStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & docTag.DocStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            ' Incremented only after all states, so every line produced for one tag shares the
            ' same docTags index.
            _index = _index + 1
        End Function

        ''' <summary>
        ''' Emits the same three kinds of lines as visitContentTag; the type check records HTMLTag
        ''' or whatever subclass is actually passed in.
        ''' </summary>
        Public Function visitHTMLTag(docTag As Entity.DocTagEntity.HTMLTag) As Boolean Implements Interfaces.IDocTagVisitor.visitHTMLTag
            Dim i As Integer = 0
            _TestPlan.Add( _
             "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & docTag.GetType.FullName.ToString & ")")
            For Each state As Interfaces.IDocState In docTag.DocStates
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (docTag.DocStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & docTag.DocStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            _index = _index + 1
        End Function

        ''' <summary>
        ''' The parameter is a TableTag despite its name; each visit method emits this same pattern.
        ''' </summary>
        Public Function visitTableTag(htmlTag As Entity.DocTagEntity.TableTag) As Boolean Implements Interfaces.IDocTagVisitor.visitTableTag
            Dim i As Integer = 0
            _TestPlan.Add( _
            "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & htmlTag.GetType.FullName.ToString & ")")
            For Each state As Interfaces.IDocState In htmlTag.docStates
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (htmlTag.docStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & htmlTag.docStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            _index = _index + 1
        End Function

        ''' <summary>
        ''' A ListItemListTag with no states still adds its type line and advances the index.
        ''' </summary>
        Public Function visitListItemListTag(listItemListTag As Entity.DocTagEntity.ListTagEntity.ListItemListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitListItemListTag
            Dim i As Integer = 0
            _TestPlan.Add( _
           "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & listItemListTag.GetType.FullName.ToString & ")")
            For Each state As Interfaces.IDocState In listItemListTag.docStates
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (listItemListTag.docStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & listItemListTag.docStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            _index = _index + 1
        End Function

        ''' <summary>
        ''' The ordered list's FullName is embedded as written by the runtime, so a nested type name
        ''' appears with its "+" separator.
        ''' </summary>
        Public Function visitOrderedListTag(orderedListTag As Entity.DocTagEntity.ListTagEntity.OrderedListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitOrderedListTag
            Dim i As Integer = 0
            _TestPlan.Add( _
            "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & orderedListTag.GetType.FullName.ToString & ")")
            For Each state As Interfaces.IDocState In orderedListTag.docStates
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (orderedListTag.docStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & orderedListTag.docStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            _index = _index + 1
        End Function

        ''' <summary>
        ''' Unordered lists take the same path; only the recorded type name differs from the other
        ''' list visits.
        ''' </summary>
        Public Function visitUnOrderedListTag(unOrderedListTag As Entity.DocTagEntity.ListTagEntity.UnOrderedListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitUnOrderedListTag
            Dim i As Integer = 0
            _TestPlan.Add( _
           "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & unOrderedListTag.GetType.FullName.ToString & ")")
            For Each state As Interfaces.IDocState In unOrderedListTag.docStates
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (unOrderedListTag.docStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & unOrderedListTag.docStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            _index = _index + 1
        End Function

        ''' <summary>
        ''' Image tags are numbered in the same docTags sequence as every other tag kind.
        ''' </summary>
        Public Function visitImageListTag(imageTag As Entity.DocTagEntity.ImageTag) As Boolean Implements Interfaces.IDocTagVisitor.visitImageListTag
            Dim i As Integer = 0
            _TestPlan.Add( _
         "Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ")) is " & imageTag.GetType.FullName.ToString & ")")
            For Each state As Interfaces.IDocState In imageTag.DocStates
                _TestPlan.Add("Assert.IsTrue(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ").MatchContent.Replace("""""""", """")=""" & (imageTag.docStates(i).MatchContent).Replace("""", "") & """)")
                _TestPlan.Add("Assert.IsTrue(typeof(" & _parentObjectName & ".docTags(" & _index.ToString & ").docStates(" & i.ToString & ")) is " & imageTag.docStates(i).GetType.FullName.ToString & ")")
                i = i + 1
            Next
            _index = _index + 1
        End Function
    End Class

    ''' <summary>
    ''' Concrete implementation of the GOF Visitor Pattern.  Extracts HTML representation
    ''' of an Object Doc Comment
    ''' </summary>
    Public Class TagToHTMLFormationVisitor
        Implements Interfaces.IDocTagVisitor

        ''' <summary>
        ''' Holds the HTML of all tags visited so far, in visit order; HTML reads it without
        ''' clearing it.
        ''' </summary>
        Private _HTML As New Text.StringBuilder

        ReadOnly Property HTML As String
            Get
                Return _HTML.ToString
            End Get
        End Property

        ''' <summary>
        ''' A fresh state visitor per tag keeps each tag's HTML separate before it is appended, so
        ''' state output never spills between tags.
        ''' </summary>
        Private Sub RenderTagHTML(docTag As Entity.DocTagEntity.DocTag)
            Dim vesitor As New StateToHTMLFormationVisitor
            ' The loop variable is typed DocStateBase, so each state in DocStates is converted to
            ' that type before Accept is called on it.
            For Each docState As Entity.DocStateBase In docTag.DocStates
                docState.Accept(vesitor)
            Next
            ' The state visitor's accumulated HTML is appended once, after all of the tag's states
            ' have been visited.
            _HTML.Append(vesitor.HTML)
        End Sub

        ''' <summary>
        ''' Every visit method here delegates to RenderTagHTML, so the concrete tag kind does not
        ''' change the output; only the tag's states decide the HTML.
        ''' </summary>
        Public Function visitContentTag(docTag As Entity.DocTagEntity.ContentTag) As Boolean Implements Interfaces.IDocTagVisitor.visitContentTag
            RenderTagHTML(docTag)
        End Function

        Public Function visitHTMLTag(docTag As Entity.DocTagEntity.HTMLTag) As Boolean Implements Interfaces.IDocTagVisitor.visitHTMLTag
            RenderTagHTML(docTag)
        End Function

        ''' <summary>
        ''' Image tags are rendered purely from their states, like every other kind.
        ''' </summary>
        Public Function visitImageListTag(imageTag As Entity.DocTagEntity.ImageTag) As Boolean Implements Interfaces.IDocTagVisitor.visitImageListTag
            RenderTagHTML(imageTag)
        End Function

        Public Function visitListItemListTag(listItemListTag As Entity.DocTagEntity.ListTagEntity.ListItemListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitListItemListTag
            RenderTagHTML(listItemListTag)
        End Function

        Public Function visitOrderedListTag(orderedListTag As Entity.DocTagEntity.ListTagEntity.OrderedListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitOrderedListTag
            RenderTagHTML(orderedListTag)
        End Function

        ''' <summary>
        ''' Tables get no extra wrapping at this level; any table markup must come from the states'
        ''' own HTML.
        ''' </summary>
        Public Function visitTableTag(htmlTag As Entity.DocTagEntity.TableTag) As Boolean Implements Interfaces.IDocTagVisitor.visitTableTag
            RenderTagHTML(htmlTag)
        End Function

        Public Function visitUnOrderedListTag(unOrderedListTag As Entity.DocTagEntity.ListTagEntity.UnOrderedListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitUnOrderedListTag
            RenderTagHTML(unOrderedListTag)
        End Function
    End Class

End Namespace
