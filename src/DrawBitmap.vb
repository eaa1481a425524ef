Module DrawBitmap

    ' A point at (Xmm, Ymm) sits at pixel ((Xmm - StartX) * PixelPerMM, (Ymm - StartY) * PixelPerMM).
    Friend PixelPerMM As Single = 4
    Friend StartX As Single
    Friend StartY As Single
    Friend UpdateImage As Boolean = True
    Friend SelectedIndex As Integer

    ' The needle is up in the half turn around 0 degrees.
    Friend Function IsNeedleUp(ByVal Angle As Single) As Boolean
        Return Math.Cos(Angle * Math.PI / 180) > 0
    End Function

    ' ZOOM by 1.2 around pixel (X, Y): the millimetre under it stays in place.
    Friend Sub Zoom(ByVal X As Integer, ByVal Y As Integer, ByVal Delta As Integer)
        Dim Xmm As Single = StartX + X / PixelPerMM
        Dim Ymm As Single = StartY + Y / PixelPerMM
        If Delta > 0 Then PixelPerMM *= 1.2F Else PixelPerMM /= 1.2F
        StartX = Xmm - X / PixelPerMM
        StartY = Ymm - Y / PixelPerMM
        UpdateImage = True
    End Sub

    Private Function ToPixel(ByVal Xmm As Single, ByVal Ymm As Single) As PointF
        Return New PointF((Xmm - StartX) * PixelPerMM, (Ymm - StartY) * PixelPerMM)
    End Function

    ' DRAW PictureBox1's IMAGE
    '-------------------------------------------------------------------------------------------------
    Friend Sub Draw()
        UpdateImage = False
        Dim pb As PictureBox = Form1.PictureBox1
        Dim bmp As New Bitmap(Math.Max(1, pb.ClientSize.Width), Math.Max(1, pb.ClientSize.Height))

        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)

            ' Sewing area
            Dim p1 As PointF = ToPixel(Form1.txt_SewingAreaMinX.NumericValue, Form1.txt_SewingAreaMinY.NumericValue)
            Dim p2 As PointF = ToPixel(Form1.txt_SewingAreaMaxX.NumericValue, Form1.txt_SewingAreaMaxY.NumericValue)
            g.DrawRectangle(Pens.Green, p1.X, p1.Y, p2.X - p1.X, p2.Y - p1.Y)

            ' Path through all samples; a stitch wherever the needle goes down
            Dim n As Integer = DataArray1.GetNumEntries
            Dim Path(n - 1) As PointF
            Dim Stitches As New List(Of PointF)
            Dim OldUp As Boolean
            For i As Integer = 0 To n - 1
                Dim DS As DataArray.DataSample = DataArray1.GetElement(i)
                Path(i) = ToPixel(DS.x, DS.y)
                Dim Up As Boolean = IsNeedleUp(360 * (DS.z Mod 1))
                If i > 0 AndAlso OldUp AndAlso Not Up Then Stitches.Add(Path(i))
                OldUp = Up
            Next
            If n > 1 Then g.DrawLines(Pens.Gray, Path)

            ' Thread from stitch to stitch, then the needle holes
            Using Thread As New Pen(Color.Blue, CSng(Form1.txt_WireDiam.NumericValue * PixelPerMM))
                If Stitches.Count > 1 Then g.DrawLines(Thread, Stitches.ToArray)
            End Using
            Dim d As Single = CSng(Form1.txt_NeedleDiam.NumericValue * PixelPerMM)
            For Each p As PointF In Stitches
                g.FillEllipse(Brushes.Black, p.X - d / 2, p.Y - d / 2, d, d)
            Next

            ' Selected sample
            If SelectedIndex > 0 AndAlso SelectedIndex < n Then
                g.DrawEllipse(Pens.Red, Path(SelectedIndex).X - 6, Path(SelectedIndex).Y - 6, 12, 12)
            End If

            ' Millimetres every 10 mm along the top and left edges
            If Form1.chk_ScaleText.Checked Then
                For mm As Integer = CInt(Math.Ceiling(StartX / 10)) * 10 To CInt(StartX + bmp.Width / PixelPerMM) Step 10
                    g.DrawString(mm.ToString(GCI), Form1.Font, Brushes.Black, (mm - StartX) * PixelPerMM, 0)
                Next
                For mm As Integer = CInt(Math.Ceiling(StartY / 10)) * 10 To CInt(StartY + bmp.Height / PixelPerMM) Step 10
                    g.DrawString(mm.ToString(GCI), Form1.Font, Brushes.Black, 0, (mm - StartY) * PixelPerMM)
                Next
            End If
        End Using

        Dim OldImage As Image = pb.Image
        pb.Image = bmp
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub

End Module
