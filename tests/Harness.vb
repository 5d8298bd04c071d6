Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a UI thread for each test, a working directory whose ../../../ holds
''' the data files, and a timer that answers the program's dialogs.
''' </summary>
Friend Module Harness

    Public ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>Runs body on a fresh STA thread, as a program's Main would, and rethrows its failure.</summary>
    Public Sub OnUi(body As Action)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Makes a new folder tree and moves the working directory three levels below its top, as
    ''' when a program starts from bin/Debug/net48. The top is returned: the data files go there.
    ''' Module1 is put back as a fresh start leaves it.
    ''' </summary>
    Public Function NewDataDir() As String
        Dim top = Path.Combine(Path.GetTempPath(), "rp-" & Guid.NewGuid().ToString("N"))
        Dim work = Path.Combine(top, "bin", "Debug", "net48")
        Directory.CreateDirectory(work)
        Directory.SetCurrentDirectory(work)
        Module1.graphIsCreated = True
        Module1.P_page = 0
        Return top
    End Function

    ''' <summary>Copies a shipped data file from the part's src folder into a data folder.</summary>
    Public Sub CopyShipped(part As String, name As String, top As String)
        File.Copy(Path.Combine(RepoRoot, part, "src", name), Path.Combine(top, name))
    End Sub

    ''' <summary>Writes lines of values, comma-separated, numbers in the invariant culture.</summary>
    Public Sub WriteRecords(fileName As String, header As String, records As IEnumerable(Of Double()))
        Using w As New StreamWriter(fileName)
            If header IsNot Nothing Then w.WriteLine(header)
            For Each r In records
                w.WriteLine(String.Join(",", r.Select(Function(v) v.ToString(Globalization.CultureInfo.InvariantCulture))))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Answers every dialog that opens over the main form: its OK or Save button when accept is
    ''' True, else Cancel. What each dialog said is added to seen: its title, or for a message box
    ''' its text, which Mono's message box form keeps in the field msgbox_text.
    ''' </summary>
    Public Function DialogAnswerer(main As Form, accept As Boolean, seen As List(Of String)) As Windows.Forms.Timer
        Dim timer As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms(Application.OpenForms.Count - 1)
                If dialog Is main OrElse Not dialog.Visible Then Return
                Dim message = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                seen.Add(If(message Is Nothing, dialog.Text, CStr(message.GetValue(dialog))))
                Dim button = If(accept OrElse dialog.CancelButton Is Nothing, dialog.AcceptButton, dialog.CancelButton)
                button.PerformClick()
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Clicks draw, and while that page is drawn clicks each of buttons every 100 ms, cancelling
    ''' any dialog: the buttons must have been clicked and no dialog may have opened. The clicker
    ''' pauses while its own clicks run, so a click that does act cannot nest the next ones.
    ''' </summary>
    Public Sub ClickDuring(f As Form, draw As Button, ParamArray buttons As Button())
        Dim clicks = 0
        Dim seen As New List(Of String)
        Dim answerer = DialogAnswerer(f, False, seen)
        Dim clicker As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler clicker.Tick,
            Sub()
                clicker.Stop()
                clicks += 1
                For Each button In buttons
                    button.PerformClick()
                Next
                clicker.Start()
            End Sub
        clicker.Start()
        Try
            draw.PerformClick()
        Finally
            clicker.Stop()
            answerer.Stop()
        End Try
        Assert.True(clicks > 0)
        Assert.Empty(seen)
    End Sub

    ''' <summary>The rows of column x of the page whose pixel has the given colour, between top and bottom.</summary>
    Public Function RowsOf(page As Image, x As Integer, colour As Color, top As Integer, bottom As Integer) As List(Of Integer)
        Dim bmp = DirectCast(page, Bitmap)
        Dim rows As New List(Of Integer)
        For y = top To bottom
            If bmp.GetPixel(x, y).ToArgb() = colour.ToArgb() Then rows.Add(y)
        Next
        Return rows
    End Function

    ''' <summary>The window shows with its title and the five buttons.</summary>
    Public Sub CheckStart(f As Form, title As String)
        f.Show()
        Application.DoEvents()
        Assert.Equal(title, f.Text)
        For Each name In {"Run", "NextP", "PrevP", "SaveG", "PrintG"}
            Assert.True(f.Controls(name).Visible, name)
        Next
    End Sub

    ''' <summary>
    ''' SaveG on the shown page: saved to the chosen file as the same BMP, with a "Saved in" box;
    ''' then, with the dialog cancelled, nothing is written and no box shows. Blue pixels of the
    ''' page in columns 150, 300 and 400 between rows top and bottom must be in the file too.
    ''' </summary>
    Public Sub CheckSaveG(f As Form, saveG As Button, dialog As SaveFileDialog, box As PictureBox, folder As String, top As Integer, bottom As Integer)
        Dim saved = Path.Combine(folder, "page.bmp")
        Dim seen As New List(Of String)
        Dim answerer = DialogAnswerer(f, True, seen)
        dialog.FileName = saved
        saveG.PerformClick()
        answerer.Stop()
        Assert.Equal({"Save As", "Saved in " & saved}, seen)
        Using bmp As New Bitmap(saved)
            Assert.Equal(Imaging.ImageFormat.Bmp.Guid, bmp.RawFormat.Guid)
            Dim shown = DirectCast(box.Image, Bitmap)
            Assert.Equal(shown.Size, bmp.Size)
            For Each x In {150, 300, 400}
                Dim y = RowsOf(shown, x, Color.Blue, top, bottom).First()
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(x, y).ToArgb())
            Next
        End Using

        Dim cancelled = Path.Combine(folder, "cancelled.bmp")
        seen.Clear()
        answerer = DialogAnswerer(f, False, seen)
        dialog.FileName = cancelled
        saveG.PerformClick()
        answerer.Stop()
        Assert.Equal({"Save As"}, seen)
        Assert.False(File.Exists(cancelled))
    End Sub

    ''' <summary>
    ''' PrintG: with the print dialog answered OK, one more PDF comes from the CUPS-PDF printer;
    ''' with it cancelled, none.
    ''' </summary>
    Public Sub CheckPrintG(f As Form, printG As Button)
        Dim before = PrintedPdfs().Length
        Dim seen As New List(Of String)
        Dim answerer = DialogAnswerer(f, True, seen)
        printG.PerformClick()
        answerer.Stop()
        Assert.Single(seen)
        Dim waited = Stopwatch.StartNew()
        While PrintedPdfs().Length = before AndAlso waited.Elapsed.TotalSeconds < 60
            Thread.Sleep(500)
        End While
        Assert.Equal(before + 1, PrintedPdfs().Length)

        answerer = DialogAnswerer(f, False, seen)
        printG.PerformClick()
        answerer.Stop()
        Assert.Equal(2, seen.Count)
        Thread.Sleep(5000)
        Assert.Equal(before + 1, PrintedPdfs().Length)
    End Sub

    ''' <summary>The files the CUPS-PDF printer has written for this user so far.</summary>
    Public Function PrintedPdfs() As String()
        Dim folder = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Return If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf"), New String() {})
    End Function

End Module
