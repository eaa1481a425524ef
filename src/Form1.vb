''' <summary>
''' Main window: loading puts the invariant culture in GCI, restores the saved settings, copies the
''' slot settings once and starts SW1 and Timer1; closing saves the settings. Each Timer1 tick calls
''' ReadSlots, then, only while UpdateImage is set, redraws through Draw and refreshes lbl_Info.
''' Parameter edits, resizing, wheel zoom and left-drag panning just set that flag, so several
''' changes between ticks cost one redraw. Moving the pointer with no button pressed converts its
''' pixel position to millimetres for FindArrayIndex. The save button writes PictureBox1's current
''' image in the format named by the chosen extension.
''' </summary>
Public Class Form1

    Private MouseStart As Point

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        GCI = Globalization.CultureInfo.InvariantCulture
        Text = AppTitleAndVersion()
        Load_INI()
        ' SlotParams_Changed ignores events until this is True, so the direct call on the next
        ' line is what copies the slot values Load_INI put into the controls.
        EventsAreEnabled = True
        SlotParams_Changed(Nothing, Nothing)
        SW1.Start()
        Timer1.Start()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Save_INI()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ReadSlots()
        If DrawBitmap.UpdateImage Then
            DrawBitmap.Draw()
            lbl_Info.Text = DecodeInfoFromIndex()
        End If
    End Sub

    ' PARAMETERS
    '-------------------------------------------------------------------------------------------------
    Private Sub SlotParams_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _
            txt_SlotX.TextChanged, txt_SlotY.TextChanged, txt_SlotZ.TextChanged, txt_SlotRestart.TextChanged, chk_TrueXYZ.CheckedChanged
        If Not EventsAreEnabled Then Exit Sub
        SlotX = txt_SlotX.NumericValueInteger
        SlotY = txt_SlotY.NumericValueInteger
        SlotZ = txt_SlotZ.NumericValueInteger
        SlotRestart = txt_SlotRestart.NumericValueInteger
        FlagTrueXYZ = chk_TrueXYZ.Checked
    End Sub

    Private Sub DrawParams_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _
            txt_WireDiam.TextChanged, txt_NeedleDiam.TextChanged, txt_SewingAreaMinX.TextChanged, txt_SewingAreaMaxX.TextChanged,
            txt_SewingAreaMinY.TextChanged, txt_SewingAreaMaxY.TextChanged, chk_ScaleText.CheckedChanged, PictureBox1.Resize
        DrawBitmap.UpdateImage = True
    End Sub

    ' ZOOM, PAN AND INSPECT
    '-------------------------------------------------------------------------------------------------
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseWheel
        DrawBitmap.Zoom(e.X, e.Y, e.Delta)
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Focus()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        MouseStart = e.Location
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Dragging 20 pixels right at 4 pixels per mm lowers StartX by 5 mm, so the drawing
            ' moves with the pointer; resetting MouseStart below makes each event apply only its
            ' own step.
            StartX -= (e.X - MouseStart.X) / PixelPerMM
            StartY -= (e.Y - MouseStart.Y) / PixelPerMM
            MouseStart = e.Location
            DrawBitmap.UpdateImage = True
        ElseIf e.Button = MouseButtons.None Then
            FindArrayIndex(StartX + e.X / PixelPerMM, StartY + e.Y / PixelPerMM)
        End If
    End Sub

    ' SAVE IMAGE
    '-------------------------------------------------------------------------------------------------
    Private Sub btn_SaveImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_SaveImage.Click
        Using dlg As New SaveFileDialog
            dlg.Filter = "PNG|*.png|JPG|*.jpg|BMP|*.bmp|GIF|*.gif|TIFF|*.tiff"
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                SaveImage(PictureBox1.Image, dlg.FileName, IO.Path.GetExtension(dlg.FileName).TrimStart("."c), 90)
            End If
        End Using
    End Sub

End Class
