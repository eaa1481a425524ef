''' <summary>
''' Links a point in the drawing to the recorded path. FindArrayIndex makes the sample nearest a
''' given position DrawBitmap's selected index, and DecodeInfoFromIndex describes the step from the
''' previous sample to the selected one as one text line. Both read DataArray1 and share
''' DrawBitmap.SelectedIndex, which must be at least 1 for any text to be produced.
''' </summary>
Module SewInfo

    ' FIND ARRAY INDEX
    '-------------------------------------------------------------------------------------------------
    Friend Sub FindArrayIndex(ByVal Xmm As Single, ByVal Ymm As Single)
        Dim dist As Double
        Dim minIndex As Integer
        Dim minDistance As Double = Double.MaxValue
        Dim OldX As Single = Single.MinValue

        For i As Integer = 0 To DataArray1.GetNumEntries - 1
            Dim DS As DataArray.DataSample = DataArray1.GetElement(i)
            ' The first sample is skipped because OldX still holds Single.MinValue, so index 0 is
            ' never picked, matching DecodeInfoFromIndex, which needs a previous sample.
            If OldX > Single.MinValue Then
                dist = Utils.Dist2D(Xmm, Ymm, DS.x, DS.y)
                If dist < minDistance Then
                    minDistance = dist
                    minIndex = i
                End If
            End If
            OldX = DS.x
        Next
        ' A sample is selected only if Utils.Dist2D puts it closer than 1 and it differs from the
        ' current one; an empty array leaves minDistance at its maximum and changes nothing.
        If minDistance < 1 AndAlso minIndex <> DrawBitmap.SelectedIndex Then
            DrawBitmap.SelectedIndex = minIndex
            DrawBitmap.UpdateImage = True
        End If
    End Sub

    ' DECODE INFO FROM INDEX
    '-------------------------------------------------------------------------------------------------
    Friend Function DecodeInfoFromIndex() As String
        Dim IsUp1 As Boolean
        Dim IsUp2 As Boolean
        Dim Angle1 As Single
        Dim Angle2 As Single

        If DrawBitmap.SelectedIndex < 1 Then Return ""

        Dim DS1 As DataArray.DataSample = DataArray1.GetElement(DrawBitmap.SelectedIndex - 1)
        Dim DS2 As DataArray.DataSample = DataArray1.GetElement(DrawBitmap.SelectedIndex)

        ' Angles
        Angle1 = 360 * (DS1.z Mod 1)
        ' The fractional part of z gives the angle: z = 3.25 leaves 0.25 of a turn, 90°; a
        ' negative z keeps its sign through Mod.
        Angle2 = 360 * (DS2.z Mod 1)

        ' Up/Down
        IsUp1 = DrawBitmap.IsNeedleUp(Angle1)
        IsUp2 = DrawBitmap.IsNeedleUp(Angle2)

        ' Time values
        Dim DeltaT As Long = DS2.t - DS1.t
        Dim TimeMs As Long = DS2.t

        ' Distances
        Dim DeltaDist As Double = Math.Sqrt((DS2.x - DS1.x) ^ 2 + (DS2.y - DS1.y) ^ 2)

        '--------------------------------------------------------------------
        ' Format strings for positions and for distances
        '--------------------------------------------------------------------
        Dim Info As String

        ' Angles
        Info = " Angles = "
        ' Each field is padded to a fixed width so the values stay in the same columns as they
        ' change.
        Info += (Angle1.ToString("0", GCI) + "°").PadRight(5)
        Info += (Angle2.ToString("0", GCI) + "°").PadRight(5)
        Info += (" Pitch = " + DeltaDist.ToString("0", GCI) + " mm").PadRight(15)

        ' Time difference
        Info += (" DeltaTime = " + DeltaT.ToString("0", GCI) + " ms").PadRight(19)

        ' Time
        Info += (" Time = " + TimeMs.ToString("0", GCI) + " ms").PadRight(16)

        ' Index
        Info += " Index = " + DrawBitmap.SelectedIndex.ToString("0", GCI)
        Return Info
    End Function

End Module
