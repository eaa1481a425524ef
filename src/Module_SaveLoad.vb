' Stores the main window geometry and the sewing, vectorization and slot settings in a plain "name
' = value" text file, keeps a form inside the visible desktop, builds the title version text and
' writes images to disk. Save_INI writes lines through TabString, and Load_INI splits them with
' ExtractParamName and dispatches on the name, so every key must be spelled the same in both. Only
' the default file beside the executable carries Form1 geometry, and Load_INI always ends by
' clamping Form1 with LimitFormPosition. Numbers are written with GCI and read back with Val after
' commas become periods.
Imports System.IO

Module Module_SaveLoad

    '===========================================================================
    '
    '  FORMAT VERSION
    '
    '===========================================================================
    Friend Function AppTitleAndVersion(Optional ByVal RemovePribevelPrefix As Boolean = False) As String
        ' Underscores in the executable name become spaces, and with RemovePribevelPrefix the
        ' "Pribevel " prefix, with its trailing space, is also dropped. For example "Pribevel_Tool"
        ' gives "Tool - V1.2".
        Dim s As String = System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        Dim t As String = Replace(s, "_", " ")
        If RemovePribevelPrefix Then
            t = Replace(t, "Pribevel ", "")
        End If
        Return t + " - V" + GetVersionString()
    End Function

    Friend Function GetVersionString() As String
        Dim s() As String
        s = Split(My.Application.Info.Version.ToString, ".")
        Dim v As String = s(0) + "." + s(1)
        If s(2) <> "0" Then
            v += "." + s(2)
            If s(3) <> "0" Then
                v += "." + s(3)
            End If
        End If
        Return v
    End Function
    '===========================================================================



    '===========================================================================
    '  LIMIT FORM POSITION AND SIZE inside the Visible area
    '===========================================================================
    Private SB As Rectangle
    ''' <summary>
    ''' A minimized or maximized form is left untouched. The desktop bounds must be gathered first
    ''' because EnsureFormVisible clamps against SB.
    ''' </summary>
    Friend Sub LimitFormPosition(ByVal f As Form)
        If f.WindowState <> FormWindowState.Normal Then Exit Sub
        GetMaxScreenBounds()
        EnsureFormVisible(f)
    End Sub
    ''' <summary>
    ''' SB becomes the union of the working areas of all screens, one rectangle spanning the desktop
    ''' without taskbars. It is never cleared, so each call can only widen it.
    ''' </summary>
    Private Sub GetMaxScreenBounds()
        ' per memorizzare la più grande area visibile trovata
        For Each scr As Screen In Screen.AllScreens
            SB = Rectangle.Union(SB, scr.WorkingArea)
        Next
    End Sub
    Private Sub EnsureFormVisible(ByVal frm As Form)
        ' Limit form size
        With frm
            ' Size is clamped before position because the left limit below depends on the final
            ' width; the form ends up at most desktop-sized and at least 32 by 24.
            .Width = Math.Min(.Width, SB.Width)
            .Height = Math.Min(.Height, SB.Height)
            .Width = Math.Max(.Width, 32)
            .Height = Math.Max(.Height, 24)
            ' Part of the form stays reachable: its left edge at least 50 pixels inside the right
            ' side, its top at least 100 above the bottom, at least 100 pixels of its width inside
            ' the left side, and its top at most 10 above the desktop. With a 1920-wide desktop
            ' starting at 0 and a form at Left 1900, Left becomes 1870.
            .Left = Math.Min(.Left, SB.Right - 50)
            .Top = Math.Min(.Top, SB.Bottom - 100)
            .Left = Math.Max(.Left, SB.Left + 100 - .Width)
            .Top = Math.Max(.Top, SB.Top - 10)
        End With
    End Sub
    ''' <summary>
    ''' RestoreBounds gives the normal-state size and place of a minimized or maximized form, so
    ''' that is what gets saved.
    ''' </summary>
    Friend Function GetFormRectangle(ByVal frm As Form) As Rectangle
        If frm.WindowState = FormWindowState.Normal Then
            Return frm.Bounds
        Else
            Return frm.RestoreBounds
        End If
    End Function
    '===========================================================================

    '===========================================================================
    '  INI - SAVE and LOAD
    '===========================================================================
    Friend EventsAreEnabled As Boolean
    ''' <summary>
    ''' Format provider for numbers written to the settings file and to the info text; reading
    ''' relies on Val instead.
    ''' </summary>
    Friend GCI As System.Globalization.CultureInfo

    '--------------------------------------------------------------------------------
    ' TABSTRING
    '--------------------------------------------------------------------------------
    Private Function TabString(ByVal Name As String, _
                               Optional ByVal Value As Double = Double.NaN, _
                               Optional ByVal fmt As String = "") As String

        ' Values start in a common column: "StartX" has 6 characters and gets 16 spaces after "=",
        ' and names of 22 characters or more get none. A NaN value, the default, returns the bare
        ' name without "=", which Save_INI uses for blank and heading lines.
        Dim S As Integer = Math.Max(0, 22 - Name.Length)
        If Double.IsNaN(Value) Then Return Name
        Return Name + "=" + StrDup(S, " ") + Value.ToString(fmt, GCI)
    End Function
    Private Function TabString(ByVal Name As String, _
                               ByVal Value As Boolean) As String

        ' Writes "True" or "False", the exact text Load_INI compares against.
        Dim S As Integer = Math.Max(0, 22 - Name.Length)
        Return Name + "=" + StrDup(S, " ") + Value.ToString()
    End Function
    Private Function TabString(ByVal Name As String, _
                               ByVal Value As String) As String

        Dim S As Integer = Math.Max(0, 22 - Name.Length)
        Return Name + "=" + StrDup(S, " ") + Value
    End Function

    '--------------------------------------------------------------------------------
    ' VAL
    '--------------------------------------------------------------------------------
    Private Function Val_Single(ByVal l As String) As Single
        ' Val reads only a period as decimal separator and stops at the first character it cannot
        ' read, so "1,5" becomes "1.5" first; text with no leading number gives 0.
        Return CSng(Val(l.Replace(",", ".")))
    End Function
    Private Function Val_Double(ByVal l As String) As Double
        Return Val(l.Replace(",", "."))
    End Function
    Private Function Val_Int(ByVal l As String) As Integer
        ' Commas are not replaced here, so "1,5" reads as 1; CInt rounds any fraction.
        Return CInt(Val(l))
    End Function

    '--------------------------------------------------------------------------------
    ' EXTRACT PARAM NAME
    '--------------------------------------------------------------------------------
    Private Function ExtractParamName(ByRef s As String) As String
        ' Splits at the first "=": the trimmed name is returned and s, passed ByRef, keeps the
        ' trimmed value, so "StartX=   12.5" returns "StartX" and leaves "12.5". Without "=" the
        ' whole line is the name and s becomes empty; a line of "=" gives an empty name.
        Dim S2 As String = ""
        Dim p As Integer = InStr(s, "=")

        If p > 0 Then
            S2 = Trim(Left(s, p - 1))
            s = Trim(Mid(s, p + 1))
        Else
            S2 = Trim(s)
            s = ""
        End If

        Return S2
    End Function

    '--------------------------------------------------------------------------------
    ' ASSEMBLY NAME (Without path and extension)
    '--------------------------------------------------------------------------------
    Private Function AssemblyName() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
    End Function

    '--------------------------------------------------------------------------------
    ' INI - SAVE
    '--------------------------------------------------------------------------------
    Friend Sub Save_INI(Optional ByVal iniFileName As String = "")
        ' With no name the default file beside the executable is written, including window
        ' geometry and headings; an explicit name gets only the settings below, which Load_INI
        ' applies from any file.
        Dim SaveUserParams As Boolean = False
        If iniFileName = "" Then
            iniFileName = Application.StartupPath + "\" + AssemblyName() + "_INI.txt"
            SaveUserParams = True
        End If

        Dim f As System.IO.StreamWriter = Nothing

        Try
            ' CreateText overwrites an existing file. Any error while opening or writing is
            ' swallowed, leaving the file partial or absent without notice.
            f = System.IO.File.CreateText(iniFileName)
            If SaveUserParams Then

                ' SAVE PARAMS
                f.WriteLine("")
                f.WriteLine("===========================================")
                f.WriteLine(" Program Params")
                f.WriteLine("===========================================")
                Dim r As Rectangle

                ' FORM1
                r = GetFormRectangle(Form1)
                f.WriteLine(TabString("Form1_Top", r.Top))
                f.WriteLine(TabString("Form1_Left", r.Left))
                f.WriteLine(TabString("Form1_Width", r.Width))
                f.WriteLine(TabString("Form1_Height", r.Height))
                f.WriteLine(TabString("Form1_WindowState", CInt(Form1.WindowState)))

                f.WriteLine(TabString(""))
                f.WriteLine("===========================================")
                f.WriteLine(TabString(" Vectorization and GCode"))
                f.WriteLine("===========================================")
            End If
            f.WriteLine(TabString("GroupBox1_Height", Form1.GroupBox1.Height))
            f.WriteLine(TabString("GroupBox2_Height", Form1.GroupBox2.Height))
            f.WriteLine(TabString("GroupBox3_Height", Form1.GroupBox3.Height))
            f.WriteLine(TabString("PixelPerMM", DrawBitmap.PixelPerMM))
            f.WriteLine(TabString("StartX", DrawBitmap.StartX))
            f.WriteLine(TabString("StartY", DrawBitmap.StartY))
            f.WriteLine(TabString("WireDiam", Form1.txt_WireDiam.NumericValue))
            f.WriteLine(TabString("NeedleDiam", Form1.txt_NeedleDiam.NumericValue))
            f.WriteLine(TabString("SewingAreaMaxY", Form1.txt_SewingAreaMaxY.NumericValueInteger))
            f.WriteLine(TabString("SewingAreaMinY", Form1.txt_SewingAreaMinY.NumericValueInteger))
            f.WriteLine(TabString("SewingAreaMaxX", Form1.txt_SewingAreaMaxX.NumericValueInteger))
            f.WriteLine(TabString("SewingAreaMinX", Form1.txt_SewingAreaMinX.NumericValueInteger))
            f.WriteLine(TabString("ScaleText", Form1.chk_ScaleText.Checked))
            f.WriteLine(TabString("TrueXYZ", Form1.chk_TrueXYZ.Checked))
            f.WriteLine(TabString("SlotX", Form1.txt_SlotX.NumericValueInteger))
            f.WriteLine(TabString("SlotY", Form1.txt_SlotY.NumericValueInteger))
            f.WriteLine(TabString("SlotZ", Form1.txt_SlotZ.NumericValueInteger))
            f.WriteLine(TabString("SlotRestart", Form1.txt_SlotRestart.NumericValueInteger))

        Catch ex As Exception
        End Try
        ' Close sits in its own Try so what was written is flushed even after a write error; a
        ' Close on a writer that never opened fails silently.
        Try
            f.Close()
        Catch ex As Exception
        End Try
    End Sub

    '--------------------------------------------------------------------------------
    ' INI - LOAD
    '--------------------------------------------------------------------------------
    Friend Sub Load_INI(Optional ByVal iniFileName As String = "")
        ' Any failing statement is skipped and reading goes on with the next line instead of
        ' aborting the load.
        On Error Resume Next
        Dim s As String
        Dim LoadUserParams As Boolean = False

        ' Form1 geometry and state are applied only from the default file, so a named file never
        ' moves the main window.
        If iniFileName = "" Then
            iniFileName = Application.StartupPath + "\" + AssemblyName() + "_INI.txt"
            LoadUserParams = True
        End If

        If My.Computer.FileSystem.FileExists(iniFileName) Then

            Dim f As StreamReader = File.OpenText(iniFileName)

            Do Until f.EndOfStream
                s = f.ReadLine
                ' Lines are handled one by one in file order: names not listed, including headings
                ' and blank lines, are ignored, and a repeated name keeps its last value.
                Select Case ExtractParamName(s)

                    Case "Form1_Top" : If LoadUserParams Then Form1.Top = Val_Int(s)
                    Case "Form1_Left" : If LoadUserParams Then Form1.Left = Val_Int(s)
                    Case "Form1_Width" : If LoadUserParams Then Form1.Width = Val_Int(s)
                    Case "Form1_Height" : If LoadUserParams Then Form1.Height = Val_Int(s)
                    Case "Form1_WindowState" : If LoadUserParams Then Form1.WindowState = CType(CInt(Val(s)), FormWindowState)

                    Case "GroupBox1_Height" : Form1.GroupBox1.Height = Val_Int(s)
                    Case "GroupBox2_Height" : Form1.GroupBox2.Height = Val_Int(s)
                    Case "GroupBox3_Height" : Form1.GroupBox3.Height = Val_Int(s)
                    Case "PixelPerMM" : DrawBitmap.PixelPerMM = Val_Single(s)
                    Case "StartX" : DrawBitmap.StartX = Val_Single(s)
                    Case "StartY" : DrawBitmap.StartY = Val_Single(s)
                    Case "WireDiam" : Form1.txt_WireDiam.NumericValue = Val_Double(s)
                    Case "NeedleDiam" : Form1.txt_NeedleDiam.NumericValue = Val_Double(s)
                    Case "SewingAreaMaxY" : Form1.txt_SewingAreaMaxY.NumericValueInteger = Val_Int(s)
                    Case "SewingAreaMinY" : Form1.txt_SewingAreaMinY.NumericValueInteger = Val_Int(s)
                    Case "SewingAreaMaxX" : Form1.txt_SewingAreaMaxX.NumericValueInteger = Val_Int(s)
                    Case "SewingAreaMinX" : Form1.txt_SewingAreaMinX.NumericValueInteger = Val_Int(s)
                    ' Only the exact text "True" checks the box; anything else, even "true",
                    ' unchecks it.
                    Case "ScaleText" : Form1.chk_ScaleText.Checked = (s = "True")
                    Case "TrueXYZ" : Form1.chk_TrueXYZ.Checked = (s = "True")

                    Case "SlotX" : Form1.txt_SlotX.NumericValueInteger = Val_Int(s)
                    Case "SlotY" : Form1.txt_SlotY.NumericValueInteger = Val_Int(s)
                    Case "SlotZ" : Form1.txt_SlotZ.NumericValueInteger = Val_Int(s)
                    Case "SlotRestart" : Form1.txt_SlotRestart.NumericValueInteger = Val_Int(s)

                End Select
            Loop
            f.Close()
        End If

        ' Runs even when no file exists, so Form1 is kept inside the desktop, though only in the
        ' Normal state.
        LimitFormPosition(Form1)
    End Sub
    '===========================================================================


    '===========================================================================
    '  SAVE AN IMAGE TO DISK
    '===========================================================================
    Public Sub SaveImage(ByVal img As Drawing.Image, ByVal filename As String, ByVal extension As String, ByVal Quality As Integer)
        ' The lower-cased extension replaces the one in the name: "photo.bmp" with "PNG" gives
        ' "photo.png". A null image returns before anything is deleted; otherwise an existing file
        ' of that name is removed first.
        extension = LCase(extension)
        filename = RemoveExtension(filename)
        filename += "." + extension
        If img Is Nothing Then Exit Sub
        Try
            File_Kill(filename)
            ' jpg uses the second entry of the installed encoder list with the quality value, CLng
            ' picking the Long parameter constructor; other extensions save without a quality
            ' setting.
            If extension = "jpg" Then
                Dim codec() As System.Drawing.Imaging.ImageCodecInfo = _
                    System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                Dim eps As New System.Drawing.Imaging.EncoderParameters(1)
                Dim e As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Quality))
                eps.Param(0) = e
                img.Save(filename, codec(1), eps)
            Else
                img.Save(filename, ImageFormatFromFileExtension(extension))
            End If
        Catch
            ' Any failure in deleting or saving shows only this message; the old file may already
            ' be gone.
            MsgBox("Image save error", MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Only the eight extensions listed are recognised; any other, such as "jpeg" or "tif", falls
    ''' back to JPEG.
    ''' </summary>
    Private Function ImageFormatFromFileExtension(ByVal extension As String) As System.Drawing.Imaging.ImageFormat
        Select Case LCase(extension)
            Case "jpg" : Return System.Drawing.Imaging.ImageFormat.Jpeg
            Case "png" : Return System.Drawing.Imaging.ImageFormat.Png
            Case "tiff" : Return System.Drawing.Imaging.ImageFormat.Tiff
            Case "exif" : Return System.Drawing.Imaging.ImageFormat.Exif
            Case "emf" : Return System.Drawing.Imaging.ImageFormat.Emf
            Case "wmf" : Return System.Drawing.Imaging.ImageFormat.Wmf
            Case "gif" : Return System.Drawing.Imaging.ImageFormat.Gif
            Case "bmp" : Return System.Drawing.Imaging.ImageFormat.Bmp
        End Select
        Return System.Drawing.Imaging.ImageFormat.Jpeg
    End Function

    '===========================================================================
    '  KILL REPLACING
    '===========================================================================
    Friend Sub File_Kill(ByVal filename As String)
        ' Deletes permanently, not to the recycle bin, showing only error dialogs; a missing file
        ' is simply skipped.
        If My.Computer.FileSystem.FileExists(filename) Then
            My.Computer.FileSystem.DeleteFile(filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        End If
    End Sub
    '===========================================================================

    Friend Function RemoveExtension(ByVal str As String) As String
        ' Example: "C:\img\a.old.png" gives "C:\img\a.old"; a bare "a.png" has an empty directory
        ' and gives "a".
        On Error Resume Next
        ' Directory and base name are joined with the system's separator and the extension is
        ' dropped. An error makes the function return Nothing.
        Return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(str), System.IO.Path.GetFileNameWithoutExtension(str))
    End Function
    '===========================================================================


End Module
