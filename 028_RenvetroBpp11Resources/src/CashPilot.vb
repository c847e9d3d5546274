' Runs the plan-document cash feature: when disabled it warns and shuts down, otherwise it fills
' one reused modal window with the document, shows it, and raises Shutdown once it closes.
Imports System.Windows.Forms
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Core.Feature
Imports Renvetro.Core.HelpSystem

Public Class CashPilot : Implements IFeature

   Public Enabled As Boolean
   Public DisabledMessage As String

   Public Property HelpSystem As IHelpSystem
      Get
         ' Stored only on the window, so the setter and getter pass straight through.
         Return CashPilotWindow.HelpSystem
      End Get
      Set(ByVal value As IHelpSystem)
         CashPilotWindow.HelpSystem = value
      End Set
   End Property

   ''' <summary>
   ''' Created once with this object and reused by every Go call.
   ''' </summary>
   Private WithEvents CashPilotWindow As New CashPilotWindow()


   Public Sub Go(Document As IDocument, Parent As Object) Implements Renvetro.Core.Feature.IFeature.Go

      If Not Enabled Then
         MessageBox.Show(DisabledMessage, "Cash Pilot", MessageBoxButtons.OK, MessageBoxIcon.Warning)
         RaiseEvent Shutdown(Me, EventArgs.Empty)
         Return
      End If

      ' A Parent that is not an IWin32Window leaves Nothing, so the dialog opens without an owner.
      Dim ParentAsWin As IWin32Window = Nothing
      If TypeOf Parent Is IWin32Window Then
         ParentAsWin = CType(Parent, IWin32Window)
      End If

      With CashPilotWindow
         ' CType throws if Document does not implement IPlanDocument, so Shutdown is not raised
         ' then.
         .Init(CType(Document, IPlanDocument))
         .ShowDialog(ParentAsWin)
      End With

      RaiseEvent Shutdown(Me, EventArgs.Empty)

   End Sub


   Public Shadows Event Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Implements IFeature.Shutdown

End Class
