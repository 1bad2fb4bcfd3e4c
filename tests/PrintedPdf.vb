Imports System.IO

''' <summary>
''' The tickets the CUPS PDF queues made: one PDF a print job in PRINT_PDF_DIR/queue/, read back
''' with pdftotext.
''' </summary>
Friend Module PrintedPdf

    ''' <summary>
    ''' Falls back to a fixed spool folder when PRINT_PDF_DIR is unset or empty, so clearing and
    ''' reading always use the same root.
    ''' </summary>
    Private ReadOnly Property PdfFolder As String
        Get
            Dim folder As String = Environment.GetEnvironmentVariable("PRINT_PDF_DIR")
            If String.IsNullOrEmpty(folder) Then folder = "/var/spool/cups-pdf/out"
            Return folder
        End Get
    End Property

    Friend Sub ClearQueues()
        ' Waits first so that a job still spooling cannot write its PDF after the delete and then
        ' be counted as a ticket of the next test.
        WaitForPrintJobs()
        For Each pdfFile As String In Directory.GetFiles(PdfFolder, "*.pdf", SearchOption.AllDirectories)
            File.Delete(pdfFile)
        Next
    End Sub

    ''' <summary>
    ''' The text of each ticket printed on the queue since ClearQueues, oldest first.
    ''' </summary>
    Friend Function Tickets(ByVal queue As String) As List(Of String)
        WaitForPrintJobs()
        ' Only PDFs directly in the queue's own folder count, sorted oldest first by last write
        ' time; Directory.GetFiles throws if that folder does not exist.
        Dim pdfFiles = Directory.GetFiles(Path.Combine(PdfFolder, queue), "*.pdf").OrderBy(Function(pdfFile) File.GetLastWriteTimeUtc(pdfFile)).ToList()
        Return pdfFiles.Select(Function(pdfFile) RunTool("pdftotext", "-layout """ & pdfFile & """ -")).ToList()
    End Function

    Private Sub WaitForPrintJobs()
        Dim waitUntil As Date = Date.UtcNow.AddSeconds(30)
        ' lpstat -o lists one line for each pending job, so blank output means the queues are
        ' drained; it is polled every 100 ms for up to 30 seconds.
        Do While RunTool("lpstat", "-o").Trim() <> ""
            If Date.UtcNow > waitUntil Then Throw New TimeoutException("Print jobs still queued: " & RunTool("lpstat", "-o"))
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Private Function RunTool(ByVal fileName As String, ByVal arguments As String) As String
        Dim startInfo As New ProcessStartInfo(fileName, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using tool As Process = Process.Start(startInfo)
            ' Output is read to the end before WaitForExit, so a tool that fills the redirected
            ' pipe cannot block the wait.
            Dim output As String = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return output
        End Using
    End Function

End Module
