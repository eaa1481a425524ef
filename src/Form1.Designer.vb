<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txt_SlotX As NumericTextBox
    Friend WithEvents txt_SlotY As NumericTextBox
    Friend WithEvents txt_SlotZ As NumericTextBox
    Friend WithEvents txt_SlotRestart As NumericTextBox
    Friend WithEvents chk_TrueXYZ As CheckBox
    Friend WithEvents txt_WireDiam As NumericTextBox
    Friend WithEvents txt_NeedleDiam As NumericTextBox
    Friend WithEvents txt_SewingAreaMinX As NumericTextBox
    Friend WithEvents txt_SewingAreaMaxX As NumericTextBox
    Friend WithEvents txt_SewingAreaMinY As NumericTextBox
    Friend WithEvents txt_SewingAreaMaxY As NumericTextBox
    Friend WithEvents chk_ScaleText As CheckBox
    Friend WithEvents btn_SaveImage As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lbl_Info As Label
    Friend WithEvents Timer1 As Timer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New Panel With {.Dock = DockStyle.Left, .Width = 200}
        Me.GroupBox1 = New GroupBox With {.Dock = DockStyle.Top, .Height = 150, .Text = "Slots"}
        Me.GroupBox2 = New GroupBox With {.Dock = DockStyle.Top, .Height = 175, .Text = "Sewing"}
        Me.GroupBox3 = New GroupBox With {.Dock = DockStyle.Top, .Height = 80, .Text = "View"}
        Me.txt_SlotX = NewField(GroupBox1, 0, "Slot X", "1")
        Me.txt_SlotY = NewField(GroupBox1, 1, "Slot Y", "3")
        Me.txt_SlotZ = NewField(GroupBox1, 2, "Slot Z", "5")
        Me.txt_SlotRestart = NewField(GroupBox1, 3, "Slot Restart", "8")
        Me.chk_TrueXYZ = New CheckBox With {.Location = New Point(10, 120), .AutoSize = True, .Text = "True XYZ", .Checked = True}
        Me.txt_WireDiam = NewField(GroupBox2, 0, "Wire diam (mm)", "0.3")
        Me.txt_NeedleDiam = NewField(GroupBox2, 1, "Needle diam (mm)", "1")
        Me.txt_SewingAreaMinX = NewField(GroupBox2, 2, "Area min X (mm)", "0")
        Me.txt_SewingAreaMaxX = NewField(GroupBox2, 3, "Area max X (mm)", "100")
        Me.txt_SewingAreaMinY = NewField(GroupBox2, 4, "Area min Y (mm)", "0")
        Me.txt_SewingAreaMaxY = NewField(GroupBox2, 5, "Area max Y (mm)", "100")
        Me.chk_ScaleText = New CheckBox With {.Location = New Point(10, 20), .AutoSize = True, .Text = "Scale text", .Checked = True}
        Me.btn_SaveImage = New Button With {.Location = New Point(10, 45), .Size = New Size(120, 25), .Text = "Save image"}
        Me.PictureBox1 = New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.White}
        Me.lbl_Info = New Label With {.Dock = DockStyle.Bottom, .Height = 20, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Me.Timer1 = New Timer(Me.components) With {.Interval = 20}

        Me.GroupBox1.Controls.Add(Me.chk_TrueXYZ)
        Me.GroupBox3.Controls.AddRange(New Control() {Me.chk_ScaleText, Me.btn_SaveImage})
        Me.Panel1.Controls.AddRange(New Control() {Me.GroupBox3, Me.GroupBox2, Me.GroupBox1})
        Me.ClientSize = New Size(1000, 700)
        Me.Controls.AddRange(New Control() {Me.PictureBox1, Me.Panel1, Me.lbl_Info})
        Me.Name = "Form1"
    End Sub

    ' A labelled NumericTextBox on row "row" of a group box.
    Private Function NewField(ByVal box As GroupBox, ByVal row As Integer, ByVal caption As String, ByVal value As String) As NumericTextBox
        Dim y As Integer = 20 + 25 * row
        box.Controls.Add(New Label With {.Location = New Point(10, y + 3), .AutoSize = True, .Text = caption})
        Dim t As New NumericTextBox With {.Location = New Point(125, y), .Width = 60, .Text = value}
        box.Controls.Add(t)
        Return t
    End Function

End Class
