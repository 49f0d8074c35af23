Imports System.IO
Imports System.Reflection
Imports Plugininterface
Imports Xunit

''' <summary>
''' The autolevel plug-in in the host stand-in, with the user's ini file moved aside meanwhile.
''' </summary>
Public NotInheritable Class Autolevel
    Implements IDisposable

    ''' <summary>
    ''' Disposed first in Dispose, before the generated files and the ini file are removed.
    ''' </summary>
    Public ReadOnly h As New Hosted()
    ''' <summary>
    ''' Set only by Start, so Load, Box and Number need Start to have been called first.
    ''' </summary>
    Public entry As Entry
    Public form As Form
    ''' <summary>
    ''' Every G-code file written by Load, so Dispose can delete it and its ".ACA" sibling;
    ''' File.Delete does nothing for a path that does not exist.
    ''' </summary>
    Public ReadOnly files As New List(Of String)
    Shared ReadOnly ini As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\EvteZa.ini"

    Public Sub New()
        ' Moves an existing user ini aside so that the tests begin without the user's settings,
        ' and Dispose moves it back.
        If File.Exists(ini) Then File.Move(ini, ini & ".saved")
    End Sub

    ''' <summary>Loads the plug-in and activates its window, as the user's click does.</summary>
    Public Function Start() As Autolevel
        entry = h.Load("EvteZa.dll")
        ' Takes the window held in the plug-in's member named myform rather than building a new
        ' one.
        form = CType(Hosted.Member(Hosted.Plugin(entry), "myform"), Form)
        ' OnActivated is protected, so it is found and called through reflection with NonPublic
        ' and Instance.
        form.GetType().GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
        ' Returning Me allows chains such as a.Start().Load(Program).
        Return Me
    End Function

    ''' <summary>Has the host load a new G-code file and runs one loop.</summary>
    Public Function Load(program As String, Optional ending As String = ".nc") As String
        ' The "N" format gives 32 hex digits without hyphens, so each call gets a new name;
        ' passing ".ACA" as the ending lets a test check that such files are skipped.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ending)
        files.Add(file)
        System.IO.File.WriteAllText(file, program)
        h.host.Command("load " & file)
        ' The loop runs after the load command so that the plug-in sees the newly loaded file in
        ' the same call.
        entry.Loop_event()
        ' Callers read back path & ".ACA" from this path.
        Return file
    End Function

    Public Function Box(name As String) As TextBox
        Return Hosted.Control(Of TextBox)(form, name)
    End Function

    Public Function Number(name As String) As NumericUpDown
        Return Hosted.Control(Of NumericUpDown)(form, name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        h.Dispose()
        For Each file As String In files
            For Each made As String In {file, file & ".ACA"}
                System.IO.File.Delete(made)
            Next
        Next
        ' The ini file is deleted before the saved one is moved back, because File.Move throws
        ' when the target exists.
        System.IO.File.Delete(ini)
        If System.IO.File.Exists(ini & ".saved") Then System.IO.File.Move(ini & ".saved", ini)
    End Sub
End Class

Public Class EvteZaTests
    ''' <summary>Packed words, N numbers, lower case, a bare Y line and a G3 arc.</summary>
    Const Program As String = "N10 G0 X0 Y0 Z5" & vbLf & "N20 G1 Z-1 F100" & vbLf & "N30 x40y0" & vbLf & "y20" & vbLf & "G3 X20 Y40 I-20 J0" & vbLf & "G1 X0 Y0" & vbLf & "M30" & vbLf

    <Fact>
    Public Sub A_loaded_program_is_normalized_and_a_probing_grid_made()
        Using a As New Autolevel()
            a.Start()
            a.Number("Vpsx").Value = 4
            a.Number("Vpsy").Value = 2
            a.Load(Program)
            ' N numbers go, G0 becomes G00, packed and lower-case words are split and capitalised,
            ' and the bare "y20" takes the modal G01. Replacing CRLF with "|" lets the whole text
            ' be compared as one line; the final "||" comes from the last line break and an empty
            ' line.
            Assert.Equal("G00 X0 Y0 Z5|G01 Z-1 F100|G01 X40 Y0|G01 Y20|G03 X20 Y40 I-20 J0|G01 X0 Y0|M30||", a.Box("TextBox1").Text.Replace(vbCrLf, "|"))
            ' 5 columns 10 apart by 3 rows 20 apart, each probed into #100 to #114.
            Dim routine As String = a.Box("TextBox2").Text
            ' Point #109 is 9 = 1*5+4, row 1 at Y20 and column 4 at X40, in row-major order with 5
            ' points per row. Its probed height is stored from #5063.
            Assert.Contains("G00 Y20" & vbLf & "G00 X40" & vbLf & "G31 Z-8 F100" & vbLf & "#109=#5063" & vbLf, routine)
            Assert.Contains("#114=#5063", routine)
            ' The absence of #115 shows that exactly 15 points, #100 to #114, are probed.
            Assert.DoesNotContain("#115=", routine)
            Assert.Equal("TotalPoints = 15", Hosted.Control(Of Label)(a.form, "Ltp").Text)
        End Using
    End Sub

    <Fact>
    Public Sub To_UCCNC_writes_the_probing_and_the_corrected_moves_and_loads_them()
        Using a As New Autolevel()
            Dim file As String = a.Start().Load(Program)
            Hosted.Control(Of Button)(a.form, "BtnToUCCNC").PerformClick()
            ' The output goes beside the input file with ".ACA" appended, and the host is told to
            ' load it.
            Assert.Contains("Loadfile " & file & ".ACA", a.h.Printed)
            Dim written As String = System.IO.File.ReadAllText(file & ".ACA")
            Assert.StartsWith(a.Box("TextBox2").Text, written)
            ' The 40 long move is cut into pieces of the segment length 5, each at a corrected Z.
            Assert.Contains(vbCrLf & "G01 X5 Y0 Z#50" & vbCrLf, written)
            Assert.Contains(vbCrLf & "G01 X35 Y0 Z#50" & vbCrLf, written)
            ' The corrected height weights two probed heights by the fraction 0.25 and then adds
            ' the programmed depth of -1.
            Assert.Contains("#50=[#52+0.25*#51-0.25*#52]+-1", written)
        End Using
    End Sub

    <Fact>
    Public Sub A_tool_change_is_followed_by_zeroing_and_a_trailing_comment_is_not_read()
        Using a As New Autolevel()
            Dim file As String = a.Start().Load("G0 X0 Y0 Z5" & vbLf & "G1 Z-1 F100" & vbLf & "G1 X40 Y0 (CUT ALONG THE EDGE TO Y30)" & vbLf & "T2 M06" & vbLf & "G1 X40 Y20" & vbLf & "G1 X0 Y0" & vbLf)
            ' The extents come from Y0 and Y20 only, so the Y30 inside the parentheses is not read
            ' as a word.
            Assert.Equal("Y length = 20", Hosted.Control(Of Label)(a.form, "Lyl").Text)
            Hosted.Control(Of Button)(a.form, "BtnToUCCNC").PerformClick()
            Dim written As String = System.IO.File.ReadAllText(file & ".ACA")
            Assert.Contains(vbCrLf & "G01 X35 Y0 Z#50" & vbCrLf, written)
            ' A tool change is followed by an empty line, the zeroing hint and an M0 pause.
            Assert.Contains("T2 M06" & vbCrLf & vbCrLf & "(If necessary zero the tool now)" & vbCrLf & "M0", written)
        End Using
    End Sub

    <Fact>
    Public Sub Under_a_comma_culture_the_routine_and_the_moves_keep_dots()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE formats 13.333 as 13,333, so this culture shows whether the output depends on the
        ' thread culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using a As New Autolevel()
                a.Start()
                a.Number("Vpsx").Value = 3
                Dim file As String = a.Load(Program)
                Hosted.Control(Of Button)(a.form, "BtnToUCCNC").PerformClick()
                Dim written As String = System.IO.File.ReadAllText(file & ".ACA")
                ' The X spacing is 40 / 3 = 13.333, given to three decimals.
                Assert.Contains("G00 X13.333" & vbLf, written)
                Assert.DoesNotContain(",", written)
            End Using
        Finally
            ' Restoring the culture in Finally keeps the other tests unaffected, even when an
            ' assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub The_settings_are_kept_in_the_ini_file()
        Using a As New Autolevel()
            a.Start().Load(Program)
            a.Number("Vpc").Value = 3
            a.Number("Vsl").Value = 7
            Hosted.Control(Of RadioButton)(a.form, "RadioAuto").Checked = True
            a.Box("Vxp").Text = "12"
            Hosted.Control(Of CheckBox)(a.form, "Checkmap").Checked = True
            Hosted.Control(Of Button)(a.form, "BtnToUCCNC").PerformClick()
            ' After shutdown, the second Start must obtain these values from the ini file rather
            ' than from the earlier window.
            a.h.host.Shutdown()

            a.Start()
            Assert.Equal(3D, a.Number("Vpc").Value)
            Assert.Equal(7D, a.Number("Vsl").Value)
            Assert.True(Hosted.Control(Of RadioButton)(a.form, "RadioAuto").Checked)
            Assert.Equal("12", a.Box("Vxp").Text)
            Assert.True(Hosted.Control(Of CheckBox)(a.form, "Checkmap").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub A_file_ending_in_ACA_is_not_processed_again()
        Using a As New Autolevel()
            Dim file As String = a.Start().Load(Program, ".ACA")
            ' Nothing is normalized and no ".ACA.ACA" file is made for a file that already ends in
            ' ".ACA".
            Assert.Equal("", a.Box("TextBox1").Text)
            Assert.False(System.IO.File.Exists(file & ".ACA"))
        End Using
    End Sub

    <Fact>
    Public Sub Auto_zero_and_digitizing_shape_the_routine()
        Using a As New Autolevel()
            a.Start()
            a.Load(Program)
            Dim manual As String = a.Box("TextBox2").Text
            ' Without auto zero, the routine asks the user to zero the tool, and it uses neither
            ' G92 nor M40.
            Assert.Contains("(zero the tool now)", manual)
            Assert.Contains("(If necessary zero the tool now)", manual)
            Assert.DoesNotContain("G92 Z0", manual)
            Assert.DoesNotContain("M40", manual)

            Hosted.Control(Of RadioButton)(a.form, "RadioAuto").Checked = True
            a.Box("Vxp").Text = "12"
            a.Box("Vyp").Text = "7"
            Hosted.Control(Of CheckBox)(a.form, "Checkmap").Checked = True
            a.Load(Program)
            Dim auto As String = a.Box("TextBox2").Text
            Assert.DoesNotContain("zero the tool now", auto)
            ' With auto zero, the tool is probed at Vxp and Vyp (12, 7) and G92 Z0 makes that
            ' height zero.
            Assert.Contains("(Auto zero tool begins here)" & vbLf & "G90" & vbLf & "G00 X12 Y7" & vbLf & "G31 Z-8 F100" & vbLf & "G92 Z0" & vbLf, auto)
            ' M40 must come before the probing and M41 after the last stored height, so the map is
            ' bracketed by them.
            Assert.True(auto.IndexOf("M40") < auto.IndexOf("(probing begins here)"))
            Assert.True(auto.IndexOf("M41") > auto.LastIndexOf("=#5063"))
        End Using
    End Sub

    <Fact>
    Public Sub A_clockwise_arc_counts_in_the_extents_and_is_cut_into_corrected_pieces()
        Using a As New Autolevel()
            Dim file As String = a.Start().Load("G0 X0 Y0" & vbLf & "G1 Z-1 F100" & vbLf & "G2 X20 Y0 I10 J0" & vbLf)
            ' The half circle over the 20 long chord rises 10.
            Assert.Equal("Y length = 10", Hosted.Control(Of Label)(a.form, "Lyl").Text)
            Hosted.Control(Of Button)(a.form, "BtnToUCCNC").PerformClick()
            Dim written As String = System.IO.File.ReadAllText(file & ".ACA")
            ' Six arcs of 30 degrees around the same centre, each ending at a corrected Z.
            Assert.Contains(vbCrLf & "G02 X1.34 Y5 I10 J0 Z#50" & vbCrLf, written)
            ' This piece starts at 120 degrees, at (5, 8.66), so I = 10-5 = 5 and J = 0-8.66 =
            ' -8.66.
            Assert.Contains(vbCrLf & "G02 X10 Y10 I5 J-8.66 Z#50" & vbCrLf, written)
            ' The last piece starts at 30 degrees, at (18.66, 5), giving I-8.66 and J-5.
            Assert.Contains(vbCrLf & "G02 X20 Y0 I-8.66 J-5 Z#50", written)
        End Using
    End Sub
End Class
