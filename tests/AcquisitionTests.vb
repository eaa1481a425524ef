''' <summary>
''' Drives ReadSlots through the temp slot file that ReadSlot reads, with slot numbers entered in
''' Form1's controls. The test expects a repeated reading to be stored once. With chk_TrueXYZ
''' checked, each axis is its slot minus the next one (slot 1 = 12.5 minus slot 2 = 2 gives x =
''' 10.5); unchecked, it is the raw slot. A restart slot of 1 empties the history and resets
''' SelectedIndex to 0.
''' </summary>
Public Class AcquisitionTests

    ' Plays the hardware: writes the stand-in's slot file, slot n at byte 4n.
    Private Sub SetSlots(ParamArray values() As Single)
        Dim b As New List(Of Byte)
        For Each v As Single In values
            b.AddRange(BitConverter.GetBytes(v))
        Next
        File.WriteAllBytes(Path.Combine(Path.GetTempPath(), "Pribevel_Slots"), b.ToArray)
    End Sub

    <Fact>
    Public Sub ReadSlotsStoresChangedReadingsAndRestartEmptiesTheHistory()
        ' The slot settings reach SlotReader through Form1's controls.
        Dim f As Form1 = My.MyProject.Forms.Form1
        SlotX = 0 : FlagTrueXYZ = False
        EventsAreEnabled = True
        f.chk_TrueXYZ.Checked = True
        f.txt_SlotY.Text = "3" : f.txt_SlotZ.Text = "5" : f.txt_SlotRestart.Text = "8"
        ' Blanking first forces TextChanged to fire even if the box already held "1".
        f.txt_SlotX.Text = "" : f.txt_SlotX.Text = "1"
        DataArray1.Clear()
        SetSlots(0, 12.5, 2, 4, 1, 0.75, 0.25, 0, 0)
        ReadSlots()
        ReadSlots()
        Assert.Equal(1, DataArray1.GetNumEntries)
        Dim DS As DataArray.DataSample = DataArray1.GetElement(0)
        Assert.Equal({10.5F, 3.0F, 0.5F}, {DS.x, DS.y, DS.z})

        f.chk_TrueXYZ.Checked = False
        ReadSlots()
        DS = DataArray1.GetElement(1)
        Assert.Equal({12.5F, 4.0F, 0.75F}, {DS.x, DS.y, DS.z})

        DrawBitmap.SelectedIndex = 1
        SetSlots(0, 12.5, 2, 4, 1, 0.75, 0.25, 0, 1)
        ReadSlots()
        Assert.Equal(0, DataArray1.GetNumEntries)
        Assert.Equal(0, DrawBitmap.SelectedIndex)
        File.Delete(Path.Combine(Path.GetTempPath(), "Pribevel_Slots"))
    End Sub

End Class
