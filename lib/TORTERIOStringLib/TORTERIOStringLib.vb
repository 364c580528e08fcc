Namespace TORTERIO.TORTERIOStringLib

    ''' <summary>
    ''' Both classes here are sealed and empty, declaring no members.
    ''' </summary>
    Public NotInheritable Class TextHelper
    End Class

    Public NotInheritable Class TORTERIOStringLib
    End Class

End Namespace
