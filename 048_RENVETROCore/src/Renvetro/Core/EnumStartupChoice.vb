Namespace Renvetro.Core

    Public Enum EnumStartupChoice
        ''' <summary>
        ''' As the first member it is 0, the default for an unset choice.
        ''' </summary>
        Cancel
        [New]
        Open
        Samples
    End Enum

End Namespace
