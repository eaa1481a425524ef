' STAND-IN for the Pribevel hardware layer's slots, not the real library. Slot n reads as the
' 4-byte little-endian float at byte 4n of the file Pribevel_Slots in the temp folder; no file,
' or a slot past its end, reads 0. Whatever writes that file plays the hardware.
Imports System.IO

Public Module Slots

    Public Function ReadSlot(ByVal Slot As Integer) As Single
        Dim b() As Byte
        Try
            b = File.ReadAllBytes(Path.Combine(Path.GetTempPath(), "Pribevel_Slots"))
        Catch ex As IOException
            Return 0
        End Try
        If Slot < 0 OrElse 4 * Slot + 4 > b.Length Then Return 0
        Return BitConverter.ToSingle(b, 4 * Slot)
    End Function

End Module
