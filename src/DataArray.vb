' The history of the readings: every changed sample with its time in milliseconds.
Friend Class DataArray

    ''' <summary>
    ''' One reading: the three axis values and t, the time in milliseconds.
    ''' </summary>
    Friend Structure DataSample
        Friend x, y, z As Single
        Friend t As Long
    End Structure

    ''' <summary>
    ''' Kept in insertion order, so index i is the i-th added sample; Draw and SelectedIndex rely on
    ''' that order.
    ''' </summary>
    Private Samples As New List(Of DataSample)

    Friend Sub AddElement(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal t As Long)
        Samples.Add(New DataSample With {.x = x, .y = y, .z = z, .t = t})
    End Sub

    Friend Function GetElement(ByVal i As Integer) As DataSample
        Return Samples(i)
    End Function

    Friend Function GetNumEntries() As Integer
        Return Samples.Count
    End Function

    Friend Sub Clear()
        Samples.Clear()
    End Sub

End Class

Module DataArrays
    Friend DataArray1 As New DataArray
End Module
