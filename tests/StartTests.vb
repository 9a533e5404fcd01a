Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub TheProgramStartsWithForm1()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe")
        ' The built program runs under mono with its standard error redirected, which needs
        ' UseShellExecute False.
        Using program = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .RedirectStandardError = True})
            ' Form1_Load gives the three text boxes their hints through the user32 stand-in. Mono
            ' may write other lines first.
            Dim lines As New List(Of String)
            ' A background task reads the lines, so that a program that never writes them cannot
            ' block the test; ReadLine gives Nothing once the stream ends.
            Dim reading = Task.Run(Sub()
                                       Do While lines.Count < 3
                                           Dim line = program.StandardError.ReadLine()
                                           If line Is Nothing Then Exit Do
                                           If line.StartsWith("SendMessageW") Then lines.Add(line)
                                       Loop
                                   End Sub)
            reading.Wait(TimeSpan.FromSeconds(60))
            ' HasExited is read before Kill, so the test asserts that the program was still
            ' running after its start and then ends it.
            Dim running = Not program.HasExited
            If running Then program.Kill()
            ' The three lines must appear in this order, with any other standard error lines
            ' skipped.
            Assert.Equal({"SendMessageW: message 0x1501, wParam 0, text ""Maximum Value""",
                          "SendMessageW: message 0x1501, wParam 0, text ""Minimum Value""",
                          "SendMessageW: message 0x1501, wParam 0, text ""Value"""}, lines)
            Assert.True(running)
        End Using
    End Sub

End Class
