Namespace Cylaza.Sysatro.PdfGenerator

    ''' <summary>Turns HTML into a PDF with wkhtmltopdf and sends it as the response.</summary>
    Public Class PDFGenerator
        Public Property SourceHtmlString As String = ""
        ''' <summary>Why the last conversion failed; "" when it did not.</summary>
        Public Property ErrorString As String = ""

        ''' <summary>Sends the PDF of SourceHtmlString as a download named fileName (shown in the browser when inline) and ends the response.</summary>
        Public Sub GenerateAndDownloadPdf(fileName As String, landscape As Boolean, inline As Boolean)
            Dim pdf As Byte()
            Try
                ' The two "-" arguments make wkhtmltopdf read the HTML from standard input and
                ' write the PDF to standard output; -q keeps progress text off standard error.
                Dim start As New ProcessStartInfo("wkhtmltopdf", $"-q --encoding utf-8 -O {If(landscape, "Landscape", "Portrait")} - -") With {
                    .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
                Using converter = Process.Start(start), output As New MemoryStream
                    Dim html = Encoding.UTF8.GetBytes(SourceHtmlString)
                    converter.StandardInput.BaseStream.Write(html, 0, html.Length)
                    ' Closing standard input marks the end of the HTML; without it the converter
                    ' keeps waiting and no output comes.
                    converter.StandardInput.Close()
                    ' Standard error is drained in the background while standard output is copied,
                    ' so neither pipe fills up and stalls the process.
                    Dim errors = converter.StandardError.ReadToEndAsync()
                    converter.StandardOutput.BaseStream.CopyTo(output)
                    converter.WaitForExit()
                    ' An exit code of 0 with no bytes is also treated as a failure.
                    If converter.ExitCode <> 0 OrElse output.Length = 0 Then
                        ErrorString = $"wkhtmltopdf exited with {converter.ExitCode}: {errors.Result}"
                        Return
                    End If
                    pdf = output.ToArray()
                End Using
            Catch ex As ComponentModel.Win32Exception
                ErrorString = "wkhtmltopdf could not be started: " & ex.Message
                Return
            End Try
            ErrorString = ""
            Dim context = HttpContext.Current
            ' Clear drops the page markup already buffered, so only the PDF bytes are sent.
            context.Response.Clear()
            context.Response.ContentType = "application/pdf"
            context.Response.AddHeader("Content-Disposition", $"{If(inline, "inline", "attachment")}; filename={fileName}")
            context.Response.BinaryWrite(pdf)
            context.Response.Flush()
            ' SuppressContent and CompleteRequest end the request without Response.End, so no page
            ' output follows the PDF and no thread abort is raised.
            context.Response.SuppressContent = True
            context.ApplicationInstance.CompleteRequest()
        End Sub
    End Class

End Namespace
