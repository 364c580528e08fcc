Namespace TORTERIO.[Shared].Files

    ''' <summary>
    ''' Sealed class with no members, so no type can derive from it.
    ''' </summary>
    Public NotInheritable Class FileTools
    End Class

End Namespace
