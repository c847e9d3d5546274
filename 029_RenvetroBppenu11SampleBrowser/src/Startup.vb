' Starts the sample browser: it checks that a PDF content type is registered, applies the Office
' 2007 toolstrip renderer, obtains a product code through SerialHelper and configures a
' SampleBrowserWindow from it, then runs that window. The product code picks both the help pages
' (Premier or Standard) and the edition assembly whose embedded XML supplies the default samples.
' Declining the Acrobat prompt or cancelling serial acquisition ends Main before the browser is
' run.
Imports System.Windows.Forms
Imports Renvetro.SampleBrowser
Imports Renvetro.Editions
Imports Renvetro.WebHelp

Module Startup

    Public Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()

        ' Returning here exits Main, so the application closes without showing the browser.
        If Not CheckForAcrobat() Then
            Return
        End If

        ToolStripManager.Renderer = New Office2007Renderer.Office2007Renderer()

        Dim fSampleBrowser As New SampleBrowserWindow

        ' The list's Contains method is passed as a delegate, so SerialHelper gets a test over
        ' these four product codes together with the "bppenu11" edition id.
        Dim serialHelper = New SerialHelper(AddressOf (New System.Collections.Generic.List(Of String) From _
            {"BPSTUS11", "BPPRUS11", "BPSTAC11", "BPPRAC11"}).Contains, "bppenu11")
        If Not serialHelper.SerialExists Then
            Dim e As New System.ComponentModel.CancelEventArgs

            ' The form already exists so it can be passed here; if the handler sets Cancel, Main
            ' returns and the form is never run.
            serialHelper.OnAcquireSerialNumber(fSampleBrowser, e)
            If e.Cancel Then
                Return
            End If
        End If

        fSampleBrowser.ProductCode = serialHelper.GetProductCode
        ' Both flags read fixed positions of the code: for "BPPRAC11", Substring(2, 2) gives "PR"
        ' and Substring(4, 2) gives "AC", so both are True.
        Dim fIsPremier As Boolean = serialHelper.GetProductCode.Substring(2, 2).ToUpper() = "PR"
        Dim fIsAcademic As Boolean = serialHelper.GetProductCode.Substring(4, 2).ToUpper() = "AC"

        Dim helpWindowController As New HelpWindowController
        If fIsPremier Then
            helpWindowController.LocalUrl = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Help\Premier\help_csh.htm")
            helpWindowController.RemoteUrl = "http://help.example/bppenu11/help/Premier/help_csh.htm"
        Else
            helpWindowController.LocalUrl = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Help\Standard\help_csh.htm")
            helpWindowController.RemoteUrl = "http://help.example/bppenu11/help/Standard/help_csh.htm"
        End If

        fSampleBrowser.HelpId = "Sample_Plan_Browser"
        fSampleBrowser.HelpSystem = helpWindowController
        fSampleBrowser.EditionIds = "bppenu11"
        fSampleBrowser.SerialNumber = serialHelper.GetSerial(False)

        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(SampleModel.Samples))
        Dim assemblyName As String
        If fIsAcademic Then
            assemblyName = "Renvetro.Bppenu11.Edition.Academic"
        Else
            assemblyName = "Renvetro.Bppenu11.Edition.Commercial"
        End If
        ' Assembly.Load throws if the named edition assembly cannot be found.
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(assemblyName)

        ' The resource name must start with the assembly name, e.g.
        ' "Renvetro.Bppenu11.Edition.Academic.DefaultSamples.xml".
        Using resourceStream As System.IO.Stream = assembly.GetManifestResourceStream(assemblyName + ".DefaultSamples.xml")
            ' GetManifestResourceStream returns Nothing when no resource matches the name, and
            ' XmlReader.Create then throws.
            Using xmlReader As Xml.XmlReader = Xml.XmlReader.Create(resourceStream)
                fSampleBrowser.DefaultSamples = DirectCast(serializer.Deserialize(xmlReader), SampleModel.Samples)
            End Using
        End Using
        fSampleBrowser.ViewFormatExtension = "pdf"
        fSampleBrowser.OpenFormatExtensions = New String() {"bpdx", "bpd"}

        System.Windows.Forms.Application.Run(fSampleBrowser)
    End Sub

    Private Function CheckForAcrobat() As Boolean
        ' A missing application/pdf MIME key triggers the prompt; OK continues startup anyway,
        ' Cancel stops it.
        If My.Computer.Registry.ClassesRoot.OpenSubKey("MIME\Database\Content Type\application/pdf", False) Is Nothing Then
            If MessageBox.Show("Adobe Acrobat was not detected but is required for this feature to work properly.", "Acrobat Required", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
        End If

        Return True
    End Function

End Module
