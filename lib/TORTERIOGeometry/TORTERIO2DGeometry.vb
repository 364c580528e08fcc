Namespace TORTERIO.TORTERIOGeometry

    ''' <summary>
    ''' Sealed and without members; no type can derive from it.
    ''' </summary>
    Public NotInheritable Class TORTERIO2DGeometry
    End Class

End Namespace
