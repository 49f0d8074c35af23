Imports System.IO

Public Class PluginForm
    Public Shared inifile As String

    ''' <summary>
    ''' Settings are saved first, so the ini holds the values this run was generated with.
    ''' </summary>
    Private Sub BtnToUCCNC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnToUCCNC.Click
        writeini()
        Call UCCNCplugin.OpenFile()             'laad het bestand
        Call UCCNCplugin.transfer()            'maak gcode en tranfer
        Call UCCNCplugin.disablecontrol()       'Disable Control
    End Sub
    ''' <summary>
    ''' This is wired to Click, not ValueChanged, so clicking the box selects the text and reloads
    ''' with the current spacing.
    ''' </summary>
    Private Sub Vpsx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vpsx.Click
        Vpsx.Select(0, Vpsx.Value.ToString.Length)  'SELECT VALUE of TEXT in box
        UCCNCplugin.OpenFile()
    End Sub
    Private Sub Vpsy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vpsy.Click
        Vpsy.Select(0, Vpsy.Value.ToString.Length)  'SELECT VALUE of TEXT in box
        UCCNCplugin.OpenFile()
    End Sub
    ''' <summary>
    ''' Drag-and-drop has to be switched on for the picture box itself, since its DragEnter and
    ''' DragDrop handlers do the loading. Saved settings are applied before disablecontrol runs.
    ''' </summary>
    Private Sub PluginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.AllowDrop = True
        PictureBox1.AllowDrop = True
        inifile = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\EvteZa.ini"
        If File.Exists(inifile) Then
            readini()
        End If

        UCCNCplugin.disablecontrol()
    End Sub

    ''' <summary>
    ''' Besides suppressing the beep, Enter reloads so a typed X spacing takes effect without
    ''' leaving the box.
    ''' </summary>
    Private Sub Vpsx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vpsx.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            UCCNCplugin.OpenFile()
        End If
    End Sub
    ''' <summary>
    ''' Besides suppressing the beep, Enter reloads so a typed Y spacing takes effect without
    ''' leaving the box.
    ''' </summary>
    Private Sub Vpsy_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vpsy.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            UCCNCplugin.OpenFile()
        End If
    End Sub
    Private Sub Vtzh_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vtzh.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub Vpc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vpc.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub Vpd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vpd.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub Vsl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vsl.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub Vzfeed_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Vzfeed.KeyDown
        'This code is used to prevent a 'beep' sound when pressing the enter key.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub Vpsx_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpsx.Enter
        Vpsx.Select(0, Vpsx.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vpsy_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpsy.Enter
        Vpsy.Select(0, Vpsy.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub

    Private Sub Vsl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vsl.Enter
        Vsl.Select(0, Vsl.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vsl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vsl.Click
        Vsl.Select(0, Vsl.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vzfeed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vzfeed.Click
        Vzfeed.Select(0, Vzfeed.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vzfeed_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vzfeed.Enter
        Vzfeed.Select(0, Vzfeed.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub

    Private Sub Vpd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpd.Enter
        Vpd.Select(0, Vpd.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vpd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpd.Click
        Vpd.Select(0, Vpd.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub

    Private Sub Vpc_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpc.Enter
        Vpc.Select(0, Vpc.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vpc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpc.Click
        Vpc.Select(0, Vpc.Value.ToString.Length)  'SELECT VALUE of TEXT in box
    End Sub

    Private Sub Vtzh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vtzh.Click
        Vtzh.Select(0, Vtzh.Text.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vtzh_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vtzh.Enter
        Vtzh.Select(0, Vtzh.Text.Length)  'SELECT VALUE of TEXT in box
    End Sub

    ''' <summary>
    ''' The line order here is the file format, and readini reads it back in the same order. Add,
    ''' remove or reorder a field in both places together.
    ''' </summary>
    Private Sub writeini()

        Dim file As System.IO.StreamWriter
        file = New System.IO.StreamWriter(inifile)
        file.WriteLine(Vtzh.Text)
        file.WriteLine(Vpc.Value)
        file.WriteLine(Vpd.Value)
        file.WriteLine(Vpsx.Value)
        file.WriteLine(Vpsy.Value)
        file.WriteLine(Vsl.Value)
        file.WriteLine(Vzfeed.Value)
        file.WriteLine(RadioManual.Checked)
        file.WriteLine(RadioAuto.Checked)
        file.WriteLine(Vxp.Text)
        file.WriteLine(Vyp.Text)
        ' CheckState is stored as its integer: 0 for unchecked, 1 for checked, 2 for
        ' indeterminate.
        file.WriteLine(CInt(Checkmap.CheckState))
        ' readini stops after the twelfth line, so these padding lines are never read back.
        For i As Integer = 0 To 50
            file.WriteLine("0")
        Next

        file.Close()
    End Sub
    ''' <summary>
    ''' The numeric fields are parsed as whole numbers. Assigning a value outside a NumericUpDown's
    ''' Minimum to Maximum throws, for example anything above -1 for Vpd or below 2 for Vpc.
    ''' </summary>
    Private Sub readini()

        ' Using closes the file also when a value cannot be read, so later saves can write it.
        Using file As New System.IO.StreamReader(inifile)
            Vtzh.Text = file.ReadLine
            Vpc.Value = Convert.ToInt32(file.ReadLine)
            Vpd.Value = Convert.ToInt32(file.ReadLine)
            Vpsx.Value = Convert.ToInt32(file.ReadLine)
            Vpsy.Value = Convert.ToInt32(file.ReadLine)
            Vsl.Value = Convert.ToInt32(file.ReadLine)
            Vzfeed.Value = Convert.ToInt32(file.ReadLine)
            RadioManual.Checked = CBool(file.ReadLine)
            ' This is applied after RadioManual, so if both are stored True, Auto ends up checked.
            RadioAuto.Checked = CBool(file.ReadLine)
            ' Setting the radios here raises no Click event, so the Enabled state of Vxp and Vyp stays
            ' as the designer set it.
            Vxp.Text = file.ReadLine
            Vyp.Text = file.ReadLine
            Checkmap.CheckState = CType(CInt(file.ReadLine), CheckState)
        End Using
    End Sub

    ''' <summary>
    ''' Leaving either spacing box also reloads, so every way of changing the X or Y spacing passes
    ''' through OpenFile.
    ''' </summary>
    Private Sub Vpsx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpsx.LostFocus
        UCCNCplugin.OpenFile()
    End Sub

    Private Sub Vpsy_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vpsy.LostFocus
        UCCNCplugin.OpenFile()
    End Sub

    Private Sub RadioAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioAuto.Click
        Vxp.Enabled = True
        Vyp.Enabled = True
    End Sub

    Private Sub RadioManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioManual.Click
        Vxp.Enabled = False
        Vyp.Enabled = False
    End Sub

    Private Sub Vxp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vxp.Click
        Vxp.Select(0, Vxp.Text.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vxp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vxp.Enter
        Vxp.Select(0, Vxp.Text.Length)  'SELECT VALUE of TEXT in box
    End Sub

    Private Sub Vyp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vyp.Click
        Vyp.Select(0, Vyp.Text.Length)  'SELECT VALUE of TEXT in box
    End Sub
    Private Sub Vyp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vyp.Enter
        Vyp.Select(0, Vyp.Text.Length)  'SELECT VALUE of TEXT in box
    End Sub

    ''' <summary>
    ''' Jogging is switched back on when the form closes, because Activated turns it off.
    ''' </summary>
    Private Sub PluginForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        UCCNCplugin.UC.Disablejog(False)
    End Sub

    Private Sub PictureBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragDrop
        ' Every dropped file is handled in drop order, so the title ends up showing the last one
        ' loaded.
        For Each file As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Files ending in .ACA are skipped.
            If (Strings.Right(file, 4) <> ".ACA") Then
                Me.Text = "EvteZa - " & file
                UCCNCplugin.UC.Loadfile(Trim(file))
                UCCNCplugin.actief = True
                UCCNCplugin.enablecontrol()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Without the Copy effect the drop is refused and DragDrop never fires.
    ''' </summary>
    Private Sub PictureBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Jogging stays off and actief stays True only while this form has focus.
    ''' </summary>
    Private Sub PluginForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        UCCNCplugin.UC.Disablejog(True)
        UCCNCplugin.actief = True
    End Sub
    Private Sub PluginForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        UCCNCplugin.UC.Disablejog(False)
        UCCNCplugin.actief = False
    End Sub
End Class
