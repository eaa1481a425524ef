''' <summary>
''' Checks the drawing and selection code on a fixed view that SetView builds: a 200 by 200
''' PictureBox, 4 pixels per mm, origin at (0, 0) and no samples, so millimetre m falls on pixel 4m.
''' Expected colours are read from known pixels of the bitmap Draw leaves in PictureBox1.
''' </summary>
Public Class ViewTests

    Private f As Form1 = My.MyProject.Forms.Form1

    Private Sub SetView()
        f.PictureBox1.Size = New Size(200, 200)
        DrawBitmap.PixelPerMM = 4 : DrawBitmap.StartX = 0 : DrawBitmap.StartY = 0 : DrawBitmap.SelectedIndex = 0
        DataArray1.Clear()
    End Sub

    <Fact>
    Public Sub DrawPutsHolesThreadSelectionAreaAndScaleAtTheirPixels()
        SetView()
        f.txt_NeedleDiam.Text = "2" : f.txt_WireDiam.Text = "1" : f.chk_ScaleText.Checked = True
        f.txt_SewingAreaMinX.Text = "0" : f.txt_SewingAreaMaxX.Text = "40"
        f.txt_SewingAreaMinY.Text = "0" : f.txt_SewingAreaMaxY.Text = "40"
        DataArray1.AddElement(5, 5, 0, 0)
        DataArray1.AddElement(10, 10, 0.5, 10)   ' needle goes down: stitch at pixel (40, 40)
        DataArray1.AddElement(15, 10, 1, 20)
        DataArray1.AddElement(20, 10, -0.5, 30)  ' down again: stitch at pixel (80, 40)
        DrawBitmap.SelectedIndex = 2
        DrawBitmap.Draw()

        Dim bmp As Bitmap = f.PictureBox1.Image
        Dim ColorAt = Function(x As Integer, y As Integer) bmp.GetPixel(x, y).ToArgb
        Assert.Equal(Color.Black.ToArgb, ColorAt(40, 40))
        ' The second hole is 2 mm = 8 pixels wide around (80, 40), so pixel 83 lies inside it.
        Assert.Equal(Color.Black.ToArgb, ColorAt(83, 40))
        Assert.Equal(Color.White.ToArgb, ColorAt(40, 46))
        ' The thread pen is 1 mm = 4 pixels wide along y = 40, so it covers y = 41 between the
        ' holes.
        Assert.Equal(Color.Blue.ToArgb, ColorAt(60, 41))
        Assert.Equal(Color.White.ToArgb, ColorAt(70, 44))
        ' Sample 2 at (15, 10) mm is pixel (60, 40); the red circle of radius 6 passes through
        ' (60, 34).
        Assert.Equal(Color.Red.ToArgb, ColorAt(60, 34))
        Assert.Equal(Color.Green.ToArgb, ColorAt(160, 100))
        Assert.Contains(Enumerable.Range(41, 15), Function(x) bmp.GetPixel(x, 6).R < 128)
    End Sub

    <Fact>
    Public Sub NeedleIsUpInTheHalfTurnAroundZero()
        Assert.True(DrawBitmap.IsNeedleUp(10))
        Assert.True(DrawBitmap.IsNeedleUp(350))
        Assert.False(DrawBitmap.IsNeedleUp(170))
        Assert.False(DrawBitmap.IsNeedleUp(190))
        ' -0.95 Mod 1 keeps the sign, giving -342 degrees, whose cosine equals that of 18 degrees,
        ' so the needle is up; -0.5 gives -180 degrees, so it is down.
        Assert.True(DrawBitmap.IsNeedleUp(360 * (-0.95F Mod 1)))
        Assert.False(DrawBitmap.IsNeedleUp(360 * (-0.5F Mod 1)))
    End Sub

    <Fact>
    Public Sub ZoomKeepsTheMillimetreUnderThePointer()
        SetView()
        ' Before zooming, pixel (100, 50) is (25, 12.5) mm; after it, 4 * 1.2 = 4.8 pixels per mm,
        ' and the same pixel must still map to the same millimetres.
        DrawBitmap.Zoom(100, 50, 120)
        Assert.Equal(4.8F, DrawBitmap.PixelPerMM, 4)
        Assert.Equal(25.0F, DrawBitmap.StartX + 100 / DrawBitmap.PixelPerMM, 4)
        Assert.Equal(12.5F, DrawBitmap.StartY + 50 / DrawBitmap.PixelPerMM, 4)
    End Sub

    <Fact>
    Public Sub NearestSampleWithinOneMillimetreIsSelectedAndDescribed()
        SetView()
        DataArray1.AddElement(0, 0, 0, 0)
        DataArray1.AddElement(3, 4, 0, 10)
        DataArray1.AddElement(6, 8, 0.5, 40)
        ' (6.5, 8.5) is about 0.71 mm from sample 2; the later point (30, 30) is near none and
        ' leaves the selection as it was.
        FindArrayIndex(6.5, 8.5)
        Assert.Equal(2, DrawBitmap.SelectedIndex)
        FindArrayIndex(30, 30)
        Assert.Equal(2, DrawBitmap.SelectedIndex)
        Dim info As String = DecodeInfoFromIndex()
        ' 5 mm is the distance from sample 1 at (3, 4) to sample 2 at (6, 8), and 30 ms is 40 -
        ' 10.
        Assert.Contains("Pitch = 5 mm", info)
        Assert.Contains("DeltaTime = 30 ms", info)
        Assert.EndsWith("Index = 2", info)
    End Sub

    <Fact>
    Public Sub SaveImageWritesTheChosenExtensionInItsFormat()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Using bmp As New Bitmap(20, 10)
            SaveImage(bmp, Path.Combine(dir, "a.bmp"), "PNG", 90)
            SaveImage(bmp, Path.Combine(dir, "a.bmp"), "jpg", 90)
            Dim cwd As String = Directory.GetCurrentDirectory()
            Directory.SetCurrentDirectory(dir)
            SaveImage(bmp, "b.bmp", "png", 90)
            Directory.SetCurrentDirectory(cwd)
        End Using
        Assert.Equal({&H89, &H50, &H4E, &H47}, File.ReadAllBytes(Path.Combine(dir, "a.png")).Take(4).Select(Function(b) CInt(b)))
        Assert.Equal({&HFF, &HD8}, File.ReadAllBytes(Path.Combine(dir, "a.jpg")).Take(2).Select(Function(b) CInt(b)))
        Assert.True(File.Exists(Path.Combine(dir, "b.png")))
        Directory.Delete(dir, True)
    End Sub

End Class
