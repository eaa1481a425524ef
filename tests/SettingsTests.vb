<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTests

    <Fact>
    Public Sub SaveThenLoadBringsTheSettingsBack()
        ' Shares Form1's default instance and the DrawBitmap fields with the other test classes;
        ' the assembly attribute keeps the tests from running in parallel.
        Dim f As Form1 = My.MyProject.Forms.Form1
        Dim ini As String = Path.GetTempFileName()
        f.txt_SlotX.NumericValueInteger = 7
        ' Written with a comma; NumericValue must read it as 0.4 after the round trip.
        f.txt_WireDiam.Text = "0,4"
        f.chk_TrueXYZ.Checked = False
        f.GroupBox2.Height = 123
        DrawBitmap.StartX = 12.5
        Save_INI(ini)

        ' Each value is changed so that only Load_INI can bring it back.
        f.txt_SlotX.NumericValueInteger = 1
        f.txt_WireDiam.NumericValue = 1
        f.chk_TrueXYZ.Checked = True
        f.GroupBox2.Height = 50
        DrawBitmap.StartX = 0
        Load_INI(ini)

        Assert.Equal(7, f.txt_SlotX.NumericValueInteger)
        Assert.Equal(0.4, f.txt_WireDiam.NumericValue, 6)
        Assert.False(f.chk_TrueXYZ.Checked)
        Assert.Equal(123, f.GroupBox2.Height)
        Assert.Equal(12.5F, DrawBitmap.StartX)
        Assert.DoesNotContain("Form1_", File.ReadAllText(ini))
        File.Delete(ini)
    End Sub

End Class
