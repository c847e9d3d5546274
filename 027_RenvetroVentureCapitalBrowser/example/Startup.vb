Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Loads the funders database named by the first argument, or Funders.xml beside the executable,
''' into the main form and runs it; the form and the open file stream are both disposed once the
''' form closes.
''' </summary>
Module Startup

    ''' <summary>
    ''' Usage: Renvetro.VentureCapitalBrowser.Example.exe [funders.xml]
    ''' </summary>
    <STAThread()>
    Public Sub Main(ByVal Args() As String)
        Application.EnableVisualStyles()
        Dim Database As String = If(Args.Length > 0, Args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Funders.xml"))
        Using Form As New FormMain, Stream As Stream = File.OpenRead(Database)
            Form.LoadDatabase(Stream)
            Application.Run(Form)
        End Using
    End Sub

End Module
