''' <summary>
''' Adds GetOrDefault extensions to arrays and lists, returning the element at an index, or T's
''' default value (0 for Integer) when the collection is Nothing or the index is out of range.
''' </summary>
Module ModExtension

    <System.Runtime.CompilerServices.Extension()> Function GetOrDefault(Of T)(value As T(), index As Integer) As T
        If value Is Nothing Then Return Nothing

        ' An empty array has UBound -1, so every index falls through to the default.
        If index >= 0 AndAlso UBound(value) >= index Then
            Return value(index)
        End If

        Return Nothing
    End Function


    <System.Runtime.CompilerServices.Extension()> Function GetOrDefault(Of T)(value As List(Of T), index As Integer) As T
        If value Is Nothing Then Return Nothing
        If index >= 0 AndAlso value.Count - 1 >= index Then
            Return value(index)
        End If

        Return Nothing
    End Function
End Module
