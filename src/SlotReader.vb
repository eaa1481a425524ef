' Samples the machine position from numbered slots on each call, appends a timestamped point to
' DataArray1 only when x, y or z changed, and asks DrawBitmap to redraw.
Imports Pribevel

Module SlotReader

    Private x, y, z As Single
    Private oldx, oldy, oldz As Single
    Friend SlotX As Integer = 1
    Friend SlotY As Integer = 3
    Friend SlotZ As Integer = 5
    Friend SlotRestart As Integer = 8
    Friend FlagTrueXYZ As Boolean = True
    Friend SW1 As Stopwatch = New Stopwatch

    Friend Sub ReadSlots()

        ' RESTART SIGNAL FROM THE MACHINE: empty the history and start the time again
        If Slots.ReadSlot(SlotRestart) > 0.5 Then
            DataArray1.Clear()
            DrawBitmap.SelectedIndex = 0
            SW1.Restart()
            DrawBitmap.UpdateImage = True
        End If

        If FlagTrueXYZ Then
            ' With FlagTrueXYZ each axis is the difference of two adjacent slots, such as SlotX
            ' and SlotX + 1, which are slots 1 and 2 by default.
            x = Slots.ReadSlot(SlotX) - Slots.ReadSlot(SlotX + 1)
            y = Slots.ReadSlot(SlotY) - Slots.ReadSlot(SlotY + 1)
            z = Slots.ReadSlot(SlotZ) - Slots.ReadSlot(SlotZ + 1)
        Else
            x = Slots.ReadSlot(SlotX)
            y = Slots.ReadSlot(SlotY)
            z = Slots.ReadSlot(SlotZ)
        End If

        ' oldx, oldy and oldz are not reset on restart, so a position unchanged since before the
        ' restart is not recorded again.
        If x <> oldx Or y <> oldy Or z <> oldz Then
            oldx = x
            oldy = y
            oldz = z

            ' ADD POINT TO THE HISTORY BUFFER
            DataArray1.AddElement(x, y, z, SW1.ElapsedMilliseconds)

            DrawBitmap.UpdateImage = True
        End If

    End Sub

End Module
