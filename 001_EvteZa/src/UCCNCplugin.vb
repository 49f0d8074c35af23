' Turns a loaded G-code program into a copy whose Z follows a probed surface, as a UCCNC plugin.
' Loop_event watches the host's loaded file name, and for a new name not ending in .ACA it calls
' duzenle, which normalizes the program into TextBox1 with one space between words and an explicit
' G00 to G03 code on every motion line. duzenle then calls OpenFile, which finds the program's XY
' extent and draws a preview. OpenFile also lays a probe grid over that extent in the shared
' interpol array and writes a probing program into TextBox2. transfer writes that probing program
' and a rewritten TextBox1 into a .ACA file, loads it into the host and locks the settings.
' transfer reads interpol, tpx, tpy and both text boxes, so OpenFile must have run first; the
' routines pass data only through these shared fields and the form.
Imports System.IO
Imports System.Math

Public Class UCCNCplugin
    ''' <summary>
    ''' Shared so the Shared routines below can reach the host; it stays Nothing until Init_event
    ''' stores it.
    ''' </summary>
    Public Shared UC As Plugininterface.Entry
    ''' <summary>
    ''' The single plugin window: the Shared routines read their settings from its controls and
    ''' write the text boxes, labels and preview into it. Startup_event and Showup_event replace it
    ''' after it has been disposed.
    ''' </summary>
    Public Shared myform As PluginForm
    ''' <summary>
    ''' Cleared on the first Loop_event pass; nothing else in the shown code reads it.
    ''' </summary>
    Dim firstrun As Boolean = True
    ''' <summary>
    ''' When True, Loop_event returns before doing anything.
    ''' </summary>
    Public loopstop As Boolean = False
    ''' <summary>
    ''' Set at the start of each Loop_event pass that is not stopped, and cleared at its normal end.
    ''' </summary>
    Public loopworking As Boolean = False
    ''' <summary>
    ''' Path of the last program seen by Loop_event, also the base of the .tmp and .ACA paths. The
    ''' initial "-" differs from any real path, so the first file the host loads is processed.
    ''' </summary>
    Public Shared filenaam As String = "-"
    ''' <summary>
    ''' Probe grid shared by OpenFile and transfer. interpol(col, row, 0) is the point's X and
    ''' interpol(col, row, 1) its Y, both rounded to 3 decimals. interpol(col, row, 2) is the number
    ''' of the G-code parameter that receives that point's probed Z. Columns rise with X and rows
    ''' rise with Y from the smallest values, and each index can run from 0 to 1000.
    ''' </summary>
    Public Shared interpol(1000, 1000, 2) As Single


    ''' <summary>
    ''' tpx and tpy are the column and row counts of the grid last built by OpenFile. vari is the
    ''' next parameter number while the grid is filled.
    ''' </summary>
    Public Shared ilkkez, tpx, tpy, vari As Int32
    ''' <summary>
    ''' Loop_event watches the loaded file only while this is True.
    ''' </summary>
    Public Shared actief As Boolean
    ''' <summary>
    ''' In transfer's lookups, A to D receive the parameter numbers of a grid cell's four corners.
    ''' lings and rechts are its left and right column indexes, onder and boven its lower and upper
    ''' row indexes.
    ''' </summary>
    Public Shared xar, yar, A, B, C, D, lings, rechts, boven, onder As Int32
    Public Shared xx1, xx2, yy1, yy2, ii1, jj1 As Single
    ''' <summary>
    ''' xn, xp, yn and yp are the smallest and largest X and Y found by OpenFile's first pass; they
    ''' also bound the probe grid. factor converts program units to preview pixels.
    ''' </summary>
    Public Shared x, y, xn, xp, yn, yp, ii, jj, ine, ipo, jne, jpo, enbuyuk, factor As Single
    Public Shared x1, x2, y1, y2, cx, cy, i1, j1, centx, centy As Single
    ''' <summary>
    ''' Arc scratch values shared by OpenFile and transfer; transfer declares its own xx1, yy1, xx2,
    ''' yy2, ii1 and jj1, which hide the shared ones while it runs.
    ''' </summary>
    Public Shared ax, ay, bx, by, nx, ny, angleA, angleB, angle, radius, length As Single


    ''' <summary>
    ''' Keeps the host entry for the Shared routines and creates the form without showing it;
    ''' Startup_event shows it.
    ''' </summary>
    Public Sub Init_event(ByVal UC As Plugininterface.Entry)
        UCCNCplugin.UC = UC
        myform = New PluginForm
        '---------------------------------------------------------------------------
        'This event fires when the plugin is starting.
        'Plugin should do one time initialization here.
    End Sub
    ''' <summary>
    ''' Fills in the Properties object it was given and hands the same object back.
    ''' </summary>
    Public Function Getproperties_event(ByVal Properties As Plugininterface.Entry.Pluginproperties) As Plugininterface.Entry.Pluginproperties
        '---------------------------------------------------------------------------
        'This event is called by UCCNC to display the list of plugins
        'The do not say "UC.whatever" here because it would slow down the UCCNC start
        'All values needs to be filled by the plugin otherwise the plugin might not work properly
        Properties.author = "Example Works"
        Properties.pluginname = "EvteZa"
        Properties.pluginversion = "1.0021"
        Return Properties

    End Function
    Public Sub Configure_event()
        '---------------------------------------------------------------------------
        'This event fires when settings are needed to be configured.
        Dim form As ConfigForm = New ConfigForm
        ' ShowDialog blocks until the ConfigForm closes; the form is not kept afterwards.
        form.ShowDialog()
    End Sub
    ''' <summary>
    ''' Closing the plugin window disposes it, and Show on a disposed form throws, so a new instance
    ''' is made first.
    ''' </summary>
    Public Sub Startup_event()
        '---------------------------------------------------------------------------
        'This function is called for the plugin to startup
        If myform.IsDisposed Then myform = New PluginForm
        '"myform.show" means that when starting the plugin, the form will be shown
        '"myform.hide" means that when starting the plugin, the form will be hidden
        'You can use .hide then use "showform_event" to minimize it to tray first, then show it
        myform.Show()
    End Sub
    Public Sub Showup_event()
        '---------------------------------------------------------------------------
        'This event happens when the plugin is lauched the 2nd time
        If myform.IsDisposed Then myform = New PluginForm
        myform.Show()
        ' Same recreation as Startup_event; BringToFront raises a window that is already open but
        ' hidden behind others.
        myform.BringToFront()
    End Sub
    Public Sub Shutdown_event()
        '---------------------------------------------------------------------------
        'This event fires when plugin is closing down
        'Do all uninitialization and backup of plugin settings here
        Try
            ' Any exception from Close is swallowed so shutdown carries on.
            myform.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Polls the host's file name. When it changes to a file not ending in .ACA, the file is
    ''' normalized and scanned and the settings are enabled again. A .ACA name, as loaded by
    ''' transfer, is only recorded.
    ''' </summary>
    Public Sub Loop_event()
        '---------------------------------------------------------------------------
        'This is the plugin main loop.
        'This event fires periodically at the GUI thread.Typically it should be called at 50 Hz 
        'Do all your background calculation and processing here
        'The GUI can be accessed also except the settings menu and notify icon.


        'avoid running mainloop when the hotkey window is opened
        If loopstop = True Then
            Exit Sub
        End If

        loopworking = True

        'only let the mainloop run when the plugin form is running
        If myform Is Nothing Then Exit Sub
        If myform.IsDisposed Then Exit Sub

        If firstrun = True Then
            firstrun = False

        End If

        If actief = True Then
            Try
                ' filenaam is updated before processing. If processing throws, the empty Catch
                ' hides it and the same file is not tried again until the host loads another name.
                If filenaam <> Trim(UC.Getgcodefilename) Then
                    filenaam = Trim(UC.Getgcodefilename)
                    ' Right(..., 4) compares case-sensitively, so only an upper-case .ACA ending,
                    ' as transfer writes, is skipped. Loading the plugin's own output therefore
                    ' does not start a new scan.
                    If Right(filenaam, 4) = ".ACA" Then
                    Else
                        ' duzenle ends by calling OpenFile, so the grid and the probing text
                        ' already exist when enablecontrol unlocks the settings.
                        duzenle()
                        enablecontrol()
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        loopworking = False

    End Sub

    ''' <summary>
    ''' Reads the loaded program into TextBox1 and rewrites it line by line into one form: upper
    ''' case, a single space before each address letter and no N word. Motion codes are widened to
    ''' two digits, and the last motion code is put in front of lines starting with X, Y, Z or F.
    ''' OpenFile and transfer both depend on this form, since they split on single spaces and
    ''' compare the first three or four characters.
    ''' </summary>
    Public Shared Sub duzenle()
        ' GetExtension keeps the file name's case, so this test is case-sensitive as well.
        If Path.GetExtension(filenaam) = ".ACA" Then
            'nothing just exit
        Else
            filenaam = Trim(UC.Getgcodefilename)
            myform.Text = "EvteZa - " & filenaam


            ' The whole file is read at once. A missing or locked file throws here, before the
            ' .tmp file exists, and Loop_event's Catch absorbs it.
            Dim objReader As New IO.StreamReader(filenaam)
            myform.TextBox1.Text = objReader.ReadToEnd
            objReader.Close()

            Dim sw As StreamWriter
            ' The result goes through a .tmp file next to the source, so TextBox1 gets the CRLF
            ' breaks from WriteLine that OpenFile and transfer split on, on every platform. The
            ' folder must be writable.
            sw = New StreamWriter(Trim(filenaam & ".tmp"))
            sw.NewLine = vbCrLf

            ' Splitting on LF and then removing CR handles files with LF or CRLF line ends alike.
            For Each src As String In myform.TextBox1.Text.Split(vbLf)
                src = Replace(src, vbLf, "")
                src = Replace(src, vbCr, "")
                ' A single pass only turns each pair of spaces into one; the GoTo loop below
                ' removes what is left after letters have been spaced.
                src = Replace(src, "  ", " ")
                src = Trim(src)
                src = src.ToUpper
                Dim line As String
                Dim i As Int32
                Dim cmd As String
                line = ""
                ' Builds line with a space before every letter A to Z (codes 65 to 90, all upper
                ' case after ToUpper). For example "N10G1X5.5Y-2" becomes " N10 G1 X5.5 Y-2".
                For i = 1 To src.Length
                    ' A comment is copied whole from its "(" onward, so letters inside it get no
                    ' extra spaces, and the jump ends the scan of this line.
                    If Mid(src, i, 1) = "(" Then
                        line = line & " " & Mid(src, i, src.Length - i + 1)
                        GoTo weg
                    End If
                    If Asc(Mid(src, i, 1)) > 64 And Asc(Mid(src, i, 1)) < 91 Then
                        line = line & " "
                    End If
                    line = line & Mid(src, i, 1)
                Next
                GoTo weg
taekrardennew:
                line = Replace(line, "  ", " ")
weg:
                ' Repeats the replace until no double space remains; for example three spaces
                ' become two, then one.
                If InStr(1, line, "  ") > 0 Then
                    GoTo taekrardennew
                End If
                Dim a1 As String
                line = Trim(line)
                cmd = ""
                Dim p As Integer
                Dim pp As Int32
                p = line.Split(" ").Length - 1
                Dim iine() As String
                ' Splitting an empty line still yields one empty element, so iine(0) always
                ' exists, and a blank line is written out as an empty line.
                iine = Split(line, " ", -1)
                ' When the first word starts with N it is a line number, and the copy below starts
                ' after it. p is the index of the last word.
                If Left(iine(0), 1) = "N" Then
                    pp = 1
                Else
                    pp = 0
                End If
                For i = pp To p
                    cmd = cmd & iine(i) & " "
                Next
                ' The trailing space in each pattern keeps codes such as G00, G10 or G20 from
                ' matching, so only one-digit motion codes are widened; for example "G1 X5"
                ' becomes "G01 X5".
                cmd = Replace(cmd, "G0 ", "G00 ")
                cmd = Replace(cmd, "G1 ", "G01 ")
                cmd = Replace(cmd, "G2 ", "G02 ")
                cmd = Replace(cmd, "G3 ", "G03 ")
                ' a1 is declared inside the loop body without an initializer, so in Visual Basic
                ' it keeps its value from the previous line. It holds the last motion code that
                ' began a line and is Nothing before the first one, in which case the
                ' concatenation below adds nothing.
                If Left(cmd, 3) = "G00" Then a1 = "G00 "
                If Left(cmd, 3) = "G01" Then a1 = "G01 "
                If Left(cmd, 3) = "G02" Then a1 = "G02 "
                If Left(cmd, 3) = "G03" Then a1 = "G03 "
                If Left(cmd, 1) = "X" Then cmd = a1 & cmd
                If Left(cmd, 1) = "Y" Then cmd = a1 & cmd
                If Left(cmd, 1) = "Z" Then cmd = a1 & cmd
                If Left(cmd, 1) = "F" Then cmd = a1 & cmd
                cmd = Trim(cmd)
                ' WriteLine ends each line with the CRLF set above, including the last line.
                sw.WriteLine(cmd)
            Next
            ' Flushing and closing before the file is read back lets the reader see the complete
            ' text.
            sw.Flush()
            sw.Close()
            Dim objReader2 As New IO.StreamReader(Trim(filenaam & ".tmp"))
            myform.TextBox1.Text = objReader2.ReadToEnd
            objReader2.Close()
            ' The temporary file is removed only after its text is back in TextBox1.
            My.Computer.FileSystem.DeleteFile(Trim(filenaam & ".tmp"))
        End If

        ' Runs after both branches, so a .ACA name still refreshes the preview and grid from
        ' whatever TextBox1 already holds.
        OpenFile()

    End Sub


    ''' <summary>
    ''' Scans TextBox1 twice. The first pass finds the XY extent of all moves, sampling arcs point
    ''' by point. The second pass draws G01 moves and arcs into a new preview bitmap scaled to
    ''' PictureBox1. The routine then lays a probe grid over the extent, stores it in interpol,
    ''' marks it on the preview and writes the probing program into TextBox2, all of which transfer
    ''' relies on.
    ''' </summary>
    Public Shared Sub OpenFile()
        ' The routine's numbers take a dot as decimal separator, whatever the user's culture.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture

        Dim arrr() As String
        Dim arr() As String
        Dim i, ii, jj As Int32
        Dim bmp As Bitmap = New Bitmap(806, 556)
        Dim grr As Graphics = Graphics.FromImage(bmp)

        ' Sentinels: the first point examined replaces each of them.
        xn = 100000
        xp = -100000
        yn = 100000
        yp = -100000

        ' The tool is taken to start at 0,0, since x2 and y2 are the start point of the first
        ' move.
        x1 = 0
        x2 = 0
        y1 = 0
        y2 = 0

        ' Text written by duzenle ends with a line break, which yields a final empty element; the
        ' label leaves it out of the count.
        arrr = Split(myform.TextBox1.Text, vbNewLine, -1)
        Dim totallines As Int32 = myform.TextBox1.Lines.Length
        myform.Ll.Text = "Lines = " & Str(totallines - 1)
        For ii = 0 To totallines - 1
            arrr(ii) = UCase(arrr(ii))
            If Left(arrr(ii), 1) = "G" Then
                arr = Split(arrr(ii), " ", -1)
                For jj = 0 To arrr(ii).Split(" ").Length - 1
                    ' The words of a trailing comment are not read.
                    If Left(arr(jj), 1) = "(" Then Exit For
                    If Left(arr(jj), 1) = "X" Then x1 = Val(Replace(arr(jj), "X", ""))
                    If Left(arr(jj), 1) = "Y" Then y1 = Val(Replace(arr(jj), "Y", ""))
                    If Left(arr(jj), 1) = "I" Then i1 = Val(Replace(arr(jj), "I", ""))
                    If Left(arr(jj), 1) = "J" Then j1 = Val(Replace(arr(jj), "J", ""))
                Next
                ' A straight move adds its start point (x2, y2) to the bounds. Each end point
                ' enters the bounds as the start of the following move, after x2 = x1 at the end
                ' of the loop.
                If Left(arrr(ii), 3) = "G00" Then
                    xx1 = x1
                    xx2 = x2
                    yy1 = y1
                    yy2 = y2
                    If xx2 > xp Then xp = xx2
                    If xx2 < xn Then xn = xx2
                    If yy2 > yp Then yp = yy2
                    If yy2 < yn Then yn = yy2
                End If
                If Left(arrr(ii), 3) = "G01" Then
                    xx1 = x1
                    xx2 = x2
                    yy1 = y1
                    yy2 = y2
                    If xx2 > xp Then xp = xx2
                    If xx2 < xn Then xn = xx2
                    If yy2 > yp Then yp = yy2
                    If yy2 < yn Then yn = yy2
                End If
                ' The centre is the start plus (I, J). angleA is the start's angle around the
                ' centre and angleB the end's. Adding 2π when angleB is not larger puts the
                ' counter-clockwise sweep in (0, 2π], so identical start and end give a full
                ' circle.
                If Left(arrr(ii), 3) = "G03" Then 'G03 is anti clockwise
                    xx1 = x1
                    xx2 = x2
                    yy1 = y1
                    yy2 = y2
                    ii1 = i1
                    jj1 = j1
                    centx = ii1 + xx2
                    centy = jj1 + yy2
                    ax = xx2 - centx
                    ay = yy2 - centy
                    bx = xx1 - centx
                    by = yy1 - centy
                    angleA = Atan2(ay, ax)
                    angleB = Atan2(by, bx)
                    If angleB <= angleA Then angleB = angleB + 2 * PI
                    angle = angleB - angleA
                    radius = Sqrt(ax * ax + ay * ay)
                    length = radius * angle
                    ' The arc is sampled about once per unit of length. Example: start (10, 0),
                    ' I-10 J0, end (0, 10) gives centre (0, 0), angleA 0, angleB π/2, radius 10
                    ' and length 15.708, so keren is 16 and 17 points are checked.
                    Dim keren As Int32 = CInt(Ceiling(length / 1))
                    For i = 0 To keren
                        nx = Round(centx + radius * Cos(angleA + angle * (i / keren)), 3)
                        ny = Round(centy + radius * Sin(angleA + angle * (i / keren)), 3)
                        xx2 = nx
                        yy2 = ny
                        'this is for prescan
                        If xx2 > xp Then xp = xx2
                        If xx2 < xn Then xn = xx2
                        If yy2 > yp Then yp = yy2
                        If yy2 < yn Then yn = yy2
                    Next

                End If
                If Left(arrr(ii), 3) = "G02" Then 'G02 is clockwise
                    xx1 = x1
                    xx2 = x2
                    yy1 = y1
                    yy2 = y2
                    ii1 = i1
                    jj1 = j1
                    centx = ii1 + xx2
                    centy = jj1 + yy2
                    ax = xx2 - centx
                    ay = yy2 - centy
                    bx = xx1 - centx
                    by = yy1 - centy
                    ' For clockwise arcs the two angles are swapped, so angleA belongs to the end
                    ' and the sweep runs counter-clockwise from end to start. Counting i down from
                    ' keren visits the same points from start to end.
                    angleA = Atan2(by, bx)
                    angleB = Atan2(ay, ax)
                    If angleB <= angleA Then angleB = angleB + 2 * PI
                    angle = angleB - angleA
                    radius = Sqrt(ax * ax + ay * ay)
                    length = radius * angle
                    Dim keren As Int32 = CInt(Ceiling(length / 1))
                    For i = keren To 0 Step -1
                        nx = Round(centx + radius * Cos(angleA + angle * (i / keren)), 3)
                        ny = Round(centy + radius * Sin(angleA + angle * (i / keren)), 3)
                        xx2 = nx
                        yy2 = ny
                        If xx2 > xp Then xp = xx2
                        If xx2 < xn Then xn = xx2
                        If yy2 > yp Then yp = yy2
                        If yy2 < yn Then yn = yy2
                    Next


                End If
            End If

            ' This line's end becomes the next line's start; for lines not parsed above x1 and y1
            ' are unchanged, so nothing moves.
            x2 = x1
            y2 = y1

        Next

        Dim totx, toty As Double
        ' The square root of a square is the absolute value, so totx is xp - xn. Example: xn -5
        ' and xp 45 give totx 50 and midx 20.
        totx = Round(Sqrt((xn - xp) ^ 2), 3)
        toty = Round(Sqrt((yn - yp) ^ 2), 3)


        myform.Lxl.Text = "X length = " & totx
        myform.Lyl.Text = "Y length = " & toty

        Dim midx, midy As Double

        midx = xn + totx / 2
        midy = yn + toty / 2

        Dim mrr, mrr1, mrr2, mrr3 As Pen
        ' Scale that fits both extents into the box with a 10% margin; the smaller ratio wins,
        ' with x1 as a temporary. An axis with zero extent divides by zero in Double and gives
        ' Infinity, so the other axis sets the scale.
        factor = CSng(myform.PictureBox1.Width / totx * 0.9)
        x1 = CSng(myform.PictureBox1.Height / toty * 0.9)
        If factor > x1 Then factor = x1
        ' Reset so the drawing pass starts from 0,0, as the scan pass did.
        x1 = 0
        x2 = 0
        y1 = 0
        y2 = 0
        ' Offsets that put the centre of the extent at the centre of the box: midx * factor + cx
        ' equals Width / 2.
        cx = CSng(myform.PictureBox1.Width / 2 - midx * factor)
        cy = CSng(myform.PictureBox1.Height / 2 + midy * factor)

        mrr = New Pen(Color.DodgerBlue)
        mrr1 = New Pen(Color.Red)
        mrr2 = New Pen(Color.Green)
        mrr3 = New Pen(Color.Pink)
        mrr.Width = 2
        mrr1.Width = 2
        mrr2.Width = 2

        ' The matrix (1, 0, 0, -1, cx, cy) maps (x, y) to (x + cx, cy - y). Drawing coordinates
        ' are program units times factor, and Y is flipped so positive Y points up.
        grr.Transform = New System.Drawing.Drawing2D.Matrix(1.0F, 0.0F, 0.0F, -1.0F, cx, cy)
        grr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        grr.Clear(Color.Black)
        ' A red cross reaching 10 pixels each way marks program X0 Y0.
        grr.DrawLine(mrr1, -10, -10, 10, 10)
        grr.DrawLine(mrr1, 10, -10, -10, 10)

        ' Same parsing and position tracking as the first pass, but each value is scaled by factor
        ' before drawing. G00 moves are tracked but not drawn.
        For ii = 0 To totallines - 1
            arrr(ii) = UCase(arrr(ii))
            If Left(arrr(ii), 1) = "G" Then
                arr = Split(arrr(ii), " ", -1)
                For jj = 0 To arrr(ii).Split(" ").Length - 1
                    If Left(arr(jj), 1) = "(" Then Exit For
                    If Left(arr(jj), 1) = "X" Then x1 = Val(Replace(arr(jj), "X", ""))
                    If Left(arr(jj), 1) = "Y" Then y1 = Val(Replace(arr(jj), "Y", ""))
                    If Left(arr(jj), 1) = "I" Then i1 = Val(Replace(arr(jj), "I", ""))
                    If Left(arr(jj), 1) = "J" Then j1 = Val(Replace(arr(jj), "J", ""))
                Next

                If Left(arrr(ii), 3) = "G01" Then
                    xx1 = x1 * factor
                    xx2 = x2 * factor
                    yy1 = y1 * factor
                    yy2 = y2 * factor
                    ' Drawn from the end point back to the start; the direction makes no
                    ' difference for a straight line.
                    grr.DrawLine(mrr, xx1, yy1, xx2, yy2)
                End If

                If Left(arrr(ii), 3) = "G03" Then 'anti clockwise
                    xx1 = x1 * factor
                    xx2 = x2 * factor
                    yy1 = y1 * factor
                    yy2 = y2 * factor
                    ii1 = i1 * factor
                    jj1 = j1 * factor

                    centx = ii1 + xx2
                    centy = jj1 + yy2
                    ax = xx2 - centx
                    ay = yy2 - centy
                    bx = xx1 - centx
                    by = yy1 - centy
                    angleA = Atan2(ay, ax)
                    angleB = Atan2(by, bx)
                    If angleB <= angleA Then angleB = angleB + 2 * PI
                    angle = angleB - angleA
                    radius = Sqrt(ax * ax + ay * ay)
                    length = radius * angle
                    ' Here the radius is in pixels, so the arc is cut into pieces of about one
                    ' pixel each.
                    Dim keren As Int32 = CInt(Ceiling(length / 1))
                    For i = 0 To keren
                        nx = Round(centx + radius * Cos(angleA + angle * (i / keren)), 3)
                        ny = Round(centy + radius * Sin(angleA + angle * (i / keren)), 3)
                        ' Each sample is joined to the previous one. The first segment drawn ends
                        ' at the start point and has zero length.
                        grr.DrawLine(mrr, nx, ny, xx2, yy2)
                        xx2 = nx
                        yy2 = ny
                    Next
                End If

                If Left(arrr(ii), 3) = "G02" Then 'clockwise
                    xx1 = x1 * factor
                    xx2 = x2 * factor
                    yy1 = y1 * factor
                    yy2 = y2 * factor
                    ii1 = i1 * factor
                    jj1 = j1 * factor

                    centx = ii1 + xx2
                    centy = jj1 + yy2
                    ax = xx2 - centx
                    ay = yy2 - centy
                    bx = xx1 - centx
                    by = yy1 - centy
                    angleA = Atan2(by, bx)
                    angleB = Atan2(ay, ax)
                    If angleB <= angleA Then angleB = angleB + 2 * PI
                    angle = angleB - angleA
                    radius = Sqrt(ax * ax + ay * ay)
                    length = radius * angle
                    Dim keren As Int32 = CInt(Ceiling(length / 1))
                    For i = keren To 0 Step -1
                        nx = Round(centx + radius * Cos(angleA + angle * (i / keren)), 3)
                        ny = Round(centy + radius * Sin(angleA + angle * (i / keren)), 3)
                        grr.DrawLine(mrr, nx, ny, xx2, yy2)
                        xx2 = nx
                        yy2 = ny
                    Next
                End If
            End If
            x2 = x1
            y2 = y1
        Next

        Dim xx, yy As Single
        Dim spacex, spacey As Single
        Dim spx, spy As Single

        xx = xp * factor
        yy = yp * factor
        ' Vpsx and Vpsy give the number of grid intervals along X and Y, not a distance.
        spx = Convert.ToSingle(myform.Vpsx.Value)
        spy = Convert.ToSingle(myform.Vpsy.Value)


        'calculation of the increaments
        If xn < 0 Then
            spacex = (Abs(xn) + xp) / spx
        Else
            spacex = (xp - xn) / spx
        End If

        If yn < 0 Then
            spacey = (Abs(yn) + yp) / spy
        Else
            spacey = (yp - yn) / spy
        End If

        ' TextBox2 is rebuilt from scratch on each scan; the first lines are G-code comments in
        ' parentheses.
        myform.TextBox2.Text = "(created with Autoleveler plugin)" & Environment.NewLine
        myform.TextBox2.Text += "(by Sam Example for UCCNC.)" & Environment.NewLine
        myform.TextBox2.Text += "(Email:sam@mail.example)" & Environment.NewLine
        myform.TextBox2.Text += " " & Environment.NewLine
        myform.TextBox2.Text += "(begin of probing )" & Environment.NewLine
        If myform.RadioAuto.Checked = False Then
            myform.TextBox2.Text += "(zero the tool now)" & Environment.NewLine
        End If
        ' Parameter numbers start at 100 and rise by one per point, row by row from the lowest Y.
        ' With 5 columns and 3 rows the points use #100 to #114.
        tpy = 0
        vari = 100
        ' The extra 0.02 on the end value keeps the last row and column when accumulated steps
        ' land slightly past yp or xp.
        For ry As Double = yn To yp + 0.02 Step spacey
            tpx = 0
            yy = ry * factor
            For rx As Double = xn To xp + 0.02 Step spacex
                xx = rx * factor
                grr.DrawEllipse(mrr3, xx - 2, yy - 2, 4, 4)
                ' Coordinates are stored rounded to 3 decimals, and transfer compares its cut
                ' points with these stored values.
                interpol(tpx, tpy, 0) = Round(rx, 3)
                interpol(tpx, tpy, 1) = Round(ry, 3)
                interpol(tpx, tpy, 2) = vari

                tpx = tpx + 1
                vari = vari + 1
            Next
            tpy = tpy + 1
        Next
        ' tpx is the column count of the last row; every row has the same count because each row
        ' uses the same range and step.
        myform.Ltp.Text = "TotalPoints = " & tpx * tpy

        ' With Checkmap checked, the probing block is framed by M40 here and M41 after it.
        If myform.Checkmap.Checked = True Then myform.TextBox2.Text += "M40" & Environment.NewLine


        ' Automatic mode first probes the fixed point Vxp, Vyp. G31 feeds down toward Vpd at
        ' Vzfeed, G92 Z0 makes the height reached zero, Z then rises to Vpc and M0 pauses.
        If myform.RadioAuto.Checked = True Then

            myform.TextBox2.Text += "(Auto zero tool begins here)" & Environment.NewLine
            myform.TextBox2.Text += "G90" & Environment.NewLine
            myform.TextBox2.Text += "G00 X" & myform.Vxp.Text & " Y" & myform.Vyp.Text & Environment.NewLine
            myform.TextBox2.Text += "G31 Z" & myform.Vpd.Value & " F" & myform.Vzfeed.Value & Environment.NewLine
            myform.TextBox2.Text += "G92 Z0" & Environment.NewLine
            myform.TextBox2.Text += "G00 Z" & myform.Vpc.Value & Environment.NewLine & Environment.NewLine
            myform.TextBox2.Text += "M0" & Environment.NewLine

        End If


        myform.TextBox2.Text += "(probing begins here)" & Environment.NewLine
        ' Serpentine order: (ry + 1) / 2 differs from the integer quotient (ry + 1) \ 2 only when
        ' ry + 1 is odd. Rows 0, 2, 4 therefore run left to right and rows 1, 3 right to left, so
        ' the head never returns to the first column at a row end.
        For ry As Int32 = 0 To tpy - 1 Step 1
            myform.TextBox2.Text += "G00 Y" & interpol(0, ry, 1) & Environment.NewLine

            If (ry + 1) / 2 <> (ry + 1) \ 2 Then
                'for odd lines

                For rx As Int32 = 0 To tpx - 1
                    ' At each point: rapid to X, probe down with G31, copy parameter #5063 into
                    ' the point's own parameter, then retract to Vpc. The Z expressions written by
                    ' transfer read these parameters when they run.
                    myform.TextBox2.Text += "G00 X" & interpol(rx, ry, 0) & Environment.NewLine
                    myform.TextBox2.Text += "G31 Z" & myform.Vpd.Value & " F" & myform.Vzfeed.Value & Environment.NewLine
                    myform.TextBox2.Text += "#" & interpol(rx, ry, 2) & "=#5063" & Environment.NewLine
                    myform.TextBox2.Text += "G00 Z" & myform.Vpc.Value & Environment.NewLine

                Next
            Else
                'even lines
                For rx As Int32 = tpx - 1 To 0 Step -1
                    myform.TextBox2.Text += "G00 X" & interpol(rx, ry, 0) & Environment.NewLine
                    myform.TextBox2.Text += "G31 Z" & myform.Vpd.Value & " F" & myform.Vzfeed.Value & Environment.NewLine
                    myform.TextBox2.Text += "#" & interpol(rx, ry, 2) & "=#5063" & Environment.NewLine
                    myform.TextBox2.Text += "G00 Z" & myform.Vpc.Value & Environment.NewLine

                Next
            End If

        Next
        If myform.Checkmap.Checked = True Then myform.TextBox2.Text += "M41" & Environment.NewLine

        ' M0 pauses after probing, before the zeroing block or the manual prompt.
        myform.TextBox2.Text += "M0" & Environment.NewLine
        If myform.RadioAuto.Checked = True Then
            myform.TextBox2.Text += "(Auto zero tool begins here)" & Environment.NewLine
            myform.TextBox2.Text += "G90" & Environment.NewLine
            myform.TextBox2.Text += "G00 X" & myform.Vxp.Text & " Y" & myform.Vyp.Text & Environment.NewLine
            myform.TextBox2.Text += "G31 Z" & myform.Vpd.Value & " F" & myform.Vzfeed.Value & Environment.NewLine
            myform.TextBox2.Text += "G92 Z0" & Environment.NewLine
            myform.TextBox2.Text += "G00 Z" & myform.Vpc.Value & Environment.NewLine & Environment.NewLine
            myform.TextBox2.Text += "M0" & Environment.NewLine
        Else
            myform.TextBox2.Text += "(If necessary zero the tool now)" & Environment.NewLine
        End If

        ' Pens and the Graphics are released; the bitmap is kept for the picture box.
        mrr.Dispose()
        mrr3.Dispose()
        mrr2.Dispose()
        mrr1.Dispose()
        grr.Dispose()

        ' The new bitmap is installed before the old one is disposed, so the box never holds a
        ' disposed image.
        Dim shown As Image = myform.PictureBox1.Image
        myform.PictureBox1.Image = bmp
        If shown IsNot Nothing Then shown.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub


    ''' <summary>
    ''' Writes filenaam plus ".ACA". The file starts with the probing program from TextBox2,
    ''' followed by every line of TextBox1. Non-motion lines pass through. G01, G02 and G03 moves
    ''' become short pieces whose Z the controller computes from the probed grid parameters plus the
    ''' programmed Z. The file is then loaded into the host and the settings are locked.
    ''' </summary>
    Public Shared Sub transfer()
        ' The moves and expressions take a dot as decimal separator, whatever the user's culture.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Dim sw As StreamWriter
        ' The name adds .ACA to the full source path, so part.nc becomes part.nc.ACA in the same
        ' folder, and an existing file of that name is overwritten.
        sw = New StreamWriter(Trim(filenaam & ".ACA"))

        ' Later writes put CRLF in front of their line rather than after it, so each emitted line
        ' begins with its own break.
        sw.WriteLine(myform.TextBox2.Text)
        myform.TextBox3.Text = myform.TextBox2.Text

        Dim jj As Int32
        ' These locals hide the shared fields of the same names. xx1 and yy1 hold the current
        ' line's end point and xx2 and yy2 the previous end, both starting at 0,0.
        Dim xx1 As Single = 0, yy1 As Single = 0
        Dim xx2 As Single = 0, yy2 As Single = 0
        Dim zz1 As Single
        Dim ff1 As Single
        Dim ggg As Single
        Dim l1, l2, l3 As Single
        Dim cosr As Single
        Dim xabs As Single
        Dim xnew, ynew As Single
        Dim delti, xav, yav As Single

        ilkkez = 0

        Dim ii1, jj1 As Single
        ' TextBox1 comes from duzenle with CRLF breaks; splitting on CR leaves each LF at the
        ' start of the next piece, and the Replace removes it.
        For Each src As String In myform.TextBox1.Text.Split(vbCr)
            src = Replace(src, vbCr, "")
            src = Replace(src, vbLf, "")
            src = Trim(src)


            ' Only lines that begin with a two-digit motion code and a space are rewritten; a bare
            ' "G01" with no other words, like any other line, is copied as it is.
            If Left(src, 4) <> "G00 " Then
                If Left(src, 4) <> "G01 " Then
                    If Left(src, 4) <> "G02 " Then
                        If Left(src, 4) <> "G03 " Then
                            sw.Write(vbCrLf & src)

                            ' After a line containing the word M06, even as its last word, a
                            ' zeroing block follows. It is automatic when RadioAuto is checked;
                            ' otherwise it is a pause with a prompt.
                            If InStr(src & " ", "M06 ") <> 0 Then
                                ' The automatic block pauses with M0 before moving to Vxp, Vyp,
                                ' probes and zeroes Z there, retracts and pauses again.
                                If myform.RadioAuto.Checked = True Then
                                    sw.Write(vbCrLf & vbCrLf & "(Auto zero tool begins here)")
                                    sw.Write(vbCrLf & "M0")
                                    sw.Write(vbCrLf & "G00 X" & myform.Vxp.Text & " Y" & myform.Vyp.Text)
                                    sw.Write(vbCrLf & "G31 Z" & myform.Vpd.Value & " F" & myform.Vzfeed.Value)
                                    sw.Write(vbCrLf & "G92 Z0")
                                    sw.Write(vbCrLf & "G00 Z" & myform.Vpc.Value)
                                    sw.Write(vbCrLf & "M0")
                                Else
                                    sw.Write(vbCrLf & vbCrLf & "(If necessary zero the tool now)")
                                    sw.Write(vbCrLf & "M0")
                                End If
                            End If
                            ' Pass-through lines skip the end-point update at the bottom, so xx2
                            ' and yy2 stay as they were.
                            GoTo skip
                        End If
                    End If
                End If
            End If


            Dim words As String()
            Dim gg As Single
            Dim uu As Int32

            uu = 0

            ' Splitting on single spaces works because duzenle left exactly one space between
            ' words.
            words = src.Split(" ")
            For jj = 0 To words.Length - 1
                ' The words of a trailing comment are not read.
                If Left(words(jj), 1) = "(" Then Exit For
                ' The G number is read by dropping two characters: "G01" gives Val("1") = 1 and
                ' "G03" gives 3. gg, uu and words are declared inside the loop, so gg keeps its
                ' value between lines, but every line reaching here sets it from its leading word.
                If InStr(words(jj), "G") <> 0 Then gg = Val(Right(words(jj), words(jj).Length - 2))
                ' An F word sets uu, so the next emitted move carries the feed once; the later
                ' pieces of the same line rely on the feed being modal.
                If Left(words(jj), 1) = "F" Then
                    ff1 = Val(Right(words(jj), words(jj).Length - 1))
                    uu = 1
                End If
                ' Axis and centre words a line does not give keep their previous values, so xx1
                ' and yy1 are the end point even when only one axis is named.
                If Left(words(jj), 1) = "X" Then xx1 = Val(Right(words(jj), words(jj).Length - 1))
                If Left(words(jj), 1) = "Y" Then yy1 = Val(Right(words(jj), words(jj).Length - 1))
                If Left(words(jj), 1) = "Z" Then zz1 = Val(Right(words(jj), words(jj).Length - 1))
                If Left(words(jj), 1) = "I" Then ii1 = Val(Right(words(jj), words(jj).Length - 1))
                If Left(words(jj), 1) = "J" Then jj1 = Val(Right(words(jj), words(jj).Length - 1))
            Next

            ' Rapid moves are copied unchanged, with no surface correction.
            If gg = 0 Then
                sw.Write(vbCrLf & src)
            End If

            If gg = 1 Then

                ' Straight-move length from the previous end (xx2, yy2) to this end (xx1, yy1),
                ' rounded to 3 decimals.
                ggg = Round(Sqrt((xx2 - xx1) ^ 2 + (yy2 - yy1) ^ 2), 3)

                ' Moves longer than Vsl get intermediate points exactly Vsl apart, measured from
                ' the start. Example: (0, 0) to (25, 0) with Vsl 10 gives ggg 25, lm1 = 3 - 1 = 2,
                ' xabs 2.5 and xav 10, so points at X10 and X20. The end, X25, is written by the
                ' block after this loop.
                If ggg > Convert.ToSingle(myform.Vsl.Value) Then
                    l1 = xx1
                    l2 = yy1
                    cosr = Atan2(xx1 - xx2, yy1 - yy2) * 180.0 / PI
                    Dim lm1 As Single = Ceiling(ggg / Convert.ToSingle(myform.Vsl.Value)) - 1
                    xabs = ggg / Convert.ToSingle(myform.Vsl.Value)
                    xav = (xx1 - xx2) / xabs
                    yav = (yy1 - yy2) / xabs

                    For hh As Single = 1 To lm1 Step 1
                        xnew = xx2 + xav * hh
                        ynew = yy2 + yav * hh

                        'interpolation begins here
                        'find smaller positives x axis
                        For xar = 0 To tpx Step 1
                            If xnew = interpol(xar, 0, 0) Then
                                lings = xar
                                rechts = xar
                                Exit For
                            End If
                        Next
                        'find bigger positives x axis
                        For xar = 0 To tpx Step 1
                            If xnew < interpol(xar, 0, 0) Then
                                If xar > 0 Then
                                    lings = xar - 1
                                Else
                                    lings = xar
                                End If
                                rechts = xar
                                Exit For
                            End If
                        Next
                        'find smaller positives y as
                        For yar = 0 To tpy Step 1
                            If ynew = interpol(0, yar, 1) Then
                                onder = yar
                                boven = yar
                                Exit For
                            End If
                        Next
                        'find bigger positives y as
                        For yar = 0 To tpy Step 1
                            If ynew < interpol(0, yar, 1) Then
                                If yar > 0 Then
                                    onder = yar - 1
                                Else
                                    onder = yar
                                End If
                                boven = yar
                                Exit For
                            End If
                        Next

                        ' A and B are the parameter numbers of the upper row's left and right
                        ' corners; C and D are those of the lower row.
                        A = interpol(lings, boven, 2)
                        B = interpol(rechts, boven, 2)
                        C = interpol(lings, onder, 2)
                        D = interpol(rechts, onder, 2)

                        ' ggg is reused as the row fraction measured down from the upper row:
                        ' (yUpper - y) / (yUpper - yLower), 0 at the upper row and 1 at the lower.
                        ' Example: rows at Y0 and Y10 with y 7.5 give 0.25. A point on the upper
                        ' row skips the division.
                        If interpol(lings, boven, 1) - ynew = 0 Then
                            ggg = 0
                        Else
                            ggg = (interpol(lings, boven, 1) - ynew) / (interpol(lings, boven, 1) - interpol(lings, onder, 1))
                        End If

                        ' delti is the column fraction from the left column: (xLeft - x) / (xLeft
                        ' - xRight). Example: columns at X20 and X30 with x 22 give 0.2. When left
                        ' and right are the same column l3 is 0; floating-point division by zero
                        ' does not throw, and the next line replaces the result with 0.
                        If interpol(lings, boven, 0) - xnew = 0 Then
                            delti = 0

                        Else
                            l3 = interpol(lings, boven, 0) - interpol(rechts, boven, 0)
                            delti = (interpol(lings, boven, 0) - xnew) / l3
                            If l3 = 0 Then delti = 0 'for rx and division by zero 
                        End If


                        'this is the interpolated result
                        sw.Write(vbCrLf & "#52=[#" & A & "+" & Round(ggg, 5) & "*#" & C & "-" & Round(ggg, 5) & "*#" & A & "]")
                        sw.Write(vbCrLf & "#51=[#" & B & "+" & Round(ggg, 5) & "*#" & D & "-" & Round(ggg, 5) & "*#" & B & "]")
                        ' #50 = #52 + d(#51 - #52) + Z, where #52 = A + g(C - A) for the left
                        ' column and #51 = B + g(D - B) for the right. This is bilinear
                        ' interpolation of the probed heights, done by the controller when the
                        ' line runs. Example: probed values -0.1 at A and 0.1 at C with g 0.25
                        ' give #52 = -0.05.
                        sw.Write(vbCrLf & "#50=[#52+" & Round(delti, 5) & "*#51-" & Round(delti, 5) & "*#52]+" & zz1)
                        If uu = 1 Then
                            ' Coordinates go through & under the invariant culture, so the decimal
                            ' separator is a dot; F appears on the first piece only.
                            sw.Write(vbCrLf & "G01 X" & xnew & " Y" & ynew & " Z#50 F" & Trim(Str(ff1)))
                            uu = 0
                        Else
                            sw.Write(vbCrLf & "G01 X" & xnew & " Y" & ynew & " Z#50")
                        End If


                    Next
                    xx1 = l1
                    yy1 = l2
                End If

                'interpolation for the cut end point
                'find smaller positives x axis
                For xar = 0 To tpx Step 1
                    If xx1 = interpol(xar, 0, 0) Then
                        lings = xar
                        rechts = xar
                        Exit For
                    End If
                Next
                'find bigger positives x axis
                For xar = 0 To tpx Step 1
                    If xx1 < interpol(xar, 0, 0) Then
                        If xar > 0 Then
                            lings = xar - 1
                        Else
                            lings = xar
                        End If
                        rechts = xar
                        Exit For
                    End If
                Next
                'find smaller positives y as
                For yar = 0 To tpy Step 1
                    If yy1 = interpol(0, yar, 1) Then
                        onder = yar
                        boven = yar
                        Exit For
                    End If
                Next
                'find bigger positives y as
                For yar = 0 To tpy Step 1
                    If yy1 < interpol(0, yar, 1) Then
                        If yar > 0 Then
                            onder = yar - 1
                        Else
                            onder = yar
                        End If
                        boven = yar
                        Exit For
                    End If
                Next

                A = interpol(lings, boven, 2)
                B = interpol(rechts, boven, 2)
                C = interpol(lings, onder, 2)
                D = interpol(rechts, onder, 2)

                If interpol(lings, boven, 1) - yy1 = 0 Then
                    ggg = 0
                Else
                    ggg = (interpol(lings, boven, 1) - yy1) / (interpol(lings, boven, 1) - interpol(lings, onder, 1))
                End If

                If interpol(lings, boven, 0) - xx1 = 0 Then
                    delti = 0
                Else
                    l3 = interpol(lings, boven, 0) - interpol(rechts, boven, 0)
                    delti = (interpol(lings, boven, 0) - xx1) / l3
                    If l3 = 0 Then delti = 0 'for rx and division by zero 
                End If


                'this is the interpolated result
                sw.Write(vbCrLf & "#52=[#" & A & "+" & Round(ggg, 5) & "*#" & C & "-" & Round(ggg, 5) & "*#" & A & "]")
                sw.Write(vbCrLf & "#51=[#" & B & "+" & Round(ggg, 5) & "*#" & D & "-" & Round(ggg, 5) & "*#" & B & "]")
                sw.Write(vbCrLf & "#50=[#52+" & Round(delti, 5) & "*#51-" & Round(delti, 5) & "*#52]+" & zz1)
                If uu = 1 Then
                    ' Str always formats with a dot and puts a leading space before non-negative
                    ' numbers; Trim removes that space.
                    sw.Write(vbCrLf & "G01 X" & Trim(Str(xx1)) & " Y" & Trim(Str(yy1)) & " Z#50 F" & Trim(Str(ff1)))
                    uu = 0
                Else
                    sw.Write(vbCrLf & "G01 X" & Trim(Str(xx1)) & " Y" & Trim(Str(yy1)) & " Z#50")
                End If

            End If


            'if it is G02 or G03
            If gg = 2 Then 'this is clockwise


                'cut the line to pieces
                centx = ii1 + xx2
                centy = jj1 + yy2
                ax = xx2 - centx
                ay = yy2 - centy
                bx = xx1 - centx
                by = yy1 - centy
                angleA = Atan2(by, bx)
                angleB = Atan2(ay, ax)
                If angleB <= angleA Then angleB = angleB + 2 * PI
                angle = angleB - angleA
                radius = Sqrt(ax * ax + ay * ay)
                length = radius * angle
                ' Pieces come out about Vsl / 0.8 long. Example: a quarter arc of radius 10 with
                ' Vsl 5 gives length 15.708 and 15.708 / 5 × 0.8 = 2.51, so keren is 3 and each
                ' piece is about 5.24 long.
                Dim keren As Int32 = CInt(Ceiling(length / Convert.ToSingle(myform.Vsl.Value) * 0.8))
                ' Counting i down goes from the start (i = keren) to the end (i = 0), which is
                ' clockwise.
                For i As Int32 = keren To 0 Step -1
                    nx = Round(centx + radius * Cos(angleA + angle * (i / keren)), 3)
                    ny = Round(centy + radius * Sin(angleA + angle * (i / keren)), 3)
                    ine = Round(centx - xav, 3)
                    jne = Round(centy - yav, 3)

                    ' The first sample is the start point itself and only seeds xav and yav. Each
                    ' later sample becomes one G02 piece ending there, with interpolated Z.
                    If i < keren Then
                        'interpolation begins here
                        'find smaller positives x axis
                        For xar = 0 To tpx Step 1
                            If nx = interpol(xar, 0, 0) Then
                                lings = xar
                                rechts = xar
                                Exit For
                            End If
                        Next
                        'find bigger positives x axis
                        For xar = 0 To tpx Step 1
                            If nx < interpol(xar, 0, 0) Then
                                If xar > 0 Then
                                    lings = xar - 1
                                Else
                                    lings = xar
                                End If
                                rechts = xar
                                Exit For
                            End If
                        Next
                        'find smaller positives y as
                        For yar = 0 To tpy Step 1
                            If ny = interpol(0, yar, 1) Then
                                onder = yar
                                boven = yar
                                Exit For
                            End If
                        Next
                        'find bigger positives y as
                        For yar = 0 To tpy Step 1
                            If ny < interpol(0, yar, 1) Then
                                If yar > 0 Then
                                    onder = yar - 1
                                Else
                                    onder = yar
                                End If
                                boven = yar
                                Exit For
                            End If
                        Next

                        A = interpol(lings, boven, 2)
                        B = interpol(rechts, boven, 2)
                        C = interpol(lings, onder, 2)
                        D = interpol(rechts, onder, 2)

                        If interpol(lings, boven, 1) - ny = 0 Then
                            ggg = 0
                        Else
                            ggg = (interpol(lings, boven, 1) - ny) / (interpol(lings, boven, 1) - interpol(lings, onder, 1))
                        End If

                        If interpol(lings, boven, 0) - nx = 0 Then
                            delti = 0

                        Else
                            l3 = interpol(lings, boven, 0) - interpol(rechts, boven, 0)
                            delti = (interpol(lings, boven, 0) - nx) / l3
                            If l3 = 0 Then delti = 0 'for rx and division by zero 
                        End If

                        'this is the interpolated result
                        sw.Write(vbCrLf & "#52=[#" & A & "+" & Round(ggg, 5) & "*#" & C & "-" & Round(ggg, 5) & "*#" & A & "]")
                        sw.Write(vbCrLf & "#51=[#" & B & "+" & Round(ggg, 5) & "*#" & D & "-" & Round(ggg, 5) & "*#" & B & "]")
                        sw.Write(vbCrLf & "#50=[#52+" & Round(delti, 5) & "*#51-" & Round(delti, 5) & "*#52]+" & zz1)
                        If uu = 1 Then
                            ' With Z#50 on an arc, each piece is a helical move toward the
                            ' corrected depth.
                            sw.Write(vbCrLf & "G02 X" & Trim(Str(nx)) & " Y" & Trim(Str(ny)) & " I" & Trim(Str(ine)) & " J" & Trim(Str(jne)) & " Z#50 F" & Trim(Str(ff1)))
                            uu = 0
                        Else
                            sw.Write(vbCrLf & "G02 X" & Trim(Str(nx)) & " Y" & Trim(Str(ny)) & " I" & Trim(Str(ine)) & " J" & Trim(Str(jne)) & " Z#50")
                        End If

                    End If
                    ' The current sample becomes the start of the next piece.
                    xav = nx
                    yav = ny
                Next
            End If

            If gg = 3 Then 'anti clockwise


                'cut the line to pieces
                centx = ii1 + xx2
                centy = jj1 + yy2
                ax = xx2 - centx
                ay = yy2 - centy
                bx = xx1 - centx
                by = yy1 - centy
                ' Counter-clockwise: angleA belongs to the start, so i counts up from the start (i
                ' = 0) to the end (i = keren).
                angleA = Atan2(ay, ax)
                angleB = Atan2(by, bx)
                If angleB <= angleA Then angleB = angleB + 2 * PI
                angle = angleB - angleA
                radius = Sqrt(ax * ax + ay * ay)
                length = radius * angle
                Dim keren As Int32 = CInt(Ceiling(length / Convert.ToSingle(myform.Vsl.Value) * 0.8))
                For i As Int32 = 0 To keren
                    nx = Round(centx + radius * Cos(angleA + angle * (i / keren)), 3)
                    ny = Round(centy + radius * Sin(angleA + angle * (i / keren)), 3)
                    ine = Round(centx - xav, 3)
                    jne = Round(centy - yav, 3)

                    ' i = 0 is the start point and only seeds xav and yav.
                    If i > 0 Then
                        'interpolation begins here
                        'find smaller positives x axis
                        For xar = 0 To tpx Step 1
                            If nx = interpol(xar, 0, 0) Then
                                lings = xar
                                rechts = xar
                                Exit For
                            End If
                        Next
                        'find bigger positives x axis
                        For xar = 0 To tpx Step 1
                            If nx < interpol(xar, 0, 0) Then
                                If xar > 0 Then
                                    lings = xar - 1
                                Else
                                    lings = xar
                                End If
                                rechts = xar
                                Exit For
                            End If
                        Next
                        'find smaller positives y as
                        For yar = 0 To tpy Step 1
                            If ny = interpol(0, yar, 1) Then
                                onder = yar
                                boven = yar
                                Exit For
                            End If
                        Next
                        'find bigger positives y as
                        For yar = 0 To tpy Step 1
                            If ny < interpol(0, yar, 1) Then
                                If yar > 0 Then
                                    onder = yar - 1
                                Else
                                    onder = yar
                                End If
                                boven = yar
                                Exit For
                            End If
                        Next

                        A = interpol(lings, boven, 2)
                        B = interpol(rechts, boven, 2)
                        C = interpol(lings, onder, 2)
                        D = interpol(rechts, onder, 2)

                        If interpol(lings, boven, 1) - ny = 0 Then
                            ggg = 0
                        Else
                            ggg = (interpol(lings, boven, 1) - ny) / (interpol(lings, boven, 1) - interpol(lings, onder, 1))
                        End If

                        If interpol(lings, boven, 0) - nx = 0 Then
                            delti = 0

                        Else
                            l3 = interpol(lings, boven, 0) - interpol(rechts, boven, 0)
                            delti = (interpol(lings, boven, 0) - nx) / l3
                            If l3 = 0 Then delti = 0 'for rx and division by zero 
                        End If

                        'this is the interpolated result
                        sw.Write(vbCrLf & "#52=[#" & A & "+" & Round(ggg, 5) & "*#" & C & "-" & Round(ggg, 5) & "*#" & A & "]")
                        sw.Write(vbCrLf & "#51=[#" & B & "+" & Round(ggg, 5) & "*#" & D & "-" & Round(ggg, 5) & "*#" & B & "]")
                        sw.Write(vbCrLf & "#50=[#52+" & Round(delti, 5) & "*#51-" & Round(delti, 5) & "*#52]+" & zz1)
                        If uu = 1 Then
                            sw.Write(vbCrLf & "G03 X" & Trim(Str(nx)) & " Y" & Trim(Str(ny)) & " I" & Trim(Str(ine)) & " J" & Trim(Str(jne)) & " Z#50 F" & Trim(Str(ff1)))
                            uu = 0
                        Else
                            sw.Write(vbCrLf & "G03 X" & Trim(Str(nx)) & " Y" & Trim(Str(ny)) & " I" & Trim(Str(ine)) & " J" & Trim(Str(jne)) & " Z#50")
                        End If

                    End If
                    xav = nx
                    yav = ny
                Next
            End If


            ' This end point becomes the next move's start, for G00 too, so rapid moves reposition
            ' the start of the next cut.
            xx2 = xx1
            yy2 = yy1

skip:
        Next


        ' Closing flushes the writer, so the host reads the complete file.
        sw.Close()
        Threading.Thread.CurrentThread.CurrentCulture = culture
        ' Loading the .ACA file changes the host's file name; Loop_event records it but does not
        ' scan it, because it ends in .ACA.
        UC.Loadfile(Trim(filenaam & ".ACA"))
        ' The settings and BtnToUCCNC stay locked until Loop_event sees another non-.ACA file and
        ' calls enablecontrol.
        disablecontrol()

    End Sub


    ''' <summary>
    ''' Disables the grid, probing and output inputs together with BtnToUCCNC.
    ''' </summary>
    Public Shared Sub disablecontrol()
        myform.Vzfeed.Enabled = False
        myform.Vpc.Enabled = False
        myform.Vpd.Enabled = False
        myform.Vpsx.Enabled = False
        myform.Vpsy.Enabled = False
        myform.Vtzh.Enabled = False
        myform.Vsl.Enabled = False
        myform.BtnToUCCNC.Enabled = False
        myform.RadioManual.Enabled = False
        myform.RadioAuto.Enabled = False
        myform.Vxp.Enabled = False
        myform.Vyp.Enabled = False
        myform.Checkmap.Enabled = False

    End Sub
    ''' <summary>
    ''' Re-enables the inputs after a new file has been scanned and hides warning. Vxp and Vyp are
    ''' enabled only in automatic mode, the only mode whose output uses them.
    ''' </summary>
    Public Shared Sub enablecontrol()
        myform.Vzfeed.Enabled = True
        myform.Vpc.Enabled = True
        myform.Vpd.Enabled = True
        myform.Vsl.Enabled = True
        myform.Vpsx.Enabled = True
        myform.Vpsy.Enabled = True
        myform.BtnToUCCNC.Enabled = True
        myform.warning.Visible = False
        myform.RadioManual.Enabled = True
        myform.RadioAuto.Enabled = True
        myform.Checkmap.Enabled = True
        If myform.RadioAuto.Checked = True Then
            myform.Vxp.Enabled = True
            myform.Vyp.Enabled = True
        End If
    End Sub


End Class
