Namespace TORTERIO.TORTERIOTools

    Public NotInheritable Class TORTERIOString

        ''' <summary>Number of non-overlapping occurrences of Search in Text.</summary>
        Public Shared Function TORTERIO_CharCount(Text As String, Search As String) As Integer
            If String.IsNullOrEmpty(Text) OrElse String.IsNullOrEmpty(Search) Then Return 0
            Dim n As Integer = 0
            Dim i As Integer = Text.IndexOf(Search, StringComparison.Ordinal)
            Do While i >= 0
                n += 1
                i = Text.IndexOf(Search, i + Search.Length, StringComparison.Ordinal)
            Loop
            Return n
        End Function

        ''' <summary>Part number Index of Text split at Delimiter; negative indexes count from the end (-1 = last).
        ''' "" when there is no such part.</summary>
        Public Shared Function TORTERIO_StringPart(Text As String, Index As Integer, Delimiter As String) As String
            If String.IsNullOrEmpty(Text) Then Return ""
            Dim parts As String() = If(String.IsNullOrEmpty(Delimiter), {Text}, Text.Split({Delimiter}, StringSplitOptions.None))
            If Index < 0 Then Index += parts.Length
            If Index < 0 OrElse Index >= parts.Length Then Return ""
            Return parts(Index)
        End Function

        ''' <summary>The Index-th (0-based) text enclosed by StartDelim and EndDelim, with the delimiters when
        ''' IncludeDelimiters; Nothing when there is none (an Integer takes it as 0).</summary>
        Public Shared Function TORTERIO_StringPart2(Text As String, Index As Integer, StartDelim As String, EndDelim As String,
                                                    IncludeDelimiters As Boolean) As String
            If String.IsNullOrEmpty(Text) OrElse String.IsNullOrEmpty(StartDelim) OrElse String.IsNullOrEmpty(EndDelim) Then Return Nothing
            Dim found As New List(Of String)
            Dim s As Integer = Text.IndexOf(StartDelim, StringComparison.Ordinal)
            Do While s >= 0
                Dim e As Integer = Text.IndexOf(EndDelim, s + StartDelim.Length, StringComparison.Ordinal)
                If e < 0 Then Exit Do
                found.Add(If(IncludeDelimiters, Text.Substring(s, e + EndDelim.Length - s),
                             Text.Substring(s + StartDelim.Length, e - s - StartDelim.Length)))
                s = Text.IndexOf(StartDelim, e + EndDelim.Length, StringComparison.Ordinal)
            Loop
            If Index < 0 Then Index += found.Count
            If Index < 0 OrElse Index >= found.Count Then Return Nothing
            Return found(Index)
        End Function

    End Class

    Public NotInheritable Class TORTERIOTypeConversion
    End Class

    Public NotInheritable Class TORTERIOSpatial
    End Class

End Namespace
