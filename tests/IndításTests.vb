''' <summary>
''' Starts the built ObvaZo.exe under Mono and checks that it keeps running, then checks that the
''' form's Két_karakter pads a one-character string with a leading zero.
''' </summary>
Public Class IndításTests
    <Fact>
    Public Sub A_program_elindul_és_fut()
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ObvaZo.exe")
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {
            .UseShellExecute = False, .RedirectStandardError = True})
        Try
            ' Any exit within four seconds fails the test, with the program's error output as the
            ' message.
            Dim kilépett As Boolean = program.WaitForExit(4000)
            Assert.False(kilépett, If(kilépett, program.StandardError.ReadToEnd(), ""))
        Finally
            ' Kills the program if it is still running, so it does not outlive the test.
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Két_karakter_nullával_tölt_egy_karaktert()
        Using ablak As New Global.ObvaZo.ObvaZo()
            Assert.Equal("07", ablak.Két_karakter("7"))
            Assert.Equal("12", ablak.Két_karakter("12"))
        End Using
    End Sub
End Class
