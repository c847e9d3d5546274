Imports Renvetro.Data
Imports Renvetro.Document
Imports Renvetro.Views

Public Class SimpleOutline
    Inherits Renvetro.GUI.VistaTreeview

    Public Event BeforeAdd(ByVal sender As Object, ByVal e As Renvetro.Data.OutlineFactoryEventArgs)
    Public Event AfterAdd(ByVal sender As Object, ByVal e As Renvetro.Data.OutlineFactoryEventArgs)

    '-------------------------------------------------
    'Egenskap betr persistence (XML)
    '-------------------------------------------------
    Private WithEvents _OutlineNodes As IOutlineNodeCollection

    Public ReadOnly Property OutlineNodes() As IOutlineNodeCollection
        Get
            Return Me._OutlineNodes
        End Get
    End Property

    '-------------------------------------------------
    'Använd persistent egenskap för att bygga
    'träddata (träd, ikoner)
    '-------------------------------------------------
    Public Sub Init( _
        ByVal ContentModel As ContentModel, _
        ByVal OutlineNodes As IOutlineNodeCollection)

        Dim factory As New Renvetro.Data.OutlineFactoryTreeview2(Of Renvetro.Data.OutlineTreeNode)(ContentModel, OutlineNodes, Me.Nodes)

        '=========================================================
        'Om flickering - Renvetro.GUI.VistaTreeview skall klara av detta
        '=========================================================
        Me.BeginUpdate()
        Me.SelectedNode = Nothing
        Me.Nodes.Clear()
        '=========================================================

        If Me.ImageList IsNot Nothing Then
            ' Only with an ImageList is the handler attached, so BeforeAdd and AfterAdd are raised
            ' only when an ImageList is set.
            AddHandler factory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        End If
        factory.UseOutlineNumbering = True

        ' The WithEvents handlers for BeginUpdate and EndUpdate attach only on this assignment, so
        ' update events raised while the collection is being built are not handled here.
        Me._OutlineNodes = factory.CreateNodeCollection

        ' Same ImageList test as above, so the handler is removed only if it was added.
        If Me.ImageList IsNot Nothing Then
            RemoveHandler factory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        End If
        ' Disposed only after the handler is removed.
        factory.Dispose()

        '=========================================================
        'Om flickering - Renvetro.GUI.VistaTreeview skall klara av detta
        '=========================================================
        Me.ExpandAll()
        ' Comes after ExpandAll, so the expanded tree is drawn once and not node by node.
        Me.EndUpdate()
        '=========================================================

    End Sub

    '-------------------------------------------------
    'Används av factory - objektet för att anropa
    'vid byggandet av tree/outline - strutkuren
    '-------------------------------------------------
    Private Sub OutlineNodes_BeginUpdate(ByVal sender As Object) Handles _OutlineNodes.BeginUpdate
        ' Each BeginUpdate raised by the collection needs a matching EndUpdate, or drawing stays
        ' paused.
        Me.BeginUpdate()
    End Sub

    '-------------------------------------------------
    'Används av factory - objektet för att anropa
    'vid byggandet av tree/outline - strutkuren
    '-------------------------------------------------
    Private Sub OutlineNodes_EndUpdate(ByVal sender As Object) Handles _OutlineNodes.EndUpdate
        Me.EndUpdate()
    End Sub

    '-------------------------------------------------
    'Bygg en kollektion av noder
    '-------------------------------------------------
    Public Sub Init( _
        ByVal ContentModel As ContentModel, _
        ByVal OutlineId As String)

        Me.Init(ContentModel, ContentModel.OutlineGroups(OutlineId))

    End Sub

    Protected Sub NotifyOutlineFactoryEvent( _
        ByVal sender As Object, _
        ByVal e As Renvetro.Data.OutlineFactoryEventArgs)

        Dim id As String

        'CreateTreeNode skickar alla meddelanden
        With e

            ' Any action other than Add and Fill is ignored.
            Select Case .Action

                Case OutlineFactoryAction.BeforeNodeAdded
                    ' Raised before the node gets its icon.
                    RaiseEvent BeforeAdd(Me, e)

                Case OutlineFactoryAction.AfterNodeAdded

                    'NB att fackan (Fact) i detta fall inte används!

                    'Vi sätter ikonen
                    'Ikonen har samma ID som datagruppen
                    With CType(.Node, System.Windows.Forms.TreeNode)
                        ' The icon key is the data group ID, so the ImageList keys must match the
                        ' group IDs.
                        id = e.Node.DataGroup.ID
                        .ImageKey = id
                        .SelectedImageKey = id
                    End With

                    'Det händer något efter att vi satt ikonen
                    RaiseEvent AfterAdd(Me, e)

            End Select

        End With

    End Sub

End Class
