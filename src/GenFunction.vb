Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' Declares no members, so it holds neither state nor behaviour.
    ''' </summary>
    Public Class GenFunction
    End Class

End Namespace
