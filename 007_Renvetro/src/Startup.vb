Imports Renvetro.Editions

Module Startup

    <STAThread()> _
    Public Sub Main(ByVal Args() As String)
        ' Visual styles have to be enabled before any control is created, so the forms get the
        ' themed look.
        System.Windows.Forms.Application.EnableVisualStyles()

        Dim Product As New Renvetro.Core.Product.Product(Renvetro.Core.Product.Product.GetResourceGroups(GetType(Startup).Assembly))
        ' The first argument is a predicate that is true only for the four listed strings, matched
        ' exactly and with case.
        Product.SerialNumber = New SerialHelper(AddressOf (New List(Of String) From {"BPSTUS11", "BPPRUS11", "BPSTAC11", "BPPRAC11"}).Contains, "bppenu11")

        Dim App As New Renvetro.Core.Windows.Application(Product)
        App.CreateDesktopPointer = Function(Application) New Renvetro.Core.Windows.Desktop.Desktop(Application)
        App.Startup(If(Args.Length > 0, Args(0), Nothing))

        ' The message loop runs only when startup produced a desktop; otherwise Main returns and
        ' the program ends.
        If App.Desktop IsNot Nothing Then System.Windows.Forms.Application.Run(CType(App.Desktop, Form))
    End Sub

End Module
