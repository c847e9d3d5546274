' Lists the startup choices; the later names are aliases sharing the values of New, Open and
' Samples.
Namespace Renvetro.Core

    Public Enum EnumStartupChoice
        Cancel
        [New]
        Open
        Samples
        NewDocument = [New]
        ExistingDocument = Open
        OpenDocument = Open
        SampleBrowser = Samples
        OpenSample = Samples
    End Enum

End Namespace
